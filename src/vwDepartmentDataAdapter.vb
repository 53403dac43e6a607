' Reads department rows from the xDepartment table into a typed vwDepartmentDataSet. Rows are
' filtered by code and name substrings, an active flag and an optional extra SQL filter. The typed
' Fill and FillPage overloads reset per-call state, store the filter values and rebuild the ORDER
' BY text from Order. They then run executePrivate, which picks a connection from the current or
' thread-slot transaction, builds the SELECT, copies each row into the set and disposes the data
' store. FillPage with a nonzero start row first counts matches through GetInternalRecordCount, so
' a page past the end runs no page query. The untyped IDataAdapter members reuse the cached fill
' parameters, and Update is not supported.
Option Strict Off
Option Explicit On
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Data.Common
Imports System
Imports System.Reflection
Imports System.Resources
Imports System.Threading

Public Class vwDepartmentDataAdapter
    Implements IDataAdapter, IvwDepartmentDataAdapter
#Region "Constructor and Transaction"
    ''' <summary>
    ''' Target set for the current fill; executePrivate and AddRowXdepartment append rows to its
    ''' xDepartment table.
    ''' </summary>
    Private vwDepartmentSet As vwDepartmentDataSet
    ''' <summary>
    ''' Explicit transaction; when set, queries run on its connection through
    ''' GetReadOnlyExternalConnection. Initialize replaces it from the thread data slot when it is
    ''' Nothing or has no connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' filterString is the SQL text derived from Filter and placed right after " WHERE " in every
    ''' query; while Filter is unset it is Nothing and concatenates as an empty string.
    ''' </summary>
    Private filterCondition, filterString, filterStringCond As String
    Private orderString, reverseOrderString As String
    ''' <summary>
    ''' List of OrderAttribute items; the typed fills call GetOrderString on it at every call, so
    ''' changes apply to the next fill.
    ''' </summary>
    Private orderArray As ArrayList
    ''' <summary>
    ''' Cached array from GetFillParameters, in the order code, name, active flag; SetFillParameters
    ''' and the parameterless Fill overloads index it by those positions.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the ORDER BY clause from OrderAttribute items; an empty list gives " ORDER BY TM1.[DepartmentID]". With
    ''' AscendingOrder False every direction is flipped. For [Code ascending, Name descending], True
    ''' gives " ORDER BY  TM1.[DepartmentCode],  TM1.[DepartmentName] DESC" and False gives " ORDER
    ''' BY  TM1.[DepartmentCode] DESC,  TM1.[DepartmentName]". ListOrder must not be Nothing and may
    ''' hold only OrderAttribute items.
    ''' TM1.[DepartmentID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim ReturnOrderString As String = ""
        Dim ConjString As String = ""
        If ListOrder.Count > 0 Then
            ConjString = " ORDER BY "
        End If
        For Each OrderCriteria As OrderAttribute In ListOrder
            If OrderCriteria.OrderAttributeAscending = AscendingOrder Then
                ReturnOrderString &= ConjString & " " & OrderCriteria.OrderAttributeString
            Else
                ReturnOrderString &= ConjString & " " & OrderCriteria.OrderAttributeString & " DESC"
            End If
            ConjString = ", "
        Next
        If Not ReturnOrderString.Contains("TM1.[DepartmentID]") Then ReturnOrderString = ReturnOrderString & If(ReturnOrderString = "", " ORDER BY ", ", ") & "TM1.[DepartmentID]"
        Return ReturnOrderString
    End Function

#End Region

#Region "IDataAdapter implementation"

    '-----------------------------------------------------------------------
    ' Interface IDataAdapter
    '-----------------------------------------------------------------------
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' Fixed value; the setter ignores what it is given. MissingSchemaAction below works
            ' the same way.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection on every read, so mappings added to it are not kept or used.
            Dim tbls As DataTableMappingCollection = New DataTableMappingCollection()
            Return tbls
        End Get
    End Property

    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' Returns the tables the set already holds; schemaType is not read and no schema is
        ' queried from the database. For a set with no tables the array has length zero.
        Dim tbls As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(tbls, 0)
        Return tbls
    End Function

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' The adapter only reads, so any call to Update throws.
        Throw New InvalidOperationException
    End Function

    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' Built once and cached, so every later call returns the same array. Values written into
        ' it are what the parameterless Fill and FillPage overloads read back.
        If fillDataParameters Is Nothing Then
            'factory used in creating ADO.NET data objects
            Dim factory As DbProviderFactory = _
                DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim strCode As DbParameter = factory.CreateParameter()
            strCode.ParameterName = "strCode"
            strCode.DbType = DbType.AnsiString
            Dim strName As DbParameter = factory.CreateParameter()
            strName.ParameterName = "strName"
            strName.DbType = DbType.AnsiString
            Dim blnIsActive As DbParameter = factory.CreateParameter()
            blnIsActive.ParameterName = "blnIsActive"
            blnIsActive.DbType = DbType.Boolean
            fillDataParameters = New DbParameter() {strCode, strName, blnIsActive}
        End If
        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal strCode As String, _
        ByVal strName As String, ByVal blnIsActive As Boolean)
        ' Makes sure the cached array exists before its three slots are written.
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strCode
        fillDataParameters(1).Value = strName
        fillDataParameters(2).Value = blnIsActive
    End Sub

    Public Overridable Function Fill(ByVal dataSet As vwDepartmentDataSet,
        ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean) As Integer Implements IvwDepartmentDataAdapter.Fill
        ' Row count before the fill, so the return value is only the rows this call added; for
        ' example 5 rows before and 12 after returns 7.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize runs first: it clears the filter fields and row buffers and may adopt the
        ' thread's transaction before any connection is chosen.
        Initialize()
        Me.vwDepartmentSet = dataSet
        SetFillParameters(strCode, strName, blnIsActive)
        ' Kept in fields because executePrivate reads them, including for the record count it
        ' takes when paging.
        Me.AV8strCode = strCode
        Me.AV9strName = strName
        Me.AV10blnIsA = blnIsActive
        ' Rebuilt on each call from the current Order list.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' startRow 0 with maxRows -1 takes the branch without TOP, and the loop counter never
            ' equals -1, so every matching row is read.
            Me.executePrivate(0, -1)
        Finally
            ' Disposes the data store even if the query throws; executePrivate also calls Cleanup
            ' on success.
            Cleanup()
        End Try
        ' The number of rows read.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwDepartmentDataSet,
        ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean,
        ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwDepartmentDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        Me.vwDepartmentSet = dataSet
        SetFillParameters(strCode, strName, blnIsActive)
        Me.AV8strCode = strCode
        Me.AV9strName = strName
        Me.AV10blnIsA = blnIsActive
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' Any negative maxRows ignores startRow and reads all matching rows. A startRow above
            ' 0 with maxRows 0 or more uses the counted NOT IN paging.
            Me.executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount(ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean) As Integer Implements IvwDepartmentDataAdapter.GetRecordCount
        Try
            ' Initialize is not called here, so only a Transaction already set on the adapter is
            ' used for the count.
            SetFillParameters(strCode, strName, blnIsActive)
            Return Me.GetInternalRecordCount(strCode, strName, blnIsActive)
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal strCode As String, ByVal strName As String, ByVal blnIsActive As Boolean) As Integer
        'GetRecordCount PARAMETER(S) : output, parm 
        'GetRecordCount WHERE : RecordCount 
        'GetRecordCount CURSOR : Select1: TABLE Xdepartment  RecordCount
        If daCurrentTransaction IsNot Nothing Then
            ' With a transaction, the count runs on that transaction's connection; otherwise a
            ' separate read-only connection is opened.
            connxDepartmentSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxDepartmentSelect1 = Me.dsDefault.GetReadOnlyConnection()
        End If
        Dim srWhere As String
        ' Same conditions as executePrivate, so the count matches the rows a fill would return.
        srWhere = " WHERE " & filterString & "  (TM1.[DepartmentCode] like '%' + @strCode + '%') AND (TM1.[DepartmentName] like '%' + @strName + '%') AND (TM1.[DepartmentIsActive] = @blnIsActive)"
        scmdbuf = "SELECT COUNT(*) FROM [xDepartment] TM1" & srWhere & "  "
        cmxDepartmentSelect1 = connxDepartmentSelect1.GetCommand(scmdbuf, False)
        ' Parameters are added only to a command that has none yet, in the positions SetParameter
        ' uses below.
        If cmxDepartmentSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxDepartmentSelect1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxDepartmentSelect1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
            cmxDepartmentSelect1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        End If
        ' Trailing spaces are trimmed and the value is padded with % toward the 50-character
        ' parameter size. Since % is a wildcard, the padding keeps the LIKE a substring match, so
        ' "AB" matches any code containing AB. An empty string becomes all %, which matches any
        ' non-null code.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
        cmxDepartmentSelect1.SetParameter(0, lV8strCode)
        cmxDepartmentSelect1.SetParameter(1, lV9strName)
        cmxDepartmentSelect1.SetParameter(2, blnIsActive)
        'Execute the SQL statement
        cmxDepartmentSelect1.ErrorMask = cmxDepartmentSelect1.ErrorMask Or ErrorMask.DatabaseNotFound
        xDepartmentSelect1 = cmxDepartmentSelect1.FetchData()
        'GetRecordCount Retrieving a value from the database
        If xDepartmentSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xDepartmentSelect1.GetInt32(0)
        End If
        ' Reader and connection are closed here; the data store itself is disposed by the caller's
        ' Cleanup.
        xDepartmentSelect1.Close()
        Me.dsDefault.CloseConnection(connxDepartmentSelect1)
        Return m_RecordCount
    End Function

    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, _
      IvwDepartmentDataAdapter.Fill
        ' A typed set is filled directly with the cached parameter values. Any other DataSet gets
        ' a fresh typed set that is filled and then merged into it.
        Me.vwDepartmentSet = TryCast(dataSet, vwDepartmentDataSet)
        If (Not (vwDepartmentSet) Is Nothing) Then
            Return Fill(vwDepartmentSet)
        Else
            vwDepartmentSet = New vwDepartmentDataSet()
            Fill(vwDepartmentSet)
            dataSet.Merge(vwDepartmentSet)
            ' The temporary set starts empty, so its row count equals the rows read.
            Return vwDepartmentSet.Tables(0).Rows.Count
        End If
    End Function
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, _
        ByVal maxRows As Integer) As Integer Implements IvwDepartmentDataAdapter.FillPage
        ' Same typed-or-merge split as Fill, passing the paging bounds through.
        Me.vwDepartmentSet = TryCast(dataSet, vwDepartmentDataSet)
        If (Not (vwDepartmentSet) Is Nothing) Then
            Return FillPage(vwDepartmentSet, startRow, maxRows)
        Else
            vwDepartmentSet = New vwDepartmentDataSet()
            FillPage(vwDepartmentSet, startRow, maxRows)
            dataSet.Merge(vwDepartmentSet)
            Return vwDepartmentSet.Tables(0).Rows.Count
        End If
    End Function
    Public Overridable Function Fill(ByVal dataSet As vwDepartmentDataSet) As Integer Implements IvwDepartmentDataAdapter.Fill
        ' Needs all three parameter values to have been set earlier, through a typed Fill or
        ' through GetFillParameters. Without the array or its first value it throws
        ' ArgumentException. The flag is read back by parsing its text, so that
        ' text must be "True" or "False".
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), _
                Boolean.Parse(fillDataParameters(2).Value.ToString()))
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    Public Overridable Function FillPage(ByVal dataSet As vwDepartmentDataSet, _
        ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwDepartmentDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), _
                Boolean.Parse(fillDataParameters(2).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

#End Region

#Region "Fill method"
    Private AV8strCode As String
    Private AV9strName As String
    Private AV10blnIsA As Boolean

    ''' <summary>
    ''' Runs the department query for the stored filter fields and appends the rows to
    ''' vwDepartmentSet. startRow 0 with maxRows 0 or more uses SELECT TOP; a positive startRow uses
    ''' nested NOT IN subqueries; a negative maxRows reads everything.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim a_sWhere As Integer
        If daCurrentTransaction IsNot Nothing Then
            ' Same connection choice as GetInternalRecordCount.
            connxDepartmentSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxDepartmentSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        ' m_WhereString always begins with " WHERE ", so it is never empty.
        m_WhereString = " WHERE " & filterString & "  (TM1.[DepartmentCode] like '%' + @strCode + '%') AND (TM1.[DepartmentName] like '%' + @strName + '%') AND (TM1.[DepartmentIsActive] = @blnIsActive)"
        If (maxRows >= 0) Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive] FROM [xDepartment] TM1" & m_WhereString & "" & orderString & ""
            Else
                ' Because m_WhereString always holds " WHERE " plus conditions, this test is false
                ' and sWhereSep is always " AND ".
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Counts matches first, so a page that starts past the last row ends without
                ' running the page query.
                Dim recordCount As Integer = Me.GetInternalRecordCount(Me.AV8strCode, Me.AV9strName, Me.AV10blnIsA)
                ' Rows the page can hold. With 25 matches, startRow 20 and maxRows 10: 25 >= 30
                ' fails, 25 >= 20 holds, giving 5. With 12 matches it gives 0 and the method
                ' exits. The query below still uses maxRows as its TOP.
                Me.m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
                If Me.m_TopRowCount = 0 Then
                    Exit Sub
                End If
                ' The innermost subquery takes the first startRow IDs in order. The middle one
                ' takes the next maxRows IDs not among them, and the outer query returns those
                ' rows in order. For startRow 20 and maxRows 10 this is TOP 10 ... NOT IN (TOP 20
                ' ...). The DepartmentID tie-break in orderString keeps both TOP sets stable.
                scmdbuf = "SELECT TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive] FROM [xDepartment] TM1 WHERE TM1.[DepartmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[DepartmentID]  FROM [xDepartment] TM1" & m_WhereString & "" & sWhereSep & "TM1.[DepartmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[DepartmentID]  FROM [xDepartment] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            ' Negative maxRows: no TOP, and startRow is not used.
            scmdbuf = "SELECT TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive] FROM [xDepartment] TM1" & m_WhereString & "" & orderString & " "
        End If
        cmxDepartmentSelect2 = connxDepartmentSelect2.GetCommand(scmdbuf, False)
        If cmxDepartmentSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxDepartmentSelect2.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxDepartmentSelect2.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
            cmxDepartmentSelect2.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        End If
        ' Same % padding as the count query, applied to the stored filter values.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(AV8strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(AV9strName), 50, "%")
        cmxDepartmentSelect2.SetParameter(0, lV8strCode)
        cmxDepartmentSelect2.SetParameter(1, lV9strName)
        cmxDepartmentSelect2.SetParameter(2, AV10blnIsA)
        'GetData PARAMETER(S) : output, rowxDepartment 
        'GetData WHERE : RecordCount 
        'GetData WHERE : WhereClause 
        'GetData CURSOR : Select2: TABLE Xdepartment
        'Execute the SQL statement
        cmxDepartmentSelect2.ErrorMask = cmxDepartmentSelect2.ErrorMask Or ErrorMask.DatabaseNotFound
        xDepartmentSelect2 = cmxDepartmentSelect2.FetchData()
        'GetData Retrieving a value from the database
        a_sWhere = 0
        ' Stops after maxRows rows; with -1 the counter never matches and all rows are read.
        While cmxDepartmentSelect2.HasMoreRows AndAlso a_sWhere <> maxRows
            ' Each getter returns the column value and sets the matching IsNull flag, which
            ' decides below whether DBNull is stored.
            Me.m_DepartmentID = dsDefault.Db.GetInt64(xDepartmentSelect2, 0, m__DepartmentIDIsNull)
            Me.m_DepartmentCode = dsDefault.Db.GetString(xDepartmentSelect2, 1, m__DepartmentCodeIsNull)
            Me.m_DepartmentName = dsDefault.Db.GetString(xDepartmentSelect2, 2, m__DepartmentNameIsNull)
            Me.m_DepartmentIsActive = dsDefault.Db.GetBoolean(xDepartmentSelect2, 3, m__DepartmentIsActiveIsNull)
            Me.rowxDepartment = Me.vwDepartmentSet.xDepartment.NewxDepartmentRow()
            Me.rowxDepartment.Item("DepartmentID") = CType(IIf(Me.m__DepartmentIDIsNull, Convert.DBNull, Me.m_DepartmentID), Object)
            Me.rowxDepartment.Item("DepartmentCode") = CType(IIf(Me.m__DepartmentCodeIsNull, Convert.DBNull, Me.m_DepartmentCode), Object)
            Me.rowxDepartment.Item("DepartmentName") = CType(IIf(Me.m__DepartmentNameIsNull, Convert.DBNull, Me.m_DepartmentName), Object)
            Me.rowxDepartment.Item("DepartmentIsActive") = CType(IIf(Me.m__DepartmentIsActiveIsNull, Convert.DBNull, Me.m_DepartmentIsActive), Object)
            Me.AddRowXdepartment()
            a_sWhere = a_sWhere + 1
            ' Advances the reader; a False result ends the loop when no rows remain.
            cmxDepartmentSelect2.HasMoreRows = xDepartmentSelect2.Read()
        End While

        xDepartmentSelect2.Close()
        dsDefault.CloseConnection(connxDepartmentSelect2)

        ' Disposes the data store here; the Fill and FillPage callers call Cleanup again in their
        ' Finally.
        Cleanup()
    End Sub

#End Region

#Region "Data Command Members"

    Protected Sub Cleanup()
        ' Disposes dsDefault; every fill and count path ends by calling this.
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowXdepartment()
        Me.vwDepartmentSet.xDepartment.AddxDepartmentRow(rowxDepartment)
        ' AcceptChanges marks the new row Unchanged, so the filled set reports no pending inserts.
        Me.rowxDepartment.AcceptChanges()
    End Sub

#End Region

#Region "Database and Tables fields"

    REM dataset fields
    Private rowxDepartment As vwDepartmentDataSet.xDepartmentRow

    REM Db connection 
    Private dsDefault As DataStore

    REM Db Cursor connections
    Private connxDepartmentSelect1 As ReadOnlyConnection
    Private connxDepartmentSelect2 As ReadOnlyConnection

    REM Db Cursor commands 
    Private cmxDepartmentSelect1 As ReadOnlyCommand
    Private cmxDepartmentSelect2 As ReadOnlyCommand

    REM Db Cursor readers.
    Private xDepartmentSelect1 As IDataReader
    Private xDepartmentSelect2 As IDataReader

    REM static field
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private scmdbuf As String
    Private m_WhereString As String
    Private lV8strCode As String
    Private lV9strName As String

    REM used declaration from fill method 
    Private m_RecordCount As Integer
    Private sWhereSep As String
    Private m_TopRowCount As Integer

    REM Fields used in Select Commands 
    REM field : DepartmentID of Dataset: DepartmentDataSet Table: xDepartment 
    Private m__DepartmentIDIsNull As Boolean
    Private m_DepartmentID As Long
    REM field : DepartmentCode of Dataset: DepartmentDataSet Table: xDepartment 
    Private m__DepartmentCodeIsNull As Boolean
    Private m_DepartmentCode As String
    REM field : DepartmentName of Dataset: DepartmentDataSet Table: xDepartment 
    Private m__DepartmentNameIsNull As Boolean
    Private m_DepartmentName As String
    REM field : DepartmentIsActive of Dataset: DepartmentDataSet Table: xDepartment 
    Private m__DepartmentIsActiveIsNull As Boolean
    Private m_DepartmentIsActive As Boolean

    REM dafault Enterprise Library Datastore 
    Public Sub New()
        ' SQL Server data store built from the configured connection string and the shared
        ' transaction slot name. The empty Order means that, until items are added, the ORDER BY
        ' is " ORDER BY TM1.[DepartmentID]".
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Xdepartment()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub
#End Region

#Region "filter property"
    Public Property Filter() As String Implements IvwDepartmentDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal filterCondition As String)
            Me.filterCondition = filterCondition
            ' The raw condition is kept for the getter; the derived text is what the queries place
            ' after " WHERE ".
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region
#Region "now add the order part about the service"

    Private Sub Init_order_Xdepartment()
        Order = New ArrayList()
    End Sub

#End Region
#Region "attributes and order definitions"

    ''' <summary>
    ''' Each entry's index must match the Attribute value that names it; OrderAttribute and
    ''' GetAttributeName look columns up by that number.
    ''' </summary>
    Private Shared attributeNames As String() = _
            {"TM1.[DepartmentID]", _
            "TM1.[DepartmentCode]", _
            "TM1.[DepartmentName]", _
            "TM1.[DepartmentIsActive]"}

    ''' <summary>
    ''' One ORDER BY term: the column chosen by Attribute and its direction. The one-argument
    ''' constructor means ascending.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            ' A value outside 0 to 3 raises IndexOutOfRangeException here.
            OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            OrderAttributeAscending = True
            OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
    ''' <summary>
    ''' Values 0 to 3 follow the order of attributeNames.
    ''' </summary>
    Public Enum Attribute As Integer
        DepartmentID
        DepartmentCode
        DepartmentName
        DepartmentIsActive
    End Enum
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function
#End Region

    ''' <summary>
    ''' Resets every per-call field to its default before a fill.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        AV8strCode = ""
        AV9strName = ""
        AV10blnIsA = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strCode = ""
        lV9strName = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__DepartmentIDIsNull = False
        m_DepartmentID = 0L
        m__DepartmentCodeIsNull = False
        m_DepartmentCode = ""
        m__DepartmentNameIsNull = False
        m_DepartmentName = ""
        m__DepartmentIsActiveIsNull = False
        m_DepartmentIsActive = False
        ' An adapter with no transaction, or whose transaction has no connection, adopts the one
        ' stored in the thread's named data slot. If that slot is empty the result is Nothing, and
        ' queries open their own connection.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
