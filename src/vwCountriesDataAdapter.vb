' Loads rows of the xCountries table into the xCountries table of a vwCountriesDataSet and counts
' matching rows. A row matches when its CountryCode and CountryName contain the given search
' strings and it meets the optional Filter condition. Each Fill and FillPage overload ends in the
' parameterized Fill or FillPage, which resets state with Initialize, stores the search values,
' rebuilds the ORDER BY strings from Order and calls executePrivate. GetRecordCount and paged
' fills share GetInternalRecordCount for counting. Both queries run on the connection of the
' Transaction when one is set or found in the thread's named slot; otherwise they use a read-only
' connection from the DataStore built in the constructor. Update throws, and the mapping
' properties ignore assignments.
Imports Deklarit.Data
Imports System.Data.Common
Imports System.Reflection
Imports System.Resources
Imports System.Threading
Imports Deklarit.Security
Imports Deklarit.Utils

''' <summary>
''' The private fields below are working state shared by Fill, executePrivate and
''' GetInternalRecordCount during a single call, so one instance should not run two fills at once.
''' </summary>
Public Class vwCountriesDataAdapter
    Implements IDataAdapter, IvwCountriesDataAdapter
    '
    ' members
    Private vwCountriesSet As vwCountriesDataSet
    ' transactions
    Private daCurrentTransaction As IDbTransaction
    '
    Private filterCondition As String
    ''' <summary>
    ''' Holds the result of QueryHelper.AddFilterString for the current Filter and is spliced
    ''' directly after WHERE in every query; while Filter is unset it is Nothing, which VB string
    ''' concatenation treats as an empty string.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String
    '
    Private orderString As String
    Private reverseOrderString As String
    ''' <summary>
    ''' List of OrderAttribute entries; the constructor starts it empty, and each Fill and FillPage
    ''' rebuilds the ORDER BY strings from it.
    ''' </summary>
    Private orderArray As ArrayList
    ''' <summary>
    ''' Created lazily by GetFillParameters; the values stored here by SetFillParameters are the
    ''' search values that the parameterless Fill and FillPage overloads repeat.
    ''' </summary>
    Private fillDataParameters As DbParameter()
    '
    ' Fields
    Private rowxCountries As vwCountriesDataSet.xCountriesRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    '
    ' Cursor unique index
    '
    Private m_CountryID As Long
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m__CountryIDIsNull As Boolean
    Private m__CountryCodeIsNull As Boolean
    Private m__CountryNameIsNull As Boolean
    ' data-access parameters
    Private AV8strCode As String
    Private AV9strName As String
    ' non-cursor columns
    Private lV8strCode As String
    Private lV9strName As String
    Private m_CountryCode As String
    Private m_CountryName As String
    Private dsDefault As DataStore
    Private m_resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connxCountriesSelect1 As ReadOnlyConnection
    Private cmxCountriesSelect1 As ReadOnlyCommand
    Private xCountriesSelect1 As System.Data.IDataReader
    Private connxCountriesSelect2 As ReadOnlyConnection
    Private cmxCountriesSelect2 As ReadOnlyCommand
    Private xCountriesSelect2 As System.Data.IDataReader

    '
    ' Orders
    '
    Private Shared attributeNames As String() = _
        {"TM1.[CountryID]", "TM1.[CountryCode]", "TM1.[CountryName]"}
    '
    ' Constructor
    '
    Public Sub New()
        ' This one DataStore serves every query the instance runs; Cleanup disposes it at the end
        ' of each fill or count.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        ' Orders
        Init_order_Xcountries()
        ' With the empty Order just created, both strings come out as " ORDER BY TM1.[CountryID]".
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub
    '
    ' Transaction property
    '
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
    '
    ' Orders Definitions
    '
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The column text is looked up once here, so changing OrderAttributeName later does
            ' not change the column used in the ORDER BY clause.
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub

        ''' <summary>
        ''' The single-argument form always sorts ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub
    End Class

    ''' <summary>
    ''' Each value indexes attributeNames, so it must stay equal to its column's position in that
    ''' array; a value outside 0 to 2 makes OrderAttribute and GetAttributeName throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Enum Attribute As Integer
        CountryID = 0
        CountryCode = 1
        CountryName = 2
    End Enum

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get

        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    '
    ' GetOrderString method
    '
    ' TM1.[CountryID] ends the clause when the list lacks it, so no two rows tie.
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim strOrder As String = ""
        Dim orderAlready As String = ""

        If ListOrder.Count > 0 Then
            orderAlready = " ORDER BY "
        End If

        ' Example: a list holding only CountryName descending gives " ORDER BY  TM1.[CountryName]
        ' DESC, TM1.[CountryID]" for AscendingOrder True. With AscendingOrder False every stored
        ' direction flips, giving " ORDER BY  TM1.[CountryName], TM1.[CountryID]".
        For Each OrderAttribute As OrderAttribute In ListOrder
            If OrderAttribute.OrderAttributeAscending = AscendingOrder Then
                strOrder = strOrder + orderAlready + " " + OrderAttribute.OrderAttributeString
            Else
                strOrder = strOrder + orderAlready + " " + OrderAttribute.OrderAttributeString + " DESC"
            End If
            orderAlready = ", "
        Next
        ' The Contains test is satisfied by CountryID in either direction, so a list that already
        ' sorts on it gets no second CountryID term.
        If Not strOrder.Contains("TM1.[CountryID]") Then strOrder = strOrder & If(strOrder = "", " ORDER BY ", ", ") & "TM1.[CountryID]"
        Return strOrder
    End Function

    '
    ' IDataAdapter.MissingMappingAction
    '
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' The setter discards the assigned value, so reads always return Passthrough; the same
            ' holds for MissingSchemaAction below.
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property
    '
    ' IDataAdapter.MissingSchemaAction
    '
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property
    '
    ' IDataAdapter.TableMappings
    '
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection is built on each read, so mappings added to it are lost.
            Dim theMappings As DataTableMappingCollection = New DataTableMappingCollection
            Return theMappings
        End Get
    End Property
    '
    ' IDataAdapter.FillSchema() implementation (na)
    '
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' Returns the dataset's existing tables unchanged, without querying the database, and
        ' schemaType is not used; an empty dataset yields a zero-length array, since the upper
        ' bound is -1.
        Dim aDataTable(dataSet.Tables.Count - 1) As DataTable
        ' The entire dataset comes through
        dataSet.Tables.CopyTo(aDataTable, 0)
        Return aDataTable
    End Function
    '
    ' IDataAdapter.Update() implementation (na)
    '
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' Rows loaded by this adapter cannot be written back through it.
        Throw New InvalidOperationException
    End Function
    '
    ' GetFillParameters method
    '
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' The two parameters are created once per instance. Their names lack the @ prefix used by
        ' the command parameters in GetInternalRecordCount and executePrivate, because they only
        ' carry values for later parameterless fills.
        If (fillDataParameters Is Nothing) Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter As DbParameter
            '
            parameter = factory.CreateParameter
            parameter.ParameterName = "strCode"
            parameter.DbType = DbType.AnsiString
            Dim parameter2 As DbParameter
            '
            parameter2 = factory.CreateParameter
            parameter2.ParameterName = "strName"
            parameter2.DbType = DbType.AnsiString
            Me.fillDataParameters = New DbParameter() {parameter, parameter2}
        End If
        Return fillDataParameters
    End Function
    '
    ' SetFillParameters method
    '
    
    Private Sub SetFillParameters(ByVal strCode As String, ByVal strName As String)
        If (fillDataParameters Is Nothing) Then
            ' Called only for its side effect of creating the array.
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strCode
        fillDataParameters(1).Value = strName
    End Sub

    '
    ' Fill
    '
    Public Overridable Function Fill(ByVal dataSet As vwCountriesDataSet, ByVal strCode AS String ,  ByVal strName AS String ) As Integer Implements IvwCountriesDataAdapter.Fill
        ' Taking the count first makes the return value the number of rows added by this call,
        ' even when the dataset already held rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize clears AV8strCode and AV9strName, so the search values must be stored after
        ' it, as the next lines do.
        Initialize()
        vwCountriesSet = dataSet
        ' Storing the values also lets later Fill(dataSet) and FillPage(dataSet, ...) calls repeat
        ' this search.
        SetFillParameters(strCode, strName)
        '
        AV8strCode = strCode
        AV9strName = strName
        ' Orders
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' A maxRows of -1 takes the unpaged branch of executePrivate, and its read loop stops
            ' only when rows run out, because the counter never equals -1.
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '
    ' FillPage
    '
    Public Overridable Function FillPage(ByVal dataSet As vwCountriesDataSet, ByVal strCode AS String ,  ByVal strName AS String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCountriesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwCountriesSet = dataSet
        SetFillParameters(strCode, strName)
        '
        AV8strCode = strCode
        AV9strName = strName
        ' Orders
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' Uses the same steps as Fill, but skips the first startRow rows in sort order and
            ' loads at most maxRows.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '
    ' GetRecordCount
    '
    Public Overridable Function GetRecordCount(ByVal strCode AS String ,  ByVal strName AS String ) As Integer Implements IvwCountriesDataAdapter.GetRecordCount
        Try
            ' Initialize is not called, so the count uses whatever the Transaction property
            ' already holds, and the thread slot is not consulted; the stored values also become
            ' the defaults for parameterless fills.
            SetFillParameters(strCode, strName)
            ' The count applies the code and name conditions and Filter. Inside a
            ' transaction it runs on the transaction's connection.
            Return GetInternalRecordCount(strCode, strName)
        Finally
            Cleanup()
        End Try
    End Function
    ''' <summary>
    ''' Also called by executePrivate before a page with a nonzero startRow, using the search values
    ''' stored by FillPage.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal strCode as String, ByVal strName as String) As Integer
        If Not daCurrentTransaction Is Nothing Then
            connxCountriesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxCountriesSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' This WHERE text is identical to the one in executePrivate, so the count and the page
        ' query see the same rows.
        Dim xWhere as String = " WHERE " + filterString + "  (TM1.[CountryCode] like '%' + @strCode + '%') AND (TM1.[CountryName] like '%' + @strName + '%')"
        scmdbuf = "SELECT COUNT(*) FROM [xCountries] TM1" + xWhere + "  "
        cmxCountriesSelect1 = connxCountriesSelect1.GetCommand(scmdbuf, False)
        ' Parameters are added only when the command has none, so a command that already carries
        ' the pair does not get a second one; values are then set by position, 0 for code and 1
        ' for name.
        If (cmxCountriesSelect1.IDbCommand.Parameters.Count = 0) Then
            cmxCountriesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCountriesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If
        ' Trailing blanks are trimmed, then "%" fills the value to 50 characters. For example,
        ' "US" becomes "US" plus 48 "%" characters, which inside '%' + @strCode + '%' still
        ' matches any code containing "US". An empty argument becomes 50 "%" characters and
        ' matches every non-null value.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
        cmxCountriesSelect1.SetParameter(0, lV8strCode)
        cmxCountriesSelect1.SetParameter(1, lV9strName)
        cmxCountriesSelect1.ErrorMask = cmxCountriesSelect1.ErrorMask Or ErrorMask.NoDataOkMask
        '
        xCountriesSelect1 = _
            cmxCountriesSelect1.FetchData()
        ' A NULL count is read as zero.
        If (xCountriesSelect1.IsDBNull(0)) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xCountriesSelect1.GetInt32(0)
        End If
        xCountriesSelect1.Close()
        dsDefault.CloseConnection(connxCountriesSelect1)
        Return m_RecordCount
    End Function
    '
    ' Fill - from IDataAdapter (na)
    '
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwCountriesDataAdapter.Fill
        ' A plain DataSet is filled through a temporary typed set and merged in, and the return
        ' value is then the temporary set's total row count. In both cases the search values come
        ' from the stored fill parameters.
        vwCountriesSet = TryCast(dataSet, vwCountriesDataSet)
        If (vwCountriesSet Is Nothing) Then
            vwCountriesSet = New vwCountriesDataSet()
            Fill(vwCountriesSet)
            dataSet.Merge(vwCountriesSet)
            Return vwCountriesSet.Tables(0).Rows.Count
        Else
            Return Fill(vwCountriesSet)
        End If
    End Function
    '
    ' FillPage - from DataSet
    '
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCountriesDataAdapter.FillPage
        ' Same routing as Fill(DataSet): on the merge path the return value is the temporary set's
        ' row count, taken after the merge.
        vwCountriesSet = TryCast(dataSet, vwCountriesDataSet)
        If (vwCountriesSet Is Nothing) Then
            vwCountriesSet = New vwCountriesDataSet()
            FillPage(vwCountriesSet, startRow, maxRows)
            dataSet.Merge(vwCountriesSet)
        Else
            Return FillPage(vwCountriesSet, startRow, maxRows)
        End If
        Return vwCountriesSet.Tables(0).Rows.Count
    End Function
    '
    ' Fill - using fill parameters
    '
    Public Overridable Function Fill(ByVal dataSet As vwCountriesDataSet) As Integer Implements IvwCountriesDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Requires stored fill parameters with a non-Nothing code, set either by an earlier
        ' parameterized Fill, FillPage or GetRecordCount call or on the array returned by
        ' GetFillParameters; otherwise the call throws ArgumentException.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString())
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    '
    ' FillPage - using fill parameters
    '
    Public Overridable Function FillPage(ByVal dataSet As vwCountriesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCountriesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Has the same precondition as the parameterless Fill.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '
    ' ExecutePrivate() method
    '    
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Inside a transaction the query runs on that transaction's connection, so it sees the
        ' transaction's own changes; otherwise it uses a separate read-only connection.
        If Not daCurrentTransaction Is Nothing Then
            connxCountriesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxCountriesSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        m_WhereString = " WHERE " + filterString + "  (TM1.[CountryCode] like '%' + @strCode + '%') AND (TM1.[CountryName] like '%' + @strName + '%')"
        ' There are three query shapes: a negative maxRows loads every match, startRow 0 uses TOP
        ' maxRows, and any other startRow uses a nested TOP query that skips rows.
        If maxRows >= 0 Then
            If startRow = 0 Then
                ' for better performance in SQL Server, if StartRow = 0, use SELECT TOP n
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName] FROM [xCountries] TM1" + m_WhereString + "" + orderString + ""
            Else
                ' for SQL Server 2000, sorting must be done 2 times, because of the SELECT TOP n subquery
                If (String.Compare(m_WhereString.TrimEnd(CType(" ", Char())), "".TrimEnd(CType(" ", Char())), False, System.Globalization.CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "

                End If

                ' The count runs on its own connection before the page query. For example, 25
                ' matches with startRow 20 and maxRows 10 gives m_TopRowCount 5, while startRow 30
                ' gives 0, and the method returns without querying the page.
                Dim recordCount As Integer = GetInternalRecordCount(AV8strCode, AV9strName)
                Me.m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))

                If (Me.m_TopRowCount = 0) Then
                    Return
                End If ' no more rows

                ' The innermost query takes the first startRow IDs in sort order, the middle one
                ' the next maxRows IDs not among them, and the outer query returns those rows
                ' sorted again, because IN keeps no order. With startRow 20 and maxRows 10 this
                ' yields rows 21 to 30. The CountryID tie-breaker in orderString makes the inner
                ' and middle orderings identical.
                scmdbuf = "SELECT TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName] FROM [xCountries] TM1" +
                    " WHERE TM1.[CountryID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[CountryID] " + 
                    " FROM [xCountries] TM1" + m_WhereString + "" + sWhereSep + "TM1.[CountryID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[CountryID] " +
                    " FROM [xCountries] TM1" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""
            End If
        Else
            scmdbuf = "SELECT TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName] FROM [xCountries] TM1" + m_WhereString + "" + orderString + " "
        End If
        cmxCountriesSelect2 = connxCountriesSelect2.GetCommand(scmdbuf, False)
        If (cmxCountriesSelect2.IDbCommand.Parameters.Count = 0) Then
            cmxCountriesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCountriesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If
        ' The search values come from the AV fields stored by Fill or FillPage and are padded the
        ' same way as in GetInternalRecordCount.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(AV8strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(AV9strName), 50, "%")
        cmxCountriesSelect2.SetParameter(0, lV8strCode)
        cmxCountriesSelect2.SetParameter(1, lV9strName)
        cmxCountriesSelect2.ErrorMask = cmxCountriesSelect2.ErrorMask Or ErrorMask.NoDataOkMask
        '
        xCountriesSelect2 = _
            cmxCountriesSelect2.FetchData()
        ' The loop reads the current row before it first calls Read, so it relies on FetchData
        ' having positioned the reader on the first row and set HasMoreRows; the counter stops the
        ' loop after maxRows rows.
        Dim i As Integer = 0
        While cmxCountriesSelect2.HasMoreRows AndAlso i <> maxRows
            ' Each Get call sets its IsNull flag by reference, and the IIf lines below then store
            ' DBNull instead of the placeholder value for that column.
            m_CountryID = dsDefault.Db.GetInt64(xCountriesSelect2, 0, m__CountryIDIsNull)
            m_CountryCode = dsDefault.Db.GetString(xCountriesSelect2, 1, m__CountryCodeIsNull)
            m_CountryName = dsDefault.Db.GetString(xCountriesSelect2, 2, m__CountryNameIsNull)
            '
            rowxCountries = vwCountriesSet.xCountries.NewxCountriesRow()
            rowxCountries("CountryID") = IIf(m__CountryIDIsNull, Convert.DBNull, m_CountryID)
            rowxCountries("CountryCode") = IIf(m__CountryCodeIsNull, Convert.DBNull, m_CountryCode)
            rowxCountries("CountryName") = IIf(m__CountryNameIsNull, Convert.DBNull, m_CountryName)
            AddRowXcountries()

            i = i + 1
            cmxCountriesSelect2.HasMoreRows = xCountriesSelect2.Read()
        End While

        xCountriesSelect2.Close()
        dsDefault.CloseConnection(connxCountriesSelect2)
        Cleanup()
    End Sub
    '
    ' Cleanup
    '
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub
    '
    ' AddRow - add a row to the dataset
    '
    Private Sub AddRowXcountries()
        ' AcceptChanges marks the new row Unchanged, so rows that were only read do not appear as
        ' pending inserts.
        vwCountriesSet.xCountries.AddxCountriesRow(rowxCountries)
        rowxCountries.AcceptChanges()
    End Sub

    Public Property Filter() As String Implements IvwCountriesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            ' The raw text is kept for the getter, and the derived filterString is what the
            ' queries use; it takes effect on the next fill or count.
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    '
    ' Init Order by 
    '
    Private Sub Init_order_Xcountries()
        ' An empty list makes every query sort by CountryID alone.
        Order = New ArrayList()
    End Sub

    '
    ' GetAttributeName function
    '
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        ' Returns the same column text that OrderAttribute stores.
        Return attributeNames(CInt(attribute))
    End Function

    ''' <summary>
    ''' Resets per-call state so values from a previous fill do not leak into this one; Filter,
    ''' Order and the fill parameters are left untouched and carry over.
    ''' </summary>
    Private Sub Initialize()
        m_resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())
        '
        AV8strCode = ""

        AV9strName = ""

        scmdbuf = ""
        m_WhereString = ""
        ' Non-cursor Columns
        lV8strCode = ""

        lV9strName = ""

        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__CountryIDIsNull = False
        m_CountryID = 0
        m__CountryCodeIsNull = False
        m_CountryCode = ""
        m__CountryNameIsNull = False
        m_CountryName = ""

        ' An explicitly set Transaction that is still open takes precedence. Otherwise the
        ' thread's named slot supplies it, or Nothing if that slot is empty.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            ' Tries to get the transaction from the thread
            Dim TransactionContainerSlot As System.LocalDataStoreSlot = Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)
            Dim TransactionContainer As IDbTransaction = Thread.GetData(TransactionContainerSlot)
            Me.Transaction = TransactionContainer
        End If

    End Sub
End Class
