' Loads rows of the xCompanies table whose code and name equal two given strings into a typed
' sCompaniesDataSet, either all matches or one page of them. Fill and FillPage reset state through
' Initialize, store the two strings, rebuild the ORDER BY text from Order and hand off to
' executePrivate. executePrivate builds the SELECT, runs it through the DataStore made in the
' constructor and appends each row; a page request first asks GetInternalRecordCount how many rows
' match. The parameter array from GetFillParameters keeps the last strings, so the overloads
' without them can repeat a query. The Filter text and the current or thread-slot transaction
' apply to every query.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Configuration
Imports System.Resources
Imports System.Reflection
Imports System.Threading
Imports Deklarit.Data
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.Security

Public Class sCompaniesDataAdapter
    Implements IDataAdapter, IsCompaniesDataAdapter

#Region "Definition of Global Variables"
	''' <summary>
	''' Typed dataset of the current call; executePrivate and AddRowXcompanies add rows to its
	''' xCompanies table.
	''' </summary>
	Dim sCompaniesSet As sCompaniesDataSet
    ''' <summary>
    ''' When set, both queries run on this transaction's connection instead of a read-only
    ''' connection from the DataStore; Initialize fills it from the thread's named data slot when it
    ''' is empty.
    ''' </summary>
    Dim daCurrentTransaction As IDbTransaction

	' Filtering
	Dim filterCondition As String
	''' <summary>
	''' Result of QueryHelper.AddFilterString for the Filter text; it is placed directly after "
	''' WHERE ", ahead of the code and name conditions, in both queries.
	''' </summary>
	Dim filterString As String
    Dim filterStringCond As String

	' Ordering
    Dim orderString As String
    Dim reverseOrderString As String
    ''' <summary>
    ''' List of OrderAttribute items read by GetOrderString; it starts empty, which yields ordering
    ''' by TM1.[CompanyID] alone.
    ''' </summary>
    Dim orderArray As ArrayList

	' Fetching Data
    Dim fillDataParameters As DbParameter()
    Dim rowxCompanies As sCompaniesDataSet.xCompaniesRow
    Dim m_RecordCount As Integer
    ''' <summary>
    ''' Rows a page request can still return, worked out in executePrivate; zero ends the request
    ''' before any row query runs.
    ''' </summary>
    Dim m_TopRowCount As Integer

	' Command Local Variables
    Dim m_CompanyID As Long
    Dim scmdbuf As String
    Dim m_WhereString As String
    ''' <summary>
    ''' Joins the paging subquery's NOT IN condition to the existing WHERE clause.
    ''' </summary>
    Dim sWhereSep As String

	' Cursor Local Variables
    Dim m__CompanyIDIsNull As Boolean
    Dim m__CompanyNameIsNull As Boolean
    Dim m__CompanyCodeIsNull As Boolean
    ''' <summary>
    ''' Code and name of the current call, read by executePrivate and its record count; Initialize
    ''' blanks them, so callers set them after it.
    ''' </summary>
    Dim AV8strCode As String
    Dim AV9strName As String
    Dim m_CompanyName As String
    Dim m_CompanyCode As String

	' Connection and Command Declarations
    Dim dsDefault As DataStore
    Dim connxCompaniesSelect1 As ReadOnlyConnection
    Dim cmxCompaniesSelect1 As ReadOnlyCommand
    Dim xCompaniesSelect1 As IDataReader
    Dim connxCompaniesSelect2 As ReadOnlyConnection
    Dim cmxCompaniesSelect2 As ReadOnlyCommand
    Dim xCompaniesSelect2 As IDataReader

	' Error Handling Variables
    Dim resourceManager As System.Resources.ResourceManager
    Dim resourceManagerTables As System.Resources.ResourceManager

#End Region

    Public Sub New()
        ' The DataStore is built once per adapter for SQL Server, with the configured connection
        ' string and the transaction slot name; every query connection comes from it.
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        ' Order starts as an empty list, so both initial order strings become " ORDER BY
        ' TM1.[CompanyID]".
        Init_order_Xcompanies()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

	' Property to get or set the current Transaction.
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

	' Property to get or set the Order Array
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ' GetOrderString function
    ' TM1.[CompanyID] ends the clause when the list lacks it, so no two rows tie.
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim orderString As String = ""
        Dim sep As String = ""
        ' The ORDER BY prefix goes only before the first item; each later item is joined with ",
        ' ".
        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If
        For Each orderAttr In ListOrder
            ' An item is marked DESC when its direction differs from AscendingOrder, so the False
            ' call mirrors the True one. Example: one CompanyID item with ascending False gives "
            ' ORDER BY  TM1.[CompanyID] DESC" for True and " ORDER BY  TM1.[CompanyID]" for False.
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderString = orderString + sep + " " + orderAttr.OrderAttributeString
            Else
                orderString = orderString + sep + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            sep = ", "
        Next
        If Not orderString.Contains("TM1.[CompanyID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[CompanyID]"
        Return orderString
    End Function

	' MissingMappingAction
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' Always reports Passthrough; the setter keeps nothing.
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

	' MissingSchemaAction
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' Always reports Ignore; the setter keeps nothing.
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    ' TableMappings
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new, empty collection is made on each read, so mappings added to it have no effect
            ' on Fill.
            Dim coll As DataTableMappingCollection = New DataTableMappingCollection()
            Return coll
        End Get
    End Property

    ' FillSchema
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim tables As DataTable()
        ' Returns the dataset's existing tables in order, without reading schema from the
        ' database; schemaType is not used. An empty dataset gives ReDim to -1, that is, an empty
        ' array.
        ReDim tables(dataSet.Tables.Count - 1)
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

	' Update
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' Update always throws InvalidOperationException, so changes can't be written back through
        ' this adapter.
        Throw New InvalidOperationException()
    End Function

    ' GetFillParameters
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' The parameters are made once and reused. Callers get the stored array itself, so values
        ' set on it are what the parameterless Fill and FillPage later use.
        If (fillDataParameters Is Nothing) Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim strCodeParam As DbParameter = factory.CreateParameter()
            strCodeParam.ParameterName = "strCode"
            strCodeParam.DbType = DbType.AnsiString
            Dim strNameParam As DbParameter = factory.CreateParameter()
            strNameParam.ParameterName = "strName"
            strNameParam.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {strCodeParam, strNameParam}
        End If

        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal strCode As String, ByVal strName As String)
        ' Makes sure the array exists before slots 0 and 1 are written; strCode goes to slot 0 and
        ' strName to slot 1.
        If (fillDataParameters Is Nothing) Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strCode
        fillDataParameters(1).Value = strName
    End Sub

	' Fill
    Public Overridable Function Fill(ByVal dataSet As sCompaniesDataSet, ByVal strCode As String, ByVal strName As String) As Integer Implements IsCompaniesDataAdapter.Fill

        ' Counting rows first lets the result be only the rows added, even when the table already
        ' held rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize runs first because it blanks the stored code and name that the next lines
        ' set.
        Initialize()
        sCompaniesSet = dataSet
        SetFillParameters(strCode, strName)
        AV8strCode = strCode
        AV9strName = strName
        ' The order strings are rebuilt here so changes made to Order since construction take
        ' effect.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' Start row 0 with max rows -1 selects the unpaged query in executePrivate.
            executePrivate(0, -1)
        Finally
            ' Runs even when the query throws, disposing the DataStore.
            Cleanup()
        End Try
        ' The result is the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	' Fill Page
    Public Overridable Function FillPage(ByVal dataSet As sCompaniesDataSet, ByVal strCode As String, ByVal strName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsCompaniesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Initialize()
        sCompaniesSet = dataSet
        SetFillParameters(strCode, strName)
        AV8strCode = strCode
        AV9strName = strName
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)


        Try
            ' A maxRows of 0 or more selects one of the paged query shapes.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ' GetRecordCount
    Public Overridable Function GetRecordCount(ByVal strCode As String, ByVal strName As String) As Integer Implements IsCompaniesDataAdapter.GetRecordCount

        Dim retVal As Integer

        Try
            ' Also stores the strings in the fill parameters, so a later parameterless Fill
            ' repeats this query.
            SetFillParameters(strCode, strName)
            retVal = GetInternalRecordCount(strCode, strName)
        Finally
            Cleanup()
        End Try
        Return retVal
    End Function

	' GetInternalRecordCount
    Private Function GetInternalRecordCount(ByVal strCode As String, ByVal strName As String) As Integer

        ' Initialization for Default Connection
        If Not (daCurrentTransaction Is Nothing) Then
            ' Inside a transaction the count runs on that transaction's connection.
            connxCompaniesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxCompaniesSelect1 = dsDefault.GetReadOnlyConnection()
        End If

        ' Build command string
        Dim where As String = " WHERE " & filterString & "  (TM1.[CompanyCode] = @strCode) AND (TM1.[CompanyName] = @strName)"
        ' Uses the same WHERE text as executePrivate, so the page limits agree with the row query.
        scmdbuf = "SELECT COUNT(*) FROM [xCompanies] TM1" & where & "  "

        ' Get Parameterised Command
        cmxCompaniesSelect1 = connxCompaniesSelect1.GetCommand(scmdbuf, False)

        ' Initializations for parameters
        If cmxCompaniesSelect1.IDbCommand.Parameters.Count = 0 Then
            ' Parameters are added only when the command has none, so a command that already
            ' carries them gets no duplicates; both are AnsiString of size 50.
            cmxCompaniesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCompaniesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If

        ' Sets values for parameters
        cmxCompaniesSelect1.SetParameter(0, strCode)
        cmxCompaniesSelect1.SetParameter(1, strName)

        ' Executes the Command
        cmxCompaniesSelect1.ErrorMask = cmxCompaniesSelect1.ErrorMask Or ErrorMask.AcceptOneEmptyRow
        ' No Read call follows, so column 0 of the COUNT result is taken straight after FetchData.
        xCompaniesSelect1 = cmxCompaniesSelect1.FetchData()

        ' Construct data reader
        If xCompaniesSelect1.IsDBNull(0) Then
            ' A null count is treated as 0.
            m_RecordCount = 0
        Else

            m_RecordCount = xCompaniesSelect1.GetInt32(0)
        End If

        ' Close the reader
        xCompaniesSelect1.Close()

        ' Close the connection
        dsDefault.CloseConnection(connxCompaniesSelect1)

        Return m_RecordCount
    End Function

	' Fill 1
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IsCompaniesDataAdapter.Fill

        ' A typed dataset goes straight to the typed overload; any other DataSet is filled through
        ' a new typed copy that is then merged in.
        sCompaniesSet = TryCast(dataSet, sCompaniesDataSet)
        If Not sCompaniesSet Is Nothing Then
            Return Fill(sCompaniesSet)
        Else

            ' Fill with typed dataset
            sCompaniesSet = New sCompaniesDataSet()
            Fill(sCompaniesSet)

            ' Merge dataset with untyped dataset
            dataSet.Merge(sCompaniesSet)

            ' The copy is new, so its row count equals the rows this call loaded.
            Return sCompaniesSet.Tables(0).Rows.Count
        End If
    End Function

    ' Fill 2
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsCompaniesDataAdapter.FillPage

        sCompaniesSet = TryCast(dataSet, sCompaniesDataSet)
        If Not sCompaniesSet Is Nothing Then
            Return FillPage(sCompaniesSet, startRow, maxRows)
        Else

            ' Fill with typed dataset
            sCompaniesSet = New sCompaniesDataSet()
            FillPage(sCompaniesSet, startRow, maxRows)

            ' Merge dataset with untyped dataset
            dataSet.Merge(sCompaniesSet)

            Return sCompaniesSet.Tables(0).Rows.Count
        End If
    End Function

	' Fill 1
    Public Overridable Function Fill(ByVal dataSet As sCompaniesDataSet) As Integer Implements IsCompaniesDataAdapter.Fill

        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Reuses strings stored by an earlier call or set on the GetFillParameters array; without
        ' a value in slot 0 it throws ArgumentException.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString())
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	' Fill 2
    Public Overridable Function FillPage(ByVal dataSet As sCompaniesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsCompaniesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            ' Paged form of the same reuse rule.
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ' ExecutePrivate
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim m As Integer
        Dim recordCount As Integer

		' Initialization for Default Connection
        If Not (daCurrentTransaction Is Nothing) Then
            ' Same connection choice as GetInternalRecordCount.
            connxCompaniesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxCompaniesSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' Build command string
        m_WhereString = " WHERE " & filterString & "  (TM1.[CompanyCode] = @strCode) AND (TM1.[CompanyName] = @strName)"
        ' Three query shapes: maxRows below zero returns all matches, startRow 0 takes TOP
        ' maxRows, and any other start skips rows with nested TOP subqueries.
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  TM1.[CompanyID], TM1.[CompanyName], TM1.[CompanyCode] FROM [xCompanies] TM1" & m_WhereString & "" & orderString & ""
            Else
                ' Because m_WhereString is never blank here, the separator is always " AND ".
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                recordCount = GetInternalRecordCount(AV8strCode, AV9strName)
                ' Rows left for the page. Example: 25 matches, startRow 20, maxRows 10 gives 25 <
                ' 30 but 25 >= 20, so 5; with 15 matches and startRow 20 it gives 0.
                Me.m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
                If Me.m_TopRowCount = 0 Then
                    Return
                End If
                ' The innermost query takes the first startRow IDs in order, the middle one the
                ' next maxRows IDs not among them, and the outer query fetches those rows sorted
                ' again, since IN keeps no order. The slices rely on orderString ending with
                ' TM1.[CompanyID] so no two rows tie.
                scmdbuf = "SELECT TM1.[CompanyID], TM1.[CompanyName], TM1.[CompanyCode] FROM [xCompanies] TM1 WHERE TM1.[CompanyID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1" & m_WhereString & "" & sWhereSep & "TM1.[CompanyID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            ' Unpaged query: all matches in orderString order.
            scmdbuf = "SELECT TM1.[CompanyID], TM1.[CompanyName], TM1.[CompanyCode] FROM [xCompanies] TM1" & m_WhereString & "" & orderString & " "
        End If

        ' Get Parameterised Command
        cmxCompaniesSelect2 = connxCompaniesSelect2.GetCommand(scmdbuf, False)

        ' Initializations for parameters
        If cmxCompaniesSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxCompaniesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCompaniesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If

        ' Sets values for parameters
        cmxCompaniesSelect2.SetParameter(0, AV8strCode)
        ' Values come from the stored code and name, not from the fill parameter array.
        cmxCompaniesSelect2.SetParameter(1, AV9strName)

        ' Executes the Command
        cmxCompaniesSelect2.ErrorMask = cmxCompaniesSelect2.ErrorMask Or ErrorMask.AcceptOneEmptyRow
        xCompaniesSelect2 = cmxCompaniesSelect2.FetchData()

        ' Iterate through the rows to write the values
        m = 0
        ' With maxRows -1 the counter never equals it, so every row is read; otherwise the loop
        ' stops after maxRows rows.
        Do While cmxCompaniesSelect2.HasMoreRows AndAlso m <> maxRows

            ' Retrieve the values
            m_CompanyID = dsDefault.Db.GetInt64(xCompaniesSelect2, 0, m__CompanyIDIsNull)
            m_CompanyName = dsDefault.Db.GetString(xCompaniesSelect2, 1, m__CompanyNameIsNull)
            m_CompanyCode = dsDefault.Db.GetString(xCompaniesSelect2, 2, m__CompanyCodeIsNull)

            ' Create a new row of data in the dataset
            rowxCompanies = sCompaniesSet.xCompanies.NewxCompaniesRow()

            ' Writes the values obtained from the database into a data row in the corresponding table
            rowxCompanies.Item("CompanyID") = IIf(Me.m__CompanyIDIsNull, CObj(DBNull.Value), m_CompanyID)

            ' Add this row to the table
            Me.AddRowXcompanies()
            m = m + 1

            ' Gets the next row from the reader
            cmxCompaniesSelect2.HasMoreRows = xCompaniesSelect2.Read()
        Loop

        ' Close the reader
        xCompaniesSelect2.Close()

        ' Close the connection
        dsDefault.CloseConnection(connxCompaniesSelect2)

        ' Clean up
        Cleanup()
    End Sub

    ' Cleanup
    Protected Sub Cleanup()
        ' Disposes the DataStore made in the constructor.
        dsDefault.Dispose()
    End Sub

    ' AddRowXcompanies
    Private Sub AddRowXcompanies()
        sCompaniesSet.xCompanies.AddxCompaniesRow(rowxCompanies)
        ' AcceptChanges marks the row Unchanged, so the dataset doesn't hold it as a pending
        ' insert.
        rowxCompanies.AcceptChanges()
    End Sub

    ' Filter Property
    Public Property Filter() As String Implements IsCompaniesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' filterString is rebuilt at once and applies to queries built afterwards.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ' Init_order_Xcompanies
    Private Sub Init_order_Xcompanies()
        Order = New ArrayList()
    End Sub

    ' Define the enum with the list of attributes (used for ordering and filtering)
    Public Enum Attribute
        ''' <summary>
        ''' Enum values index attributeNames, so each member needs an entry at the same position.
        ''' </summary>
        CompanyID
    End Enum

    ' List of attributes names (map between the enum and the attribute name)
    Private Shared attributeNames() As String = {"TM1.[CompanyID]"}

    ' Function to get the attribute name given an attribute
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        ' CompanyID (0) maps to "TM1.[CompanyID]".
        Return sCompaniesDataAdapter.attributeNames(attribute)
    End Function

    'Initialize
    Private Sub Initialize()

        ' Create references to some resource managers

        ' A manager for error messages
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        ' A manager for string returned by the Resource Table function
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
		' Initialization Local Variables
        AV8strCode = ""
        AV9strName = ""
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__CompanyIDIsNull = False
        m_CompanyID = Nothing
        m__CompanyNameIsNull = False
        m_CompanyName = ""
        m__CompanyCodeIsNull = False
        m_CompanyCode = ""

        ' Takes a transaction from the thread's named slot when none is set or the set one has no
        ' connection; if the slot holds Nothing, queries use a read-only connection from the
        ' DataStore.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

    ' Class to store an Order ' Requires: Class Attribute Enum ' Some enhancements needed for filtering

    Public Class OrderAttribute
        ''' <summary>
        ''' Ordering item holding the enum value, the direction and the column text, looked up once
        ''' at construction and read by GetOrderString.
        ''' </summary>
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        ''' <summary>
        ''' The one-argument form defaults to ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

End Class
