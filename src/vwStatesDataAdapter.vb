' Loads rows of the xStates table whose StateName contains a search text into a typed
' vwStatesDataSet, either all matching rows or one page of them, and can also count the matches.
' Each fill entry point stores the search text in a cached fill parameter, rebuilds the ORDER BY
' strings from Order, and hands off to executePrivate, which builds the SQL, reads each row and
' adds it to the typed set as an unchanged row. Filter and Order must be set before a fill to take
' effect. The parameterless Fill and FillPage overloads reuse the search text stored by an earlier
' call, and writing back is not supported.
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Deklarit.Data
Imports System.Collections
Imports System.Resources
Imports System.Reflection

Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Imports Deklarit
Public Class vwStatesDataAdapter
    Implements System.Data.IDataAdapter
    Implements IvwStatesDataAdapter

    ''' <summary>
    ''' Typed set that executePrivate and AddRowXstates write into; each fill entry point assigns it
    ''' before any rows are read.
    ''' </summary>
    Private vwStatesSet As vwStatesDataSet

    ''' <summary>
    ''' When set, reads reuse this transaction's connection; Initialize may fill it from the
    ''' thread's transaction slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction


#Region "  Filter  "

    'filter

    Private filterCondition As String

    'xStates


    Private filterString As String
    Private filterStringCond As String

    'order

    Private orderString, reverseOrderString As String
    ''' <summary>
    ''' Current sort list of OrderAttribute items; it is only read when the order strings are
    ''' rebuilt, which the constructor and each Fill or FillPage do.
    ''' </summary>
    Private orderArray As ArrayList

    ''' <summary>
    ''' Created once by GetFillParameters; entry 0 holds the last search text, which the
    ''' parameterless Fill and FillPage overloads depend on.
    ''' </summary>
    Private fillDataParameters() As System.Data.Common.DbParameter

    Private rowxStates As vwStatesDataSet.xStatesRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_StateID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    ''' <summary>
    ''' Null flags set by the Db getters for each column of the current row; when true the column is
    ''' stored as DBNull.
    ''' </summary>
    Private m__StateIDIsNull As Boolean
    Private m__StateNameIsNull As Boolean


    ''' <summary>
    ''' Search text of the current fill; executePrivate and its paging count read this field rather
    ''' than the parameter array.
    ''' </summary>
    Dim AV8strName As String
    Dim lV8strName As String

    Private m_StateName As String

    'dsDefault
    Private dsDefault As Deklarit.Data.DataStore
    Private resourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager

    'connxStatesSelect1
    Private connxStatesSelect1 As Deklarit.Data.ReadOnlyConnection

    'cmxStatesSelect1
    Private cmxStatesSelect1 As Deklarit.Data.ReadOnlyCommand

    'xStatesSelect1
    Private xStatesSelect1 As System.Data.IDataReader

    'connxStatesSelect2
    Private connxStatesSelect2 As Deklarit.Data.ReadOnlyConnection

    'cmxStatesSelect2
    Private cmxStatesSelect2 As Deklarit.Data.ReadOnlyCommand

    'xStatesSelect2
    Private xStatesSelect2 As System.Data.IDataReader

    ''' <summary>
    ''' SQL column text for each Attribute value, indexed by the enum, so its entries must stay in
    ''' the order of the Attribute members.
    ''' </summary>
    Private Shared attributeNames() As String = New String() { _
                                                                            "TM1.[StateID]", _
                                                                            "TM1.[StateName]" _
                                                                    }

    ''' <summary>
    ''' The DataStore is created only here, with the configured connection string and the
    ''' transaction slot name; the default sort is StateName ascending.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Use default connection string parameters

        dsDefault = New Deklarit.Data.DataStore( _
           New Deklarit.Data.SqlServerHandler(), _
           "System.Data.SqlClient", _
           Configuration.ConnectionString, _
           DeklaritTransaction.TransactionSlotName _
           )

        ' Init Order

        Init_order_Xstates()

        ' Define default ORDER BY

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Property [Order]() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property   'Order

    ''' <summary>
    ''' Same rules as the reader: ListOrder must not be Nothing, an empty list gives " ORDER BY TM1.[StateID]",
    ''' and False flips every direction.
    ''' TM1.[StateID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        ' With the default Order, True gives " ORDER BY  TM1.[StateName], TM1.[StateID]" and False
        ' gives " ORDER BY  TM1.[StateName] DESC, TM1.[StateID]"; the appended StateID key is
        ' never given DESC.
        Dim listAttribute As OrderAttribute
        Dim strOrder As String = ""
        Dim strSeparator As String = ""

        If ListOrder.Count > 0 Then
            strSeparator = " ORDER BY "
        End If

        For Each listAttribute In ListOrder
            If listAttribute.OrderAttributeAscending = AscendingOrder Then
                strOrder = strOrder & strSeparator & " " & listAttribute.OrderAttributeString
            Else
                strOrder = strOrder & strSeparator & " " & listAttribute.OrderAttributeString & " DESC"
            End If
            strSeparator = ", "
        Next listAttribute

        ' The test is a plain substring match, so any listed attribute whose text contains
        ' TM1.[StateID] counts, and no second key is added.
        If Not strOrder.Contains("TM1.[StateID]") Then strOrder = strOrder & If(strOrder = "", " ORDER BY ", ", ") & "TM1.[StateID]"
        Return strOrder

    End Function   'GetOrderString

    Public Property MissingMappingAction() As MissingMappingAction _
       Implements IDataAdapter.MissingMappingAction

        Get
            ' Always Passthrough, and the setter discards whatever value it is given.
            Return System.Data.MissingMappingAction.Passthrough
        End Get

        Set(ByVal Value As MissingMappingAction)
            ' Do nothing..
        End Set

    End Property   'MissingMappingAction

    Public Property MissingSchemaAction() As MissingSchemaAction _
       Implements IDataAdapter.MissingSchemaAction

        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get

        Set(ByVal Value As MissingSchemaAction)
            ' Do nothing..
        End Set

    End Property   'MissingSchemaAction

    Public ReadOnly Property TableMappings() As ITableMappingCollection _
       Implements IDataAdapter.TableMappings

        Get
            ' A new empty collection is returned on each get, so mappings a caller adds to it are
            ' not kept.
            Dim result As New System.Data.Common.DataTableMappingCollection()
            Return result
        End Get

    End Property   'TableMappings

    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() _
       Implements IDataAdapter.FillSchema

        ' No database schema is read: the tables already in dataSet are returned as they are,
        ' whatever schemaType is, and a set with zero tables gives an empty array.
        Dim result() As DataTable = New DataTable(dataSet.Tables.Count - 1) {}

        dataSet.Tables.CopyTo(result, 0)

        Return result

    End Function   'FillSchema

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer _
       Implements IDataAdapter.Update

        ' The adapter is read-only, so any call to Update throws.
        Throw New InvalidOperationException()

    End Function   'Update

    Public Overridable Function GetFillParameters() As IDataParameter() _
       Implements IDataAdapter.GetFillParameters

        ' The parameter is built once through the SqlClient provider factory and cached, so
        ' callers get the same array each time and can set its Value to prime the parameterless
        ' Fill overloads.
        If fillDataParameters Is Nothing Then
            Dim providerFactory As System.Data.Common.DbProviderFactory = _
                DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim spnstrName As DbParameter = providerFactory.CreateParameter()
            spnstrName.ParameterName = "strName"
            spnstrName.DbType = DbType.AnsiString

            fillDataParameters = New DbParameter() {spnstrName}
        End If

        Return fillDataParameters

    End Function   'GetFillParameters

    Private Sub SetFillParameters( _
       ByVal strName As String _
       )

        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        ' Storing the text here is what lets the parameterless Fill and FillPage overloads repeat
        ' this search later.
        fillDataParameters(0).Value = strName

    End Sub

    Public Overridable Function Fill( _
   ByVal dataSet As vwStatesDataSet, _
   ByVal strName As String _
   ) As Integer Implements IvwStatesDataAdapter.Fill
        ' Rows already in the table are counted first, so the result is only the rows this call
        ' adds.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' Initialize clears the scratch fields, including AV8strName, so the search text has to be
        ' assigned after this call.
        Initialize()

        vwStatesSet = dataSet

        ' SetFillParameters
        SetFillParameters( _
           strName)
        ' SetFillParameters


        AV8strName = strName

        ' Rebuilt on every fill so that changes made to Order after construction are used.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try

            ' startRow 0 with maxRows -1 selects the all-rows branch of executePrivate.
            executePrivate(0, -1)

        Finally

            ' Runs even when the query fails, disposing the DataStore.
            Cleanup()
        End Try


        ' The number of rows loaded is returned.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function   'Fill

    Public Overridable Function FillPage( _
    ByVal dataSet As vwStatesDataSet, _
    ByVal strName As String, _
    ByVal startRow As Integer, _
    ByVal maxRows As Integer _
    ) As Integer Implements IvwStatesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Initialize()

        vwStatesSet = dataSet

        ' SetFillParameters
        SetFillParameters( _
           strName)
        ' SetFillParameters


        AV8strName = strName

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try

            executePrivate(startRow, maxRows)

        Finally

            Cleanup()
        End Try


        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount( _
       ByVal strName As String _
       ) As Integer Implements IvwStatesDataAdapter.GetRecordCount
        ' Unlike Fill, this path does not call Initialize, so a transaction is used only if one is
        ' already set on Transaction.
        Dim recordCount As Integer
        Try

            ' SetFillParameters
            SetFillParameters( _
               strName)
            ' SetFillParameters


            recordCount = GetInternalRecordCount( _
               strName)

        Finally

            Cleanup()

        End Try

        Return recordCount

    End Function   'GetRecordCount

    Private Function GetInternalRecordCount( _
                                ByVal strName As String _
   ) As Integer

        ' With a transaction set, the count runs on that transaction's connection and inside it;
        ' otherwise a read-only connection is taken from the DataStore.
        If Not Me.daCurrentTransaction Is Nothing Then
            connxStatesSelect1 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connxStatesSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        Dim filterStringCount As String
        ' Uses the same WHERE as executePrivate, so the count matches what a fill would load;
        ' filterString is spliced in verbatim, and if Filter was never set it is Nothing and adds
        ' no text.
        filterStringCount = " WHERE " & filterString & "  TM1.[StateName] like '%' + @strName + '%'"
        scmdbuf = "SELECT COUNT(*) FROM [xStates] TM1" + filterStringCount + "  "
        cmxStatesSelect1 = connxStatesSelect1.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none, so a command that already carries
        ' @strName does not get a second one.
        If cmxStatesSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxStatesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If
        ' The right-trimmed text is padded with % to 50, the size of the AnsiString parameter,
        ' before it is bound.
        lV8strName = Utils.StringUtil.PadRight(Utils.StringUtil.RTrim(strName), 50, "%")
        cmxStatesSelect1.SetParameter(0, lV8strName)
        cmxStatesSelect1.ErrorMask = cmxStatesSelect1.ErrorMask Or ErrorMask.SqlReturnCode
        xStatesSelect1 = cmxStatesSelect1.FetchData()
        ' A DBNull count is reported as 0.
        If (xStatesSelect1.IsDBNull(0)) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xStatesSelect1.GetInt32(0)
        End If
        xStatesSelect1.Close()
        dsDefault.CloseConnection(connxStatesSelect1)

        Return m_RecordCount
    End Function


    ''' <summary>
    ''' An untyped DataSet is filled through a new typed set, which is then merged into the caller's
    ''' set. The return value is the number of rows added.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer _
       Implements IDataAdapter.Fill, IvwStatesDataAdapter.Fill

        vwStatesSet = TryCast(dataSet, vwStatesDataSet)
        If Not (vwStatesSet Is Nothing) Then
            Return Fill(vwStatesSet)
        End If
        vwStatesSet = New vwStatesDataSet
        Fill(vwStatesSet)
        dataSet.Merge(vwStatesSet)
        Return vwStatesSet.Tables(0).Rows.Count

    End Function   'Fill

    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStatesDataAdapter.FillPage

        vwStatesSet = TryCast(dataSet, vwStatesDataSet)
        If Not (vwStatesSet Is Nothing) Then
            Return FillPage(vwStatesSet, startRow, maxRows)
        End If
        vwStatesSet = New vwStatesDataSet
        FillPage(vwStatesSet, startRow, maxRows)
        dataSet.Merge(vwStatesSet)
        Return vwStatesSet.Tables(0).Rows.Count

    End Function

    Public Overridable Function Fill(ByVal dataSet As vwStatesDataSet) As Integer Implements IvwStatesDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' An earlier search text is required: without a prior SetFillParameters call, or a Value
        ' put into the array returned by GetFillParameters, ArgumentException is thrown.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString())
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwStatesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStatesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    ' ReaderPattern


    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)


        ' maxRows below 0 loads every match, and startRow 0 takes the first maxRows rows. Any
        ' other startRow takes one page by skipping startRow rows. Rows are always read in
        ' orderString order.
        If Not Me.daCurrentTransaction Is Nothing Then
            connxStatesSelect2 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connxStatesSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' generate WhereString including Foreign Keys
        m_WhereString = " WHERE " & filterString & "  TM1.[StateName] like '%' + @strName + '%'"


        If maxRows >= 0 Then
            If startRow = 0 Then
                ' Selecting first records
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  TM1.[StateID], TM1.[StateName] FROM [xStates] TM1" + m_WhereString + "" & orderString & ""
            Else

                ' m_WhereString was just set to a non-empty WHERE clause, so this comparison picks
                ' " AND " to join the NOT IN test to it.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' The page query keeps rows whose StateID is among the first maxRows IDs, in
                ' orderString order, that are not among the first startRow IDs. Because
                ' orderString ends in StateID, both subqueries see the same ordering.
                Dim recordCount As Integer
                recordCount = GetInternalRecordCount(AV8strName)

                ' Gives the number of rows left for the page. With 25 matches, startRow 20 and
                ' maxRows 10, 25 >= 30 fails and 25 >= 20 holds, giving 5; with 15 matches the
                ' result is 0.
                m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))

                ' An empty page returns before any query runs, leaving the set unchanged.
                If m_TopRowCount = 0 Then
                    Return
                End If

                ' Selecting records from startRow (i.e. rows in the interval startRow..startRow+maxRows-1)
                scmdbuf = "SELECT TM1.[StateID], TM1.[StateName]" + _
                       " FROM" + _
                       " [xStates] TM1" + _
                       " WHERE TM1.[StateID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[StateID] " + _
                       " FROM [xStates] TM1" + _
                       m_WhereString + "" + _
                       sWhereSep + _
                       "TM1.[StateID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[StateID] " + _
                           " FROM [xStates] TM1" + _
                       m_WhereString + "" + _
                           orderString + ")" + _
                       orderString + ")" + _
                       orderString + ""
            End If

        Else
            ' Selecting all records
            scmdbuf = "SELECT TM1.[StateID], TM1.[StateName] FROM [xStates] TM1" + m_WhereString + "" & orderString & " "
        End If
        cmxStatesSelect2 = connxStatesSelect2.GetCommand(scmdbuf, False)
        If cmxStatesSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxStatesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If
        ' Uses the stored AV8strName, which Fill and FillPage set after Initialize.
        lV8strName = Utils.StringUtil.PadRight(Utils.StringUtil.RTrim(AV8strName), 50, "%")
        cmxStatesSelect2.SetParameter(0, lV8strName)
        cmxStatesSelect2.ErrorMask = cmxStatesSelect2.ErrorMask Or ErrorMask.SqlReturnCode
        xStatesSelect2 = cmxStatesSelect2.FetchData()
        Dim rowCount As Integer
        rowCount = 0
        ' maxRows -1 never equals rowCount, so the all-rows branch reads to the end; otherwise at
        ' most maxRows rows are added.
        Do While (cmxStatesSelect2.HasMoreRows) AndAlso rowCount <> maxRows

            ' Process row 

            'store to columns
            m_StateID = dsDefault.Db.GetInt64(xStatesSelect2, 0, m__StateIDIsNull)
            ' The null flags filled by these getters decide below whether each column gets its
            ' value or DBNull.
            m_StateName = dsDefault.Db.GetString(xStatesSelect2, 1, m__StateNameIsNull)

            rowxStates = vwStatesSet.xStates.NewxStatesRow()

            ' StateID
            rowxStates("StateID") = IIf(m__StateIDIsNull, CType(Convert.DBNull, System.Object), CType(m_StateID, System.Object))
            ' StateName
            rowxStates("StateName") = IIf(m__StateNameIsNull, CType(Convert.DBNull, System.Object), CType(m_StateName, System.Object))

            ' No errors so far, add the Xstates row
            AddRowXstates()

            rowCount = rowCount + 1
            cmxStatesSelect2.HasMoreRows = xStatesSelect2.Read()
        Loop
        xStatesSelect2.Close()
        dsDefault.CloseConnection(connxStatesSelect2)
        ' Disposes the DataStore here; Fill and FillPage call Cleanup again in their Finally
        ' blocks.
        Cleanup()

    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub


    Private Sub AddRowXstates()
        ' No errors so far, add the Xstates row
        vwStatesSet.xStates.AddxStatesRow(rowxStates)
        ' Accepting changes marks each loaded row Unchanged, so the set holds no pending inserts
        ' after a fill.
        rowxStates.AcceptChanges()
    End Sub   'AddRowXstates

    Public Property Filter() As String Implements IvwStatesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' Every query splices the fragment returned by QueryHelper between WHERE and the name
            ' test, so set Filter before filling.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Xstates()

        ' Default sort is StateName ascending; GetOrderString appends StateID after it.
        Order = New ArrayList()
        Order.Add(New OrderAttribute(Attribute.StateName, True))

    End Sub   'Init_order_Xstates

    Public Shared Function GetAttributeName(ByVal [attribute] As Attribute) As String
        ' An Attribute value outside the array throws IndexOutOfRangeException.
        Return attributeNames([attribute])
    End Function   'GetAttributeName

    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The column text is fixed at construction from attributeNames, so GetOrderString can
            ' use it directly.
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub   ' New

        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub   ' New

    End Class   'OrderAttribute

    Public Enum [Attribute]

        StateID
        StateName

    End Enum   'Attribute


#End Region

    ''' <summary>
    ''' Called at the start of each Fill and FillPage to reset the per-query fields and pick up the
    ''' thread's transaction.
    ''' </summary>
    Private Sub Initialize()

        resourceManager = Utils.ResourceManager.Instance

        resourceManagerTables = New ResourceManager("Tables", Assembly.GetExecutingAssembly)

        ' Initialize variables
        AV8strName = ""
        scmdbuf = ""
        m_WhereString = ""
        lV8strName = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0

        ' Initialize variables
        m__StateIDIsNull = False
        m_StateID = 0
        m__StateNameIsNull = False

        m_StateName = ""

        ' The thread's transaction slot is read only when no Transaction is set or the set one has
        ' finished. Once picked up, that transaction stays for later calls until it finishes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
