' Reads active ptSite rows whose SiteDescription equals a given value into a typed dataset,
' through the IDataAdapter contract, and offers no writes. Each Fill or FillPage resets per-call
' state in Initialize, stores the description in the cached fill parameter and in AV8strSite,
' rebuilds both order strings from Order, then runs executePrivate to build the SELECT and append
' rows to ptSite. Paging past the first page first asks GetInternalRecordCount how many rows
' match, so an empty page skips the row query. When a Transaction is set, or one is found in the
' thread's named slot, both queries run on that transaction's connection.
Imports System
Imports System.Resources
Imports System.Collections
Imports System.Data
Imports System.Data.SqlTypes
Imports Deklarit.Data
Imports System.Data.Common
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' Data Adapter class for Table/View vwSiteBySiteDescription
''' </summary>
Public Class vwSiteBySiteDescriptionDataAdapter
    Implements System.Data.IDataAdapter, IvwSiteBySiteDescriptionDataAdapter

    ' Member Data Variables
    Private vwSiteBySiteDescriptionSet As vwSiteBySiteDescriptionDataSet
    ''' <summary>
    ''' When set, the count and row queries use this transaction's connection instead of a new
    ''' read-only one; Initialize takes it from the thread's transaction slot when it is empty or
    ''' has no connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    ''' <summary>
    ''' OrderAttribute items in priority order; GetOrderString turns them into ORDER BY text before
    ''' every fill.
    ''' </summary>
    Private orderArray As ArrayList
    ''' <summary>
    ''' Created once by GetFillParameters and kept, so the description last given to a fill or count
    ''' stays available to the overloads that take no description.
    ''' </summary>
    Private fillDataParameters As DbParameter()
    Private rowptSite As vwSiteBySiteDescriptionDataSet.ptSiteRow
    'Ptsite Fields
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_SiteID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String  'String " WHERE " or " AND " used in the select
    Private m__SiteIDIsNull As Boolean
    'Ptsite Fields
    Private m__SiteIsActiveIsNull As Boolean
    Private m_SiteIsActive As Boolean
    'Ptsite Fields
    Private m__SiteDescriptionIsNull As Boolean
    Private AV8strSite As String
    Private m_SiteDescription As String
    Private dsDefault As DataStore
    Private resourceManager, resourceManagerTables As ResourceManager

	Private connptSiteSelect1 As ReadOnlyConnection
	Private cmptSiteSelect1 As ReadOnlyCommand
	Private ptSiteSelect1 As IDataReader
	Private connptSiteSelect2 As ReadOnlyConnection
	Private cmptSiteSelect2 As ReadOnlyCommand
	Private ptSiteSelect2 As IDataReader

    ''' <summary>
    ''' Indexed by the Attribute enum value, so SiteID (0) maps to the column text TM1.[SiteID] used
    ''' in ORDER BY clauses.
    ''' </summary>
    Private Shared attributeNames As String() = {"TM1.[SiteID]"}

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        ' One data store per adapter, built on the configured SqlClient connection string; Cleanup
        ' disposes it after queries.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Ptsite()
        ' Order is still empty here, so both strings come out as " ORDER BY TM1.[SiteID]".
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' Sets or returns the Transaction object associated with this object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Transaction() As IDbTransaction
        Get
            Return (Me.daCurrentTransaction)
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

	''' <summary>
	''' AscendingOrder = False flips every direction, giving the reverse ordering. Example: one
	''' SiteID entry with ascending False gives " ORDER BY  TM1.[SiteID] DESC" for True and " ORDER
	''' BY  TM1.[SiteID]" for False.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim s As String = ""
		Dim sOrderSep As String = ""
		If ListOrder.Count > 0 Then
			sOrderSep = " ORDER BY "
		End If
		For Each Att As OrderAttribute In ListOrder
			If Att.OrderAttributeAscending = AscendingOrder Then
				s = s & sOrderSep & " " & Att.OrderAttributeString
			Else
				s = s & sOrderSep & " " & Att.OrderAttributeString & " DESC"
			End If
			sOrderSep = ", "
		Next
		' SiteID is appended as a final key whenever the list does not already name it, so rows
		' come in a total order; the TOP / NOT IN paging in executePrivate depends on that to skip
		' exactly the earlier rows.
		If Not s.Contains("TM1.[SiteID]") Then s = s & If(s = "", " ORDER BY ", ", ") & "TM1.[SiteID]"
		Return s
	End Function

    ''' <summary>
    ''' IDataAdapter interface members and member functions
    ''' </summary>
    ''' <remarks></remarks>

	' Default MissingMappingAction
	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			' The getter is fixed and the setter discards its value, so callers cannot change
			' mapping behaviour.
			Return Data.MissingMappingAction.Passthrough
		End Get
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property

	' Default MissingSchemaAction
	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return Data.MissingSchemaAction.Ignore
		End Get
		Set(ByVal Value As MissingSchemaAction)
		End Set
	End Property

	' TableMappings collection
	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			' A new empty collection is returned on every call, so mappings added to it have no
			' effect on filling.
			Return New DataTableMappingCollection
		End Get
	End Property

	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		' This method is not yet supported. Redirect to underlying DataSet Method.
		Dim dataTables(dataSet.Tables.Count - 1) As DataTable
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer _
    Implements IDataAdapter.Update
        ' The adapter only reads; any update attempt throws.
        Throw New InvalidOperationException
    End Function

    ''' <summary>
    ''' Returns a strongly typed array of IDataParameters required by an order.
    ''' </summary>
    ''' <returns>An array of strongly typed IDataParameter data fields.</returns>
    ''' <remarks>This method can be overloaded by the Entity Objects derived from thie class
    ''' to provide enumeration overloads for easier argument passing.</remarks>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim dbProviderFactory As DbProviderFactory
            ' The parameter comes from the SqlClient provider factory with an ANSI string type and
            ' no value; SetFillParameters supplies the value.
            dbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter As DbParameter
            parameter = dbProviderFactory.CreateParameter()
            parameter.ParameterName = "strSiteDescription"
            parameter.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {parameter}
        End If
        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal strSiteDescription As String)
        ' The description is stored on every call. The Fill(dataSet) and
        ' FillPage(dataSet, ...) overloads later read that stored value.
        GetFillParameters()
        fillDataParameters(0).Value = strSiteDescription
    End Sub

    ''' <summary>
    '''  Fills a DataSet.
    ''' </summary>
    ''' <remarks>Used to allow strongly typed Dataset to be passed in.</remarks>
    Public Overridable Function Fill(ByVal dataSet As vwSiteBySiteDescriptionDataSet, ByVal strSiteDescription As String) As Integer Implements IvwSiteBySiteDescriptionDataAdapter.Fill
        ' Rows already in the table are counted first, so the result is the number of rows this
        ' call adds, not the table total.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize must run before AV8strSite is assigned, because it resets that field to an
        ' empty string.
        Me.Initialize()
        Me.vwSiteBySiteDescriptionSet = dataSet
        SetFillParameters(strSiteDescription)
        AV8strSite = strSiteDescription
        ' Rebuilt on each call, so changes to Order made after construction take effect.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            executePrivate(0, -1)
        Finally
            ' Runs even when the query throws, so the data store is disposed on every path.
            Cleanup()
        End Try

		' Returns the number of rows filled.
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

    ''' <summary>
    ''' Same steps as Fill, but executePrivate receives the page bounds; the result counts only rows
    ''' this page adds.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwSiteBySiteDescriptionDataSet, ByVal strSiteDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSiteBySiteDescriptionDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwSiteBySiteDescriptionSet = dataSet
        SetFillParameters(strSiteDescription)
        AV8strSite = strSiteDescription
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount(ByVal strSiteDescription As String) As Integer Implements IvwSiteBySiteDescriptionDataAdapter.GetRecordCount
        Try
			SetFillParameters(strSiteDescription)
			' The description is also stored, so later parameterless Fill or FillPage calls reuse
			' it.
			Return GetInternalRecordCount(strSiteDescription)
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal strSiteDescription As String) As Integer
		If Not (daCurrentTransaction Is Nothing) Then
		    connptSiteSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
		Else
		    connptSiteSelect1 = dsDefault.GetReadOnlyConnection()
		End If

		' Same conditions as the select, filterString included, so the count that paging relies on
		' matches its rows.
		Dim whereString As String = " WHERE " & filterString & "  (TM1.[SiteIsActive] = 1) AND (TM1.[SiteDescription] = @strSiteDescription)"
        scmdbuf = "SELECT COUNT(*) FROM [ptSite] TM1" & whereString & "  "
		cmptSiteSelect1 = connptSiteSelect1.GetCommand(scmdbuf, False)
		' Added only when the command has no parameters, so a command already carrying
		' @strSiteDescription does not get a second one.
		If cmptSiteSelect1.IDbCommand.Parameters.Count = 0 Then
			cmptSiteSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSiteDescription", DbType.AnsiString, 50))
		End If
		cmptSiteSelect1.SetParameter(0, strSiteDescription)
		cmptSiteSelect1.ErrorMask = cmptSiteSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NoDataFound
		ptSiteSelect1 = cmptSiteSelect1.FetchData()
		' A NULL count is read as 0 instead of failing the conversion.
		If ptSiteSelect1.IsDBNull(0) Then
			m_RecordCount = 0
		Else
			m_RecordCount = ptSiteSelect1.GetInt32(0)
		End If
		ptSiteSelect1.Close()
		dsDefault.CloseConnection(connptSiteSelect1)

        Return m_RecordCount
    End Function

    ''' <summary>
    ''' This method will fill a strongly type dataset.
    ''' </summary>
    ''' <remarks>For standard calls into the data connection, an overload exists that 
    ''' allows a strongly typed dataset to be passed.</remarks>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwSiteBySiteDescriptionDataAdapter.Fill
        ' A DataSet of another type is filled through a typed copy that is then merged into it.
        vwSiteBySiteDescriptionSet = TryCast(dataSet, vwSiteBySiteDescriptionDataSet)
        ' A typed dataset is filled directly, through the overload that reads the stored
        ' description.
        If Not (vwSiteBySiteDescriptionSet Is Nothing) Then
            Return Fill(vwSiteBySiteDescriptionSet)
        Else
            vwSiteBySiteDescriptionSet = New vwSiteBySiteDescriptionDataSet()
            Fill(vwSiteBySiteDescriptionSet)
            dataSet.Merge(vwSiteBySiteDescriptionSet)
            ' The count comes from the temporary copy, which started empty, so it equals the rows
            ' fetched rather than the rows in the caller's dataset after the merge.
            Return vwSiteBySiteDescriptionSet.Tables(0).Rows.Count
        End If
    End Function

	Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSiteBySiteDescriptionDataAdapter.FillPage
        vwSiteBySiteDescriptionSet = TryCast(dataSet, vwSiteBySiteDescriptionDataSet)
        If Not (vwSiteBySiteDescriptionSet Is Nothing) Then
            Return FillPage(vwSiteBySiteDescriptionSet, startRow, maxRows)
        Else
            vwSiteBySiteDescriptionSet = New vwSiteBySiteDescriptionDataSet()
            FillPage(vwSiteBySiteDescriptionSet, startRow, maxRows)
            dataSet.Merge(vwSiteBySiteDescriptionSet)
            Return vwSiteBySiteDescriptionSet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Function Fill(ByVal dataSet As vwSiteBySiteDescriptionDataSet) As Integer Implements IvwSiteBySiteDescriptionDataAdapter.Fill
        ' Needs fillDataParameters to exist with a value, from GetFillParameters or an earlier call
        ' given a description. Otherwise ArgumentException is thrown.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not (fillDataParameters Is Nothing OrElse fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString())
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwSiteBySiteDescriptionDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSiteBySiteDescriptionDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not (fillDataParameters Is Nothing OrElse fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' maxRows below 0 means no limit; startRow 0 uses a plain TOP; a later start uses nested TOP /
    ''' NOT IN subqueries to skip the first startRow rows in the current order.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim nRecordCount As Integer
		Dim nCount As Integer

        If Not (daCurrentTransaction Is Nothing) Then
            connptSiteSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptSiteSelect2 = dsDefault.GetReadOnlyConnection()
        End If

		m_WhereString = " WHERE " & filterString & "  (TM1.[SiteIsActive] = 1) AND (TM1.[SiteDescription] = @strSiteDescription)"
        If maxRows >= 0 Then
            If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[SiteID], TM1.[SiteIsActive], TM1.[SiteDescription] FROM [ptSite] TM1" & m_WhereString & "" & orderString & ""
            Else
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                nRecordCount = GetInternalRecordCount(AV8strSite)
                ' Rows left for the page: with 25 matches, startRow 20 and maxRows 10, 25 < 30 but
                ' 25 >= 20, so 5; with 15 matches the result is 0. The value only decides the
                ' early return; the query still uses maxRows as its TOP.
                m_TopRowCount = IIf(nRecordCount >= (startRow + maxRows), maxRows, IIf(nRecordCount >= startRow, nRecordCount - startRow, 0))
                If m_TopRowCount = 0 Then
                    Return
                End If
				' The innermost query takes the first startRow SiteIDs, the middle one the next
				' maxRows SiteIDs not among them, and the outer query returns those rows sorted
				' again; startRow 20 with maxRows 10 yields rows 21 to 30.
				scmdbuf = "SELECT TM1.[SiteID], TM1.[SiteIsActive], TM1.[SiteDescription] FROM [ptSite] TM1" & " WHERE TM1.[SiteID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[SiteID] " & " FROM [ptSite] TM1" & m_WhereString & "" & sWhereSep & "TM1.[SiteID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[SiteID] " & " FROM [ptSite] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
			scmdbuf = "SELECT TM1.[SiteID], TM1.[SiteIsActive], TM1.[SiteDescription] FROM [ptSite] TM1" & m_WhereString & "" & orderString & " "
        End If
		cmptSiteSelect2 = connptSiteSelect2.GetCommand(scmdbuf, False)
		If cmptSiteSelect2.IDbCommand.Parameters.Count = 0 Then
			cmptSiteSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSiteDescription", DbType.AnsiString, 50))
		End If
		cmptSiteSelect2.SetParameter(0, AV8strSite)
		cmptSiteSelect2.ErrorMask = cmptSiteSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NoDataFound
		ptSiteSelect2 = cmptSiteSelect2.FetchData()

        nCount = 0
		' maxRows also caps the loop; with -1 the counter never equals it, so all rows are read.
		' HasMoreRows is refreshed from Read after each row.
		Do While cmptSiteSelect2.HasMoreRows AndAlso nCount <> maxRows
			m_SiteID = dsDefault.Db.GetInt64(ptSiteSelect2, 0, m__SiteIDIsNull)
			m_SiteIsActive = dsDefault.Db.GetBoolean(ptSiteSelect2, 1, m__SiteIsActiveIsNull)
			m_SiteDescription = dsDefault.Db.GetString(ptSiteSelect2, 2, m__SiteDescriptionIsNull)
			rowptSite = vwSiteBySiteDescriptionSet.ptSite.NewptSiteRow()
			' IIf stores DBNull when the column was NULL, otherwise the Int64 value.
			rowptSite("SiteID") = IIf(m__SiteIDIsNull, DBNull.Value, m_SiteID)
            AddRowPtsite()
            nCount += 1
			cmptSiteSelect2.HasMoreRows = ptSiteSelect2.Read
        Loop
		ptSiteSelect2.Close()

		dsDefault.CloseConnection(connptSiteSelect2)

        Me.Cleanup()
    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowPtsite()
		vwSiteBySiteDescriptionSet.ptSite.AddptSiteRow(rowptSite)
        ' AcceptChanges marks the fetched row Unchanged, so the dataset does not treat it as a
        ' pending insert.
        rowptSite.AcceptChanges()
    End Sub

    Public Property Filter() As String Implements IvwSiteBySiteDescriptionDataAdapter.Filter
        Get
            Return (Me.filterCondition)
        End Get
        Set(ByVal Value As String)
            Me.filterCondition = Value
            ' The raw condition is kept for the getter; the converted text is what the queries
            ' place ahead of the fixed conditions.
            Me.filterString = QueryHelper.AddFilterString(Me.filterCondition)
        End Set
    End Property


    Private Sub Init_order_Ptsite()
        Order = New ArrayList
    End Sub


    Public Shared Function GetAttributeName(ByVal attribute As vwSiteBySiteDescriptionDataAdapter.Attribute) As String
        Return (attributeNames(attribute))
    End Function

    Public Enum Attribute
        SiteID
    End Enum

    ''' <summary>
    ''' Resets every per-call field, so values from an earlier fill do not carry into the next one.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = _
            New ResourceManager("Tables", _
            System.Reflection.Assembly.GetExecutingAssembly)

        AV8strSite = ""
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        'Ptsite Fields
        m__SiteIDIsNull = False
        m_SiteID = CType(Nothing, Int64)
        'Ptsite Fields
        m__SiteIsActiveIsNull = False
        m_SiteIsActive = CType(Nothing, Boolean)
        'Ptsite Fields
        m__SiteDescriptionIsNull = False
        m_SiteDescription = ""

        ' A transaction with a live connection is kept; otherwise the one in the thread's named
        ' transaction slot, possibly Nothing, is used.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData( _
                     Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' Ordering entry for the Order list; the column text is looked up from attributeNames once, at
    ''' construction.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            MyBase.New()
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            OrderAttributeString = vwSiteBySiteDescriptionDataAdapter.attributeNames(CType(OrderAttributeName, Integer))
        End Sub

        Public Sub New(ByVal orderAttributeName As Attribute)
            MyBase.New()
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            OrderAttributeString = vwSiteBySiteDescriptionDataAdapter.attributeNames(CType(OrderAttributeName, Integer))
        End Sub

    End Class

End Class
