' Loads rows of the xAttachmentType table into a typed vwAttachmentTypeDataSet through the
' IDataAdapter shape, filtered by a description substring and an active flag. Each Fill or
' FillPage resets per-call state in Initialize and stores the two filter values both in
' fillDataParameters and in AV8strAtta/AV9blnIsAc. It then rebuilds the ORDER BY strings from
' Order and runs executePrivate, which builds the SELECT, reads each record and appends it to the
' set. GetInternalRecordCount issues a matching COUNT(*) for GetRecordCount and for pages after
' the first. Queries use the current Transaction's connection when one is set, and Cleanup
' disposes dsDefault at the end of every public call.
Option Strict On
Option Explicit On
Option Infer Off

Imports DeklaritLibrary
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Resources
Imports System.Reflection
Imports System.Data.Common

''' <summary>
''' Each call overwrites fields such as vwAttachmentTypeSet, scmdbuf and the command and reader
''' objects, so one instance serves one fill at a time.
''' </summary>
Public Class vwAttachmentTypeDataAdapter
    Implements IDataAdapter
	Implements IvwAttachmentTypeDataAdapter
	' The typed DataSet
    Dim vwAttachmentTypeSet As vwAttachmentTypeDataSet
    ''' <summary>
    ''' Supplied by the caller or, in Initialize, taken from the thread's named data slot; when set,
    ''' both queries run on its connection instead of a new one.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' filterCondition keeps the raw text given to Filter; filterString is the QueryHelper form
    ''' that is spliced into each WHERE clause.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' Both order strings are rebuilt from Order in the constructor and at the start of every Fill
    ''' and FillPage, so changes to Order take effect on the next fill.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Created lazily by GetFillParameters; the parameterless Fill and FillPage overloads reuse the
    ''' values last stored here.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    Private rowxAttachmentType As vwAttachmentTypeDataSet.xAttachmentTypeRow
    ''' <summary>
    ''' m_RecordCount holds the last COUNT(*) result; m_TopRowCount holds the number of rows the
    ''' requested page can hold.
    ''' </summary>
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer

    ' Variables for PAV
    Private m_AttachmentTypeID As Long
    ''' <summary>
    ''' scmdbuf holds the SQL text about to run; m_WhereString holds the WHERE clause shared by the
    ''' page query and its subqueries.
    ''' </summary>
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private AV9blnIsAc As Boolean
    ''' <summary>
    ''' Set by the dsDefault.Db getters to show whether the column just read was NULL, so the row
    ''' gets DBNull instead of a default value.
    ''' </summary>
    Private m__AttachmentTypeIDIsNull As Boolean
    Private m__AttachmentTypeDescriptionIsNull As Boolean
    Private m__AttachmentTypeIsActiveIsNull As Boolean
    Private m_AttachmentTypeIsActive As Boolean
    ''' <summary>
    ''' AV8strAtta and AV9blnIsAc keep the filter values for executePrivate; lV8strAtta is the
    ''' padded form bound to the LIKE parameter.
    ''' </summary>
    Private AV8strAtta As String
    Private lV8strAtta As String
    Private m_AttachmentTypeDescription As String

    ''' <summary>
    ''' Shared by every query of this instance and disposed by Cleanup at the end of each public
    ''' call.
    ''' </summary>
    Private dsDefault As DataStore = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    ''' <summary>
    ''' The Select1 objects run the COUNT(*) query; the Select2 objects run the row query in
    ''' executePrivate.
    ''' </summary>
    Private connxAttachmentTypeSelect1 As ReadOnlyConnection
    Private cmxAttachmentTypeSelect1 As ReadOnlyCommand
    Private xAttachmentTypeSelect1 As IDataReader
    Private connxAttachmentTypeSelect2 As ReadOnlyConnection
    Private cmxAttachmentTypeSelect2 As ReadOnlyCommand
    Private xAttachmentTypeSelect2 As IDataReader

	'REGION Constructor
    Public Sub New()
        MyBase.New()
        ' Order starts as an empty list, so both order strings become ' ORDER BY
        ' TM1.[AttachmentTypeID]'.
        Init_order_Xattachmenttype()
        ' GenXAS
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
	End Sub
    'ENDREGION Constructor

    'REGION Order attributes structure
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, _
                       ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The enum value indexes attributeNames directly, so only AttachmentTypeID (0) and
            ' AttachmentTypeDescription (1) are valid; any other value throws
            ' IndexOutOfRangeException.
            Me.OrderAttributeString = attributeNames(CType(OrderAttributeName, Integer))
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            ' This overload defaults the key to ascending.
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CType(OrderAttributeName, Integer))
        End Sub
    End Class
    'ENDREGION Order attributes structure

    'REGION Accessors
    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property
    'ENDREGION Accessors

    'REGION Order property and support subs
    '***************************************************************************
    ' Holds the array list representing the current order by clause
    Public Property Order() As ArrayList
        Get
            ' Callers add OrderAttribute items to this list; it is read only when the order
            ' strings are rebuilt.
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    '***************************************************************************
    ' Utility function
    ' Generates the order string to be inserted in ORDER BY clauses
    ' TM1.[AttachmentTypeID] ends the clause when the list lacks it, so no two rows tie.
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, _
                                          ByVal AscendingOrder As Boolean) As String
        Dim attrib As OrderAttribute
        Dim strOrder As String = ""
        Dim firstSort As String = ""

        ' With Order holding Description ascending, the True call yields ' ORDER BY
        ' TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeID]' and the False call yields '
        ' ORDER BY  TM1.[AttachmentTypeDescription] DESC, TM1.[AttachmentTypeID]'; any key whose
        ' direction differs from AscendingOrder gets DESC.
        If ListOrder.Count > 0 Then
            firstSort = " ORDER BY "
        End If

        For Each attrib In ListOrder
            ' Add this attribute only if the order is what we want
            If attrib.OrderAttributeAscending = AscendingOrder Then
                strOrder = strOrder + firstSort + " " + attrib.OrderAttributeString
            Else
                strOrder = strOrder + firstSort + " " + attrib.OrderAttributeString + " DESC"
            End If
            ' Always use ", " after the first sort token
            firstSort = ", "
        Next

        ' The test is a plain substring check on the built text; with an empty Order the result is
        ' just ' ORDER BY TM1.[AttachmentTypeID]'.
        If Not strOrder.Contains("TM1.[AttachmentTypeID]") Then strOrder = strOrder & If(strOrder = "", " ORDER BY ", ", ") & "TM1.[AttachmentTypeID]"
        Return strOrder
    End Function
    'ENDREGION Order property and support subs
	'REGION Data Adapter

#Region "Implements IDataAdapter"

    Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' The setter ignores its value; the getter always reports Passthrough.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            ' The setter ignores its value; the getter always reports Ignore.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			' A new, empty collection is returned on each read, so mappings a caller adds are not
			' kept.
			Return New DataTableMappingCollection
		End Get
	End Property

    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        ' No schema is read from the database; the set's existing tables are copied into an array,
        ' and an empty set gives an empty array.
        Dim dt(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dt, 0)
        Return dt
    End Function

    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        ' The adapter only reads, so any attempt to write changes back fails.
        Throw New InvalidOperationException()
    End Function

    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        ' The parameters are created once and cached; they carry only names and types, and
        ' SetFillParameters sets their values.
        If fillDataParameters Is Nothing Then
            Dim dbFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim strAttachmentTypeDescriptionParameter As DbParameter = dbFactory.CreateParameter
            strAttachmentTypeDescriptionParameter.ParameterName = "strAttachmentTypeDescription"
            strAttachmentTypeDescriptionParameter.DbType = DbType.AnsiString
            Dim blnIsActiveParameter As DbParameter = dbFactory.CreateParameter
            blnIsActiveParameter.ParameterName = "blnIsActive"
            blnIsActiveParameter.DbType = DbType.Boolean
            fillDataParameters = New DbParameter() {strAttachmentTypeDescriptionParameter, blnIsActiveParameter}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Stores the filter values so that the parameterless Fill and FillPage overloads can repeat
    ''' the last query.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strAttachmentTypeDescription
        fillDataParameters(1).Value = blnIsActive
    End Sub

    ''' <summary>
    ''' This returns the number of rows loaded. GetRecordCount gives the count of all matches.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwAttachmentTypeDataSet, ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean) As Integer Implements IvwAttachmentTypeDataAdapter.Fill
		' The count is taken before loading, so the return value is only the rows this call added
		' to a set that may already hold rows.
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Initialize must run before the filter values are stored, because it clears AV8strAtta
		' and AV9blnIsAc.
		Initialize()
		vwAttachmentTypeSet = dataSet
		SetFillParameters(strAttachmentTypeDescription, blnIsActive)
		AV8strAtta = strAttachmentTypeDescription
		AV9blnIsAc = blnIsActive
        ' GenXAS
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

		Try
            ' Start row 0 with maxRows -1 selects every matching row without paging.
            Me.executePrivate(0, -1)
		Finally
            ' Runs even when the query fails, so dsDefault is disposed on every path.
            Me.Cleanup()
		End Try
        ''ENDREGION Fill
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwAttachmentTypeDataSet, ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAttachmentTypeDataAdapter.FillPage
        ''REGION FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwAttachmentTypeSet = dataSet
        SetFillParameters(strAttachmentTypeDescription, blnIsActive)
        AV8strAtta = strAttachmentTypeDescription
        AV9blnIsAc = blnIsActive
        ' GenXAS
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow is the zero-based number of matching rows to skip, and maxRows caps the
            ' rows loaded.
            Me.executePrivate(startRow, maxRows)
        Finally
            Me.Cleanup()
        End Try
        ''ENDREGION FillPage
		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

    ' This method is to be used to obtain record count. 
    ' It is intended to be called prior to any fill method.
	Public Overridable Function GetRecordCount(ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean) As Integer Implements IvwAttachmentTypeDataAdapter.GetRecordCount
		Dim nCountRows As Integer
		Try
			' Storing the parameters here also lets a later parameterless Fill reuse these values.
			SetFillParameters(strAttachmentTypeDescription, blnIsActive)
			nCountRows = GetInternalRecordCount(strAttachmentTypeDescription, blnIsActive)
		Finally
			Cleanup()
		End Try
		Return nCountRows
    End Function

	Private Function GetInternalRecordCount(ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean) As Integer
        ''REGION GetInternalRecordCount
        ' Create Connection object
        If Not Me.daCurrentTransaction Is Nothing Then
            ' Inside a transaction the count runs on that transaction's connection, so it executes
            ' within the caller's transaction.
            Me.connxAttachmentTypeSelect1 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            Me.connxAttachmentTypeSelect1 = dsDefault.GetReadOnlyConnection
        End If
        ' Place the where clause into its string
        Dim sWhere As String
        ' filterString goes first, ahead of the two fixed conditions; the LIKE wraps the parameter
        ' in '%' so the description may occur anywhere in the column.
        sWhere = " WHERE " & filterString & "  (TM1.[AttachmentTypeDescription] like '%' + @strAttachmentTypeDescription + '%') AND (TM1.[AttachmentTypeIsActive] = @blnIsActive)"
        ' Set the query string
        scmdbuf = "SELECT COUNT(*) " & _
            "FROM [xAttachmentType] TM1" & sWhere & "  "
        ' Create Command object
        Me.cmxAttachmentTypeSelect1 = connxAttachmentTypeSelect1.GetCommand(scmdbuf, False)
        ' Add MultiSelect objects
        If cmxAttachmentTypeSelect1.IDbCommand.Parameters.Count = 0 Then
            ' Parameters are added only when the command has none, so a command that already
            ' carries them does not get a second set; values are then bound by position 0 and 1.
            cmxAttachmentTypeSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strAttachmentTypeDescription", DbType.AnsiString, 50))
            cmxAttachmentTypeSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        End If
        ' Set Parameters
        Me.lV8strAtta = StringUtil.PadRight(StringUtil.RTrim(strAttachmentTypeDescription), 50, "%")
        cmxAttachmentTypeSelect1.SetParameter(0, Me.lV8strAtta)
        cmxAttachmentTypeSelect1.SetParameter(1, blnIsActive)
        cmxAttachmentTypeSelect1.ErrorMask = cmxAttachmentTypeSelect1.ErrorMask Or ErrorMask.DoesNotExistOk
        ' Execute Select statement
        xAttachmentTypeSelect1 = cmxAttachmentTypeSelect1.FetchData()
        ' A NULL count is read as 0.
        If xAttachmentTypeSelect1.IsDBNull(0) Then m_RecordCount = 0 Else m_RecordCount = xAttachmentTypeSelect1.GetInt32(0)
        ' Close cursor 
        xAttachmentTypeSelect1.Close()
        ' The reader is closed before its connection is handed back to dsDefault.
        dsDefault.CloseConnection(connxAttachmentTypeSelect1)
        ''ENDREGION GetInternalRecordCount
        Return m_RecordCount
	End Function

    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer
		' A typed set is filled directly; any other DataSet is filled through a temporary typed
		' set that is then merged into it.
		vwAttachmentTypeSet = TryCast(dataSet, vwAttachmentTypeDataSet)
		' This calls the parameterless typed overload, which needs filter values stored by an
		' earlier call and otherwise throws ArgumentException.
		If vwAttachmentTypeSet IsNot Nothing Then Return Me.Fill(vwAttachmentTypeSet)

		vwAttachmentTypeSet = New vwAttachmentTypeDataSet
		Me.Fill(vwAttachmentTypeSet)
		dataSet.Merge(vwAttachmentTypeSet)

		' This returns the total rows in the temporary set, which equals the rows loaded because
		' that set started empty.
		Return vwAttachmentTypeSet.Tables(0).Rows.Count
	End Function

    ''' <summary>
    ''' The explicit interface member forwards to the public overload, so IDataAdapter callers get
    ''' the same behaviour.
    ''' </summary>
    Private Function IDataAdapterFill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function

    ' This is required since we cannot overload the methods defined in the interface
    Private Overloads Function IfillFill(ByVal dataSet As System.Data.DataSet) As Integer Implements IvwAttachmentTypeDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function
    
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAttachmentTypeDataAdapter.FillPage
        ' Same typed-or-merge path as Fill(DataSet), with paging.
        vwAttachmentTypeSet = TryCast(dataSet, vwAttachmentTypeDataSet)
        If vwAttachmentTypeSet IsNot Nothing Then Return Me.FillPage(vwAttachmentTypeSet, startRow, maxRows)

        vwAttachmentTypeSet = New vwAttachmentTypeDataSet()
        Me.FillPage(vwAttachmentTypeSet, startRow, maxRows)
        dataSet.Merge(vwAttachmentTypeSet)

        Return vwAttachmentTypeSet.Tables(0).Rows.Count
    End Function

#End Region
    ''ENDREGION Data Adapter

    'REGION Fill method overloads
    Public Overridable Function Fill(ByVal dataSet As vwAttachmentTypeDataSet) As Integer Implements IvwAttachmentTypeDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Filter values come from the last SetFillParameters call, and with none stored
        ' ArgumentException is thrown. The Boolean round-trips through ToString, for example True
        ' becomes 'True' and parses back.
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Me.Fill(dataSet, CType(fillDataParameters(0).Value.ToString(), String), Boolean.Parse(fillDataParameters(1).Value.ToString()))
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	Public Overridable Function FillPage(ByVal dataSet As vwAttachmentTypeDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAttachmentTypeDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		' Same reuse of stored filter values as the parameterless Fill.
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Me.FillPage(dataSet, CType(fillDataParameters(0).Value.ToString(), String), Boolean.Parse(fillDataParameters(1).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    'ENDREGION Fill method overloads

#Region "Read Only"

    'REGION Pick method
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Chooses one of three queries from startRow and maxRows, binds the stored filter values,
        ' and copies each fetched record into vwAttachmentTypeSet until rows run out or maxRows
        ' rows are read.
        Dim nRecordCount As Integer

        If Not Me.daCurrentTransaction Is Nothing Then
            Me.connxAttachmentTypeSelect2 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            Me.connxAttachmentTypeSelect2 = dsDefault.GetReadOnlyConnection
        End If

        Me.m_WhereString = " WHERE " & filterString & "  (TM1.[AttachmentTypeDescription] like '%' + @strAttachmentTypeDescription + '%') AND (TM1.[AttachmentTypeIsActive] = @blnIsActive)"
        ' maxRows -1 means no limit; otherwise startRow 0 uses a plain TOP query.
        If maxRows >= 0 Then
            If startRow = 0 Then
                ' Forward cursor
                Me.scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeIsActive] FROM [xAttachmentType] TM1" & Me.m_WhereString & "" & orderString & ""
            Else
                ' m_WhereString was just built with a leading WHERE, so it never equals the empty
                ' string, and the separator for the extra NOT IN condition is AND.
                If String.Compare(Me.m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If
                ' Compute the top row count
                nRecordCount = Me.GetInternalRecordCount(Me.AV8strAtta, Me.AV9blnIsAc)
                ' With 25 matches, startRow 20 and maxRows 10, 25 is below 30 but at least 20, so
                ' the page holds 5 rows; with startRow 30 the page holds 0 rows and the method
                ' returns before any row query.
                Me.m_TopRowCount = CType(IIf(nRecordCount >= startRow + maxRows, maxRows, IIf(nRecordCount >= startRow, nRecordCount - startRow, 0)), Integer)
                ' When the page is not empty, the query below takes the first startRow IDs in
                ' orderString order and skips them with NOT IN. It then takes the next maxRows
                ' IDs, and the outer SELECT returns those rows sorted again.
                If Me.m_TopRowCount = 0 Then Exit Sub
                ' Forward cursor for page >= 2
                Me.scmdbuf = "SELECT TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], " & _
                    "TM1.[AttachmentTypeIsActive] FROM [xAttachmentType] TM1 " & _
                    "WHERE TM1.[AttachmentTypeID] IN " & _
                    "( SELECT TOP " & maxRows.ToString & " TM1.[AttachmentTypeID] " & _
                    " FROM [xAttachmentType] TM1" & Me.m_WhereString & Me.sWhereSep & "TM1.[AttachmentTypeID] NOT" & _
                    " IN ( SELECT TOP " & startRow.ToString & " TM1.[AttachmentTypeID] " & _
                    " FROM [xAttachmentType] TM1" & Me.m_WhereString & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            ' Forward cursor - no paging
            Me.scmdbuf = "SELECT TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeI" & _
                "sActive] FROM [xAttachmentType] TM1" & Me.m_WhereString & "" & orderString & " "
        End If

        Me.cmxAttachmentTypeSelect2 = connxAttachmentTypeSelect2.GetCommand(scmdbuf, False)
        ' Set Parameters
        ' Add MultiSelect objects
        If cmxAttachmentTypeSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentTypeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strAttachmentTypeDescription", DbType.AnsiString, 50))
            cmxAttachmentTypeSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        End If
        ' Bound from AV8strAtta and AV9blnIsAc rather than from method arguments, so
        ' executePrivate relies on Fill or FillPage having set them.
        Me.lV8strAtta = StringUtil.PadRight(StringUtil.RTrim(Me.AV8strAtta), 50, "%")
        cmxAttachmentTypeSelect2.SetParameter(0, Me.lV8strAtta)
        cmxAttachmentTypeSelect2.SetParameter(1, Me.AV9blnIsAc)
        cmxAttachmentTypeSelect2.ErrorMask = cmxAttachmentTypeSelect2.ErrorMask Or ErrorMask.DoesNotExistOk
        ' Execute Select statement
        Me.xAttachmentTypeSelect2 = cmxAttachmentTypeSelect2.FetchData()

        ' Retrieve values into the PV
        Dim nRecordsRead As Integer
        nRecordsRead = 0
        ' maxRows -1 never equals the counter, so an unpaged fill reads every row; a paged fill
        ' stops after maxRows rows even if the reader has more.
        Do While cmxAttachmentTypeSelect2.HasMoreRows AndAlso nRecordsRead <> maxRows
            Me.m_AttachmentTypeID = dsDefault.Db.GetInt64(Me.xAttachmentTypeSelect2, 0, Me.m__AttachmentTypeIDIsNull)
            Me.m_AttachmentTypeDescription = dsDefault.Db.GetString(Me.xAttachmentTypeSelect2, 1, Me.m__AttachmentTypeDescriptionIsNull)
            Me.m_AttachmentTypeIsActive = dsDefault.Db.GetBoolean(Me.xAttachmentTypeSelect2, 2, Me.m__AttachmentTypeIsActiveIsNull)
            Me.rowxAttachmentType = vwAttachmentTypeSet.xAttachmentType.NewxAttachmentTypeRow
            ' NULL columns flagged by the getters become DBNull in the row.
            Me.rowxAttachmentType.Item("AttachmentTypeID") = IIf(Me.m__AttachmentTypeIDIsNull, DBNull.Value, Me.m_AttachmentTypeID)
            Me.rowxAttachmentType.Item("AttachmentTypeDescription") = IIf(Me.m__AttachmentTypeDescriptionIsNull, DBNull.Value, Me.m_AttachmentTypeDescription)
            Me.AddRowXattachmenttype()
            nRecordsRead = nRecordsRead + 1
            ' The next Read decides whether the loop continues.
            cmxAttachmentTypeSelect2.HasMoreRows = Me.xAttachmentTypeSelect2.Read
        Loop

        Me.xAttachmentTypeSelect2.Close()
        dsDefault.CloseConnection(connxAttachmentTypeSelect2)

        Me.Cleanup()
    End Sub
    'ENDREGION Pick method

	'REGION Clean up
	Protected Sub Cleanup()
		' Disposes the shared data store; Fill, FillPage and GetRecordCount each call this in a
		' Finally block.
		dsDefault.Dispose()
    End Sub
    'ENDREGION Clean up

#Region "Implements IvwAttachmentTypeDataAdapter"

    'REGION DataSet changes
	'***************************************************************************
    Private Sub AddRowXattachmenttype()
        ' AcceptChanges marks the added row Unchanged, so the loaded set shows no pending inserts.
        vwAttachmentTypeSet.xAttachmentType.AddxAttachmentTypeRow(Me.rowxAttachmentType)
        Me.rowxAttachmentType.AcceptChanges()
    End Sub
    'ENDREGION DataSet changes

    'REGION ReadOnly Filter Support
    Public Property Filter() As String Implements IvwAttachmentTypeDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal value As String)
            ' Setting Filter rebuilds filterString at once, and the new text applies to the next
            ' count or fill.
            filterCondition = value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
    'ENDREGION ReadOnly Filter Support

    'REGION Default order
    Private Sub Init_order_Xattachmenttype()
        ' An empty list leaves only the AttachmentTypeID key in the order strings.
        Me.Order = New ArrayList
    End Sub
#End Region
#End Region

    '***************************************************************************
    ' Holds the name of the attributes of the table
    Shared attributeNames() As String = New String() {"TM1.[AttachmentTypeID]", _
                                                      "TM1.[AttachmentTypeDescription]"}
    ' Utility function
    ' Gets the attribute name 
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        ' Throws IndexOutOfRangeException for values outside 0 and 1, because the array has two
        ' entries.
        Return attributeNames(CType(attribute, Integer))
    End Function

    'REGION Initialize
    Private Sub Initialize()
        ' Resets every per-call field, so values from an earlier fill do not carry into this one.
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
        AV8strAtta = ""
        AV9blnIsAc = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strAtta = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__AttachmentTypeIDIsNull = False
        m_AttachmentTypeID = 0
        m__AttachmentTypeDescriptionIsNull = False
        m_AttachmentTypeDescription = ""
        m__AttachmentTypeIsActiveIsNull = False
        m_AttachmentTypeIsActive = False
        ' GenXAS
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' A transaction with no connection is replaced by whatever IDbTransaction the current
            ' thread holds in the named slot; that may be Nothing, and a fresh connection is then
            ' used.
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
    'ENDREGION Initialize

    Public Enum Attribute As Integer
        ''' <summary>
        ''' These values double as indexes into attributeNames, so their order must match that
        ''' array.
        ''' </summary>
        AttachmentTypeID = 0
        AttachmentTypeDescription = 1
    End Enum

End Class
