' Loads rows of the ptHumidifier table whose HumidifierActive is 1 and whose HumidifierName equals
' a given name into a vwHumidifierByHumidifierNameDataSet, either all of them or one page. Each
' Fill or FillPage resets per-call state in Initialize, stores the name as the only fill
' parameter, rebuilds the ORDER BY text from Order and hands off to executePrivate. executePrivate
' builds the SQL text and copies each fetched row into the dataset. Paging past the first row
' first asks GetInternalRecordCount how many rows match. Filter text and the current Transaction
' shape both the count query and the data query, and Cleanup disposes the shared DataStore after
' every call.
Option Strict Off
Option Explicit On 

Imports Deklarit.Data
Imports System.Data.Common
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports System.Threading


Public Class vwHumidifierByHumidifierNameDataAdapter
    Implements System.Data.IDataAdapter, IvwHumidifierByHumidifierNameDataAdapter
    ''' <summary>
    ''' Target dataset for the running fill, replaced on every Fill or FillPage call; executePrivate
    ''' and AddRowPthumidifier write into it.
    ''' </summary>
    Private vwHumidifierByHumidifierNameSet As vwHumidifierByHumidifierNameDataSet
    Private daCurrentTransaction As System.Data.IDbTransaction
    ''' <summary>
    ''' Raw Filter text; filterString below holds the QueryHelper form that is spliced into every
    ''' WHERE clause, and when Filter was never set it is Nothing, which VB concatenation treats as
    ''' an empty string.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As System.Collections.ArrayList
    ''' <summary>
    ''' One-element parameter cache that keeps the last name used, so the name-less Fill and
    ''' FillPage overloads can repeat the previous query.
    ''' </summary>
    Private fillDataParameters As DbParameter()
    Private rowptHumidifier As vwHumidifierByHumidifierNameDataSet.ptHumidifierRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_HumidifierID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m__HumidifierIDIsNull As Boolean
    Private m__HumidifierNameIsNull As Boolean
    Private m__HumidifierActiveIsNull As Boolean
    Private m_HumidifierActive As Boolean
    ''' <summary>
    ''' Name used by executePrivate and by its record count; set by Fill and FillPage after
    ''' Initialize has cleared it.
    ''' </summary>
    Private AV8strHumi As String
    Private m_HumidifierName As String
    Private dsDefault As DataStore
    Private defaultResourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager
    Private connptHumidifierSelect1 As ReadOnlyConnection
    Private cmptHumidifierSelect1 As ReadOnlyCommand
    Private ptHumidifierSelect1 As IDataReader
    Private connptHumidifierSelect2 As ReadOnlyConnection
    Private cmptHumidifierSelect2 As ReadOnlyCommand
    Private ptHumidifierSelect2 As IDataReader
    ''' <summary>
    ''' Column text for each Attribute value, indexed by the enum's integer value, so entry 0
    ''' matches Attribute.HumidifierID.
    ''' </summary>
    Private Shared attributeNames As String() = New String() { _
        "TM1.[HumidifierID]"}

    ''' <summary>
    ''' Order starts empty, so until a caller sets it the queries sort by TM1.[HumidifierID] alone.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Pthumidifier()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal value As IDbTransaction)
            daCurrentTransaction = value
        End Set
    End Property
    ''' <summary>
    ''' Changes to this list take effect on the next Fill or FillPage, which rebuild orderString and
    ''' reverseOrderString from it.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal value As ArrayList)
            orderArray = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the ORDER BY clause, or " ORDER BY TM1.[HumidifierID]" for an empty list. Entries whose direction
    ''' differs from AscendingOrder get DESC. For one ascending HumidifierID entry, True gives "
    ''' ORDER BY  TM1.[HumidifierID]" and False gives " ORDER BY  TM1.[HumidifierID] DESC".
    ''' TM1.[HumidifierID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As System.Collections.ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim attr As OrderAttribute
        Dim result, separator As String
        Dim termination() As String
        result = ""
        separator = ""
        If ListOrder.Count > 0 Then
            separator = " ORDER BY "
        End If
        ' After the first entry the separator becomes ", ", so only the first term carries " ORDER
        ' BY ".
        For Each attr In ListOrder
            If attr.OrderAttributeAscending = AscendingOrder Then
                result = result + separator + " " + attr.OrderAttributeString
            Else
                ReDim termination(4)
                termination(0) = result
                termination(1) = separator
                termination(2) = " "
                termination(3) = attr.OrderAttributeString
                termination(4) = " DESC"
                result = String.Concat(termination)
            End If
            separator = ", "
        Next
        If Not result.Contains("TM1.[HumidifierID]") Then result = result & If(result = "", " ORDER BY ", ", ") & "TM1.[HumidifierID]"
        Return result
    End Function

    ''' <summary>
    ''' The setter ignores its value, so the getter always reports Passthrough; MissingSchemaAction
    ''' below likewise always reports Ignore.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal value As MissingMappingAction)
        End Set
    End Property

    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal value As MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is built on each read, so mappings added to the returned object are
    ''' not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim tableMappingCollection As DataTableMappingCollection = New DataTableMappingCollection
            Return (tableMappingCollection)
        End Get
    End Property

    ''' <summary>
    ''' Copies the tables that the given dataset already holds and returns them, without touching
    ''' the database or looking at schemaType.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim result(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(result, 0)
        Return result
    End Function

    ''' <summary>
    ''' Every call throws, because this adapter only reads rows.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Throw New InvalidOperationException
    End Function
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        Dim factory As DbProviderFactory
        Dim param As DbParameter
        ' The parameter is created once, with no value, and reused after that; SetFillParameters
        ' fills in its Value.
        If (fillDataParameters Is Nothing) Then
            factory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            param = factory.CreateParameter()
            param.ParameterName = "strHumidifierName"
            param.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {param}
        End If
        Return (fillDataParameters)
    End Function

    ''' <summary>
    ''' The name is stored on every call. The cached parameter array is created first when it does
    ''' not exist yet.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strHumidifierName As String)
        GetFillParameters()
        fillDataParameters(0).Value = strHumidifierName
    End Sub

    ''' <summary>
    ''' Loads every matching row and returns how many were added.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwHumidifierByHumidifierNameDataSet, ByVal strHumidifierName As String) As Integer Implements IvwHumidifierByHumidifierNameDataAdapter.Fill
        ' The result is the growth of the table, so rows that were already present are not
        ' counted.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize runs before the name is stored, because it clears AV8strHumi.
        Initialize()
        vwHumidifierByHumidifierNameSet = dataSet
        SetFillParameters(strHumidifierName)
        AV8strHumi = strHumidifierName
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' A maxRows of -1 means no limit: executePrivate then selects without TOP and its loop
            ' never reaches the row limit.
            Call executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Skips startRow matching rows and loads at most maxRows of the rest. The return value is
    ''' the number of rows added.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwHumidifierByHumidifierNameDataSet, ByVal strHumidifierName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwHumidifierByHumidifierNameDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwHumidifierByHumidifierNameSet = dataSet
        SetFillParameters(strHumidifierName)
        AV8strHumi = strHumidifierName
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            Call executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts active rows with this name that Filter lets through, inside Transaction when one
    ''' is set.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strHumidifierName As String) As Integer Implements IvwHumidifierByHumidifierNameDataAdapter.GetRecordCount
        Dim result As Integer
        Try
            SetFillParameters(strHumidifierName)
            ' Unlike Fill, this path does not call Initialize, so it uses only a Transaction that
            ' was set explicitly or kept from an earlier fill.
            result = GetInternalRecordCount(strHumidifierName)
        Finally
            Cleanup()
        End Try
        Return result
    End Function

    Private Function GetInternalRecordCount(ByVal strHumidifierName As String) As Integer
        ' With a transaction, the count runs on that transaction and its connection, so it can see
        ' uncommitted rows of the same transaction.
        If Not (daCurrentTransaction Is Nothing) Then
            connptHumidifierSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptHumidifierSelect1 = dsDefault.GetReadOnlyConnection
        End If
        ' Uses the same conditions as the data query, filter included.
        Dim sCondStr0 As String = " WHERE " + filterString + "  (TM1.[HumidifierActive] = 1) AND (TM1.[HumidifierName] = @strHumidifierName)"
        scmdbuf = "SELECT COUNT(*) FROM [ptHumidifier] TM1" + sCondStr0 + "  "
        cmptHumidifierSelect1 = connptHumidifierSelect1.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none yet, so a command that already
        ' holds it is not given a duplicate.
        If cmptHumidifierSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strHumidifierName", DbType.AnsiString, 50))
        End If
        cmptHumidifierSelect1.SetParameter(0, strHumidifierName)
        cmptHumidifierSelect1.ErrorMask = cmptHumidifierSelect1.ErrorMask Or ErrorMask.NoRecord
        ptHumidifierSelect1 = cmptHumidifierSelect1.FetchData
        ' A NULL count yields 0 rather than an exception from GetInt32.
        If ptHumidifierSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptHumidifierSelect1.GetInt32(0)
        End If
        ptHumidifierSelect1.Close()
        dsDefault.CloseConnection(connptHumidifierSelect1)
        Return m_RecordCount
    End Function

    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwHumidifierByHumidifierNameDataAdapter.Fill
        ' A typed dataset goes to the typed overload; any other DataSet is filled through a
        ' temporary typed set and merged in.
        vwHumidifierByHumidifierNameSet = TryCast(dataSet, vwHumidifierByHumidifierNameDataSet)
        If (Not vwHumidifierByHumidifierNameSet Is Nothing) Then
            Return (Fill(vwHumidifierByHumidifierNameSet))
        End If
        vwHumidifierByHumidifierNameSet = New vwHumidifierByHumidifierNameDataSet
        Fill(vwHumidifierByHumidifierNameSet)
        dataSet.Merge(vwHumidifierByHumidifierNameSet)
        ' Reports the rows loaded into the temporary set, which is the number of rows merged into
        ' dataSet.
        Return vwHumidifierByHumidifierNameSet.Tables(0).Rows.Count
    End Function

    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwHumidifierByHumidifierNameDataAdapter.FillPage
        vwHumidifierByHumidifierNameSet = TryCast(dataSet, vwHumidifierByHumidifierNameDataSet)
        If (Not vwHumidifierByHumidifierNameSet Is Nothing) Then
            Return (FillPage(vwHumidifierByHumidifierNameSet, startRow, maxRows))
        End If
        vwHumidifierByHumidifierNameSet = New vwHumidifierByHumidifierNameDataSet
        FillPage(vwHumidifierByHumidifierNameSet, startRow, maxRows)
        dataSet.Merge(vwHumidifierByHumidifierNameSet)
        Return vwHumidifierByHumidifierNameSet.Tables(0).Rows.Count
    End Function

    Public Overridable Function Fill(ByVal dataSet As vwHumidifierByHumidifierNameDataSet) As Integer Implements IvwHumidifierByHumidifierNameDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Needs a name stored by an earlier named Fill, FillPage or GetRecordCount; otherwise it
        ' throws ArgumentException.
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString)
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwHumidifierByHumidifierNameDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwHumidifierByHumidifierNameDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString, startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Picks one of three query shapes: everything when maxRows is negative, TOP maxRows when
    ''' startRow is 0, and otherwise a skip-and-take query that needs the record count first.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim ptHumidifierRow As Integer
        Dim recordCount As Integer
        If Not (daCurrentTransaction Is Nothing) Then
            connptHumidifierSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptHumidifierSelect2 = dsDefault.GetReadOnlyConnection
        End If
        m_WhereString = " WHERE " + filterString + "  (TM1.[HumidifierActive] = 1) AND (TM1.[HumidifierName] = @strHumidifierName)"
        ' Example: FillPage(ds, "A", 0, 0) builds "SELECT TOP 0", and the loop below stops at once
        ' because 0 = maxRows.
        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1" + m_WhereString + "" + orderString + ""
            Else
                ' m_WhereString always begins with " WHERE ", so it never trims to an empty string
                ' and the separator is always " AND ".
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The count uses the same name and filter as the page query, so the row limit
                ' below matches the rows the page can return.
                recordCount = GetInternalRecordCount(AV8strHumi)
                ' Example: 25 matching rows, startRow 20, maxRows 10 gives 25 >= 30 false and 25
                ' >= 20 true, so 5 rows; with startRow 30 the result is 0.
                m_TopRowCount = IIf((recordCount >= (startRow + maxRows)), maxRows, IIf((recordCount >= startRow), (recordCount - startRow), 0))
                ' When nothing is left past startRow, the method returns without running the page
                ' query.
                If (m_TopRowCount = 0) Then
                    Return
                End If
                ' The innermost query takes the first startRow IDs in order, the middle one takes
                ' the next maxRows IDs outside that set, and the outer one reloads those rows
                ' sorted; for startRow 20 and maxRows 10 that is rows 21 to 30. This relies on
                ' TM1.[HumidifierID] closing orderString, which GetOrderString ensures.
                scmdbuf = "SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1 WHERE TM1.[HumidifierID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[HumidifierID]  FROM [ptHumidifier] TM1" + m_WhereString + "" + sWhereSep + "TM1.[HumidifierID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[HumidifierID]  FROM [ptHumidifier] TM1" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""
            End If
        Else
            ' With no limit, all matching rows are returned in orderString order.
            scmdbuf = "SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1" + m_WhereString + "" + orderString + " "
        End If
        cmptHumidifierSelect2 = connptHumidifierSelect2.GetCommand(scmdbuf, False)
        If cmptHumidifierSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strHumidifierName", DbType.AnsiString, 50))
        End If
        cmptHumidifierSelect2.SetParameter(0, AV8strHumi)
        cmptHumidifierSelect2.ErrorMask = cmptHumidifierSelect2.ErrorMask Or ErrorMask.NoRecord
        ptHumidifierSelect2 = cmptHumidifierSelect2.FetchData
        ptHumidifierRow = 0
        ' ptHumidifierRow never equals a negative maxRows, so an unlimited fill stops only when
        ' the rows run out.
        While cmptHumidifierSelect2.HasMoreRows AndAlso (ptHumidifierRow <> maxRows)
            m_HumidifierID = dsDefault.Db.GetInt64(ptHumidifierSelect2, 0, m__HumidifierIDIsNull)
            m_HumidifierName = dsDefault.Db.GetString(ptHumidifierSelect2, 1, m__HumidifierNameIsNull)
            m_HumidifierActive = dsDefault.Db.GetBoolean(ptHumidifierSelect2, 2, m__HumidifierActiveIsNull)
            rowptHumidifier = vwHumidifierByHumidifierNameSet.ptHumidifier.NewptHumidifierRow
            ' Only HumidifierID is stored on the new row; a NULL column becomes DBNull instead of
            ' the 0 that GetInt64 leaves in m_HumidifierID.
            rowptHumidifier.Item("HumidifierID") = IIf(m__HumidifierIDIsNull, Convert.DBNull, m_HumidifierID)
            AddRowPthumidifier()
            ptHumidifierRow = (ptHumidifierRow + 1)
            ' Read advances the reader, and its result becomes the loop's HasMoreRows test.
            cmptHumidifierSelect2.HasMoreRows = ptHumidifierSelect2.Read
        End While
        ptHumidifierSelect2.Close()
        dsDefault.CloseConnection(connptHumidifierSelect2)
        ' Fill and FillPage call Cleanup again in their Finally blocks, so the DataStore is
        ' disposed on error paths as well.
        Call Cleanup()
    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub
    ''' <summary>
    ''' AcceptChanges marks the loaded row Unchanged, so the dataset does not treat fetched rows as
    ''' pending inserts.
    ''' </summary>
    Private Sub AddRowPthumidifier()
        vwHumidifierByHumidifierNameSet.ptHumidifier.AddptHumidifierRow(rowptHumidifier)
        rowptHumidifier.AcceptChanges()
    End Sub

    ''' <summary>
    ''' The converted filter text is placed directly in front of the fixed active-and-name
    ''' conditions of both the count query and the data query.
    ''' </summary>
    Public Property Filter() As String Implements IvwHumidifierByHumidifierNameDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Pthumidifier()
        Order = New ArrayList()
    End Sub
    ''' <summary>
    ''' Converts the enum value to its column expression through attributeNames; only HumidifierID
    ''' (0) has an entry.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    ''' <summary>
    ''' Clears the per-call fields so that values left over from an earlier fill cannot leak into
    ''' the next query.
    ''' </summary>
    Private Sub Initialize()
        'create a Resource Manager
        defaultResourceManager = Deklarit.Utils.ResourceManager.Instance()
        resourceManagerTables = New ResourceManager("Tables", Assembly.GetExecutingAssembly())
        AV8strHumi = ""
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__HumidifierIDIsNull = False
        m_HumidifierID = 0
        m__HumidifierNameIsNull = False
        m_HumidifierName = ""
        m__HumidifierActiveIsNull = False
        m_HumidifierActive = False
        ' A transaction is taken from the thread's named slot only when none is set or its
        ' Connection is Nothing, which is the case once it has completed.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeKlaritPatientTracking.DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' One ORDER BY entry: the attribute, its direction and its column text, looked up once in the
    ''' constructor; the one-argument constructor sorts ascending.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal orderAttributeNameValue As Attribute, ByVal orderAttributeAscendingValue As Boolean)
            OrderAttributeName = orderAttributeNameValue
            OrderAttributeAscending = orderAttributeAscendingValue
            OrderAttributeString = vwHumidifierByHumidifierNameDataAdapter.attributeNames(OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeNameValue As Attribute)
            OrderAttributeName = orderAttributeNameValue
            OrderAttributeAscending = True
            OrderAttributeString = vwHumidifierByHumidifierNameDataAdapter.attributeNames(OrderAttributeName)
        End Sub
    End Class

    ''' <summary>
    ''' The integer values index attributeNames, so the two must stay aligned.
    ''' </summary>
    Public Enum Attribute
        HumidifierID = 0
    End Enum
End Class
