' Loads rows of the [ptHumidifier] table, filtered on TM1.[HumidifierActive] through an @blnActive
' parameter. vwHumidifierDataAdapter loads them into a typed vwHumidifierDataSet, and
' vwHumidifierDataReader returns them as a live IDataReader. Both classes build their SQL from the
' same pieces: an optional prefix from the Filter property, the active-flag test, and an ORDER BY
' built from an Order list of OrderAttribute entries. Each query runs on the connection of the
' Transaction property when one is set, and otherwise through a DataStore built from
' Configuration.ConnectionString. The adapter's Fill and FillPage calls reset per-call state, run
' one query and dispose the store, while the reader holds its connection until Close or Dispose.
Option Explicit On 
Option Strict On
Imports System.Resources
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Read-only adapter. Each Fill and FillPage overload ends in executePrivate, which appends rows to
''' the ptHumidifier table of the target set, and Update always throws.
''' </summary>
Public Class vwHumidifierDataAdapter
    Implements IvwHumidifierDataAdapter
    Implements IDataAdapter

#Region " attributes for the entity attributes "

    ''' <summary>
    ''' Each member's numeric value is used as an index into attributeNames, so the two must stay in
    ''' the same order.
    ''' </summary>
    Public Enum Attribute
        HumidifierID
        HumidifierName
        HumidifierActive
    End Enum

#End Region

#Region " Attribute Names "

    ''' <summary>
    ''' Qualified column texts using the TM1 alias that every query here gives [ptHumidifier]. They
    ''' are written directly into ORDER BY clauses.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[HumidifierID]", "TM1.[HumidifierName]", "TM1.[HumidifierActive]"}

#End Region

    Public Sub New()
        MyBase.New()
        ' Order starts empty, so the default sort is only the tie-breaker: " ORDER BY
        ' TM1.[HumidifierID]".
        Init_order_Pthumidifier()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

#Region " the current transaction "
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' When this is set, both queries run on this transaction's connection. Initialize replaces it
    ''' only when it is Nothing or has no connection.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
#End Region

#Region "Order property"
    Private orderArray As ArrayList
    Private orderString As String
    Private reverseOrderString As String
    ''' <summary>
    ''' Holds OrderAttribute items. The order strings are rebuilt from it at each Fill and FillPage,
    ''' so a change to the list takes effect on the next call.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    'Returns an ORDERBY string based on the sort criteria specified in the ArrayList
    ' TM1.[HumidifierID] ends the clause when the list lacks it, so no two rows tie.
    Public Shared Function GetOrderString(ListOrder As ArrayList, AscendingOrder As Boolean) As String
        Dim sReturnString As String = ""
        Dim sOrderBy As String = ""

        If ListOrder.Count > 0 Then sOrderBy = " ORDER BY "

        ' With AscendingOrder True, items flagged ascending are written plain and the others get
        ' DESC; False inverts every direction. Example: Order = {HumidifierName descending} gives
        ' " ORDER BY  TM1.[HumidifierName] DESC, TM1.[HumidifierID]" for True and " ORDER BY
        ' TM1.[HumidifierName], TM1.[HumidifierID]" for False.
        For Each listItem As OrderAttribute In ListOrder
            If listItem.OrderAttributeAscending = AscendingOrder Then
                sReturnString = sReturnString & sOrderBy & " " & listItem.OrderAttributeString
            Else
                sReturnString = sReturnString & sOrderBy & " " & listItem.OrderAttributeString & " DESC"
            End If
            ' Only the first item carries the ORDER BY keyword; later items are joined with
            ' commas.
            sOrderBy = ", "
        Next

        ' The appended column carries no DESC, so it stays ascending in the reversed string too.
        ' The Contains test also matches a HumidifierID entry given in either direction.
        If Not sReturnString.Contains("TM1.[HumidifierID]") Then sReturnString = sReturnString & If(sReturnString = "", " ORDER BY ", ", ") & "TM1.[HumidifierID]"
        Return sReturnString
    End Function
#End Region

#Region "IDataAdapter methods"
    ''' <summary>
    ''' These values are fixed. The setters discard whatever callers assign, so neither setting ever
    ''' changes.
    ''' </summary>
    Public Property MissingMappingAction As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return MissingMappingAction.Passthrough
        End Get
        Set(Value As MissingMappingAction)
            Exit Property
        End Set
    End Property

    Public Property MissingSchemaAction As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(Value As MissingSchemaAction)
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is built on every read, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim retVal As New System.Data.Common.DataTableMappingCollection()
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Returns the tables already in dataSet unchanged. schemaType is not consulted and no schema
    ''' is read from the database.
    ''' </summary>
    Public Overridable Function FillSchema(dataSet As DataSet, schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

    ''' <summary>
    ''' Always throws, so this adapter only reads.
    ''' </summary>
    Public Overridable Function Update(dataSet As DataSet) As Integer Implements IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function
#End Region


#Region " the data reader "


    ''' <summary>
    ''' The typed set being filled. executePrivate adds its rows to this set's ptHumidifier table.
    ''' </summary>
    Private vwHumidifierSet As vwHumidifierDataSet

#Region " ptHumidifierSelect1 - Declarations "

    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String

#Region " filterCondition property"
#Disable Warning BC42365 ' Non-CLSCompliant member does not override CLSCompliant member, so a conflict will occur when compiled with CLSCompliant set to true.
#Disable Warning BC42363 ' Property with no corresponding CLSCompliant property in type being Overridden
    ''' <summary>
    ''' Setting the filter also stores the result of QueryHelper.AddFilterString, which each query
    ''' places verbatim between " WHERE " and the HumidifierActive test. While Filter has never been
    ''' set, filterString is Nothing, which concatenates as an empty string.
    ''' </summary>
    Public Property Filter() As String Implements IvwHumidifierDataAdapter.Filter
#Enable Warning BC42363 ' Property with no corresponding CLSCompliant property in type being Overridden
#Enable Warning BC42365 ' Non-CLSCompliant member does not override CLSCompliant member, so a conflict will occur when compiled with CLSCompliant set to true.
        Get
            Return filterCondition
        End Get
        Set(Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' A row buffer and per-column values reused for every row read in executePrivate. The IsNull
    ''' flags passed with each column read decide whether DBNull is stored.
    ''' </summary>
    Private rowptHumidifier As vwHumidifierDataSet.ptHumidifierRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_HumidifierID As Long
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    ''' <summary>
    ''' The active-flag value used by executePrivate's query. Fill and FillPage set it after
    ''' Initialize, which resets it to False.
    ''' </summary>
    Private AV8blnActi As Boolean
    Private m__HumidifierIDIsNull As Boolean
    Private m__HumidifierNameIsNull As Boolean
    Private m__HumidifierActiveIsNull As Boolean
    Private m_HumidifierActive As Boolean
    Private m_HumidifierName As String
#End Region

    ''' <summary>
    ''' A single store created with the instance and shared by every call. Cleanup disposes it after
    ''' each Fill, FillPage and GetRecordCount.
    ''' </summary>
    Private dsDefault As New DataStore(
New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString,
DeklaritTransaction.TransactionSlotName)
    ''' <summary>
    ''' Cached by GetFillParameters. Its single value is what the Fill and FillPage overloads that
    ''' take no blnActive read back.
    ''' </summary>
    Private fillDataParameters() As System.Data.Common.DbParameter
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ' Start ptHumidifierSelect1 ~ ASelect
#Region " ptHumidifierSelect1 ~ ASelect - Declarations "

    Private connptHumidifierSelect1 As ReadOnlyConnection
    Private cmptHumidifierSelect1 As ReadOnlyCommand
    Private ptHumidifierSelect1 As IDataReader
#End Region

    ' Start ptHumidifierSelect2 ~ ASelect
#Region " ptHumidifierSelect2 ~ ASelect - Declarations "

    Private connptHumidifierSelect2 As ReadOnlyConnection
    Private cmptHumidifierSelect2 As ReadOnlyCommand
    Private ptHumidifierSelect2 As IDataReader
#End Region

#Region " IDataAdapter fillxxx methods "

    ''' <summary>
    ''' Built from the SqlClient provider factory on the first call and cached, so later calls
    ''' return the same array along with any Value set on it.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then

            Dim currentProviderFactory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim blnActiveParameter As System.Data.Common.DbParameter = currentProviderFactory.CreateParameter()
            blnActiveParameter.ParameterName = "blnActive"
            blnActiveParameter.DbType = System.Data.DbType.Boolean

            fillDataParameters = New System.Data.Common.DbParameter() {blnActiveParameter}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Stores blnActive in the cached parameter, creating the parameter first if needed, so a later
    ''' Fill(dataSet) or FillPage(dataSet, startRow, maxRows) reuses the same value.
    ''' </summary>
    Private Sub SetFillParameters(blnActive As Boolean)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = blnActive
    End Sub

    Public Overridable Function Fill(
dataSet As vwHumidifierDataSet,
blnActive As Boolean) As Int32 Implements IvwHumidifierDataAdapter.Fill

        ' Counted before loading, so the return value is the number of rows this call added rather
        ' than the table's total.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize must run before the following lines. It clears AV8blnActi and the other
        ' per-call fields, and picks up a thread-slot transaction when none is set.
        Initialize()
        vwHumidifierSet = dataSet
        SetFillParameters(blnActive)

        AV8blnActi = blnActive
        ' Rebuilt here so that any change made to Order since construction is applied.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 selects the unpaged query, and the read loop then runs
            ' until rows run out.
            executePrivate(0, -1)
        Finally
            ' Runs even when the query throws, so the store is disposed on every path.
            Cleanup()
        End Try

        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Skips startRow rows in the current order and adds at most maxRows. A maxRows below zero
    ''' ignores startRow and loads everything, as Fill does.
    ''' </summary>
    Public Overridable Function FillPage(
dataSet As vwHumidifierDataSet,
blnActive As Boolean,
startRow As Integer,
maxRows As Integer) As Int32 Implements IvwHumidifierDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Initialize()
        vwHumidifierSet = dataSet
        SetFillParameters(blnActive)

        AV8blnActi = blnActive
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Counts matching rows without loading them. Unlike Fill it does not call Initialize, so it
    ''' uses whatever Transaction is already set along with the current Filter.
    ''' </summary>
    Public Overridable Function GetRecordCount(blnActive As Boolean) As Int32 Implements IvwHumidifierDataAdapter.GetRecordCount

        Dim retVal As Int32

        Try
            SetFillParameters(blnActive)
            retVal = GetInternalRecordCount(blnActive)
        Finally
            Cleanup()
        End Try

        Return retVal
    End Function

#Region " GetInternalRecordCount "
    ''' <summary>
    ''' Runs SELECT COUNT(*) with the same WHERE clause as executePrivate, so the count matches what
    ''' an unpaged Fill would load. The result is also kept in m_RecordCount.
    ''' </summary>
    Private Function GetInternalRecordCount(
blnActive As Boolean) As Int32

        ' With a transaction, the count is taken on that transaction's connection and so sees the
        ' same data as the transaction's other work.
        If daCurrentTransaction IsNot Nothing Then
            connptHumidifierSelect1 = dsDefault.GetReadOnlyExternalConnection(
        daCurrentTransaction.Connection,
        daCurrentTransaction)
        Else
            connptHumidifierSelect1 = dsDefault.GetReadOnlyConnection
        End If
        Dim sWhereString As String
        sWhereString = " WHERE " & filterString & "  TM1.[HumidifierActive] = @blnActive"
        scmdbuf = "SELECT COUNT(*) FROM [ptHumidifier] TM1" + sWhereString + "  "

        cmptHumidifierSelect1 = connptHumidifierSelect1.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none, so it is not duplicated when the
        ' command already carries it.
        If cmptHumidifierSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnActive", System.Data.DbType.Boolean))
        End If
        cmptHumidifierSelect1.SetParameter(0, blnActive)
        cmptHumidifierSelect1.ErrorMask = cmptHumidifierSelect1.ErrorMask Or ErrorMask.Throw
        ptHumidifierSelect1 = cmptHumidifierSelect1.FetchData()

        ' A DBNull count is read as 0.
        If (ptHumidifierSelect1.IsDBNull(0)) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptHumidifierSelect1.GetInt32(0)
        End If
        ptHumidifierSelect1.Close()

        dsDefault.CloseConnection(connptHumidifierSelect1)

        Return m_RecordCount

    End Function
#End Region

    Public Overridable Function Fill(
dataSet As System.Data.DataSet) As Int32 Implements IvwHumidifierDataAdapter.Fill, System.Data.IDataAdapter.Fill

        ' A typed set is filled directly. Any other DataSet gets a temporary typed set that is
        ' filled and then merged in.
        vwHumidifierSet = TryCast(dataSet, vwHumidifierDataSet)
        If Not vwHumidifierSet Is Nothing Then
            Return Fill(vwHumidifierSet)
        End If

        ' This path returns the row count of the temporary set rather than the change in dataSet.
        vwHumidifierSet = New vwHumidifierDataSet()
        Fill(vwHumidifierSet)
        dataSet.Merge(vwHumidifierSet)
        Return vwHumidifierSet.Tables(0).Rows.Count

    End Function

    Public Overridable Function FillPage(
dataSet As System.Data.DataSet,
startRow As Integer,
maxRows As Integer) As Int32 Implements IvwHumidifierDataAdapter.FillPage

        vwHumidifierSet = TryCast(dataSet, vwHumidifierDataSet)
        If Not vwHumidifierSet Is Nothing Then
            Return FillPage(vwHumidifierSet, startRow, maxRows)
        End If

        vwHumidifierSet = New vwHumidifierDataSet()
        FillPage(vwHumidifierSet, startRow, maxRows)
        dataSet.Merge(vwHumidifierSet)
        Return vwHumidifierSet.Tables(0).Rows.Count

    End Function

    ''' <summary>
    ''' Uses the blnActive value left in the cached fill parameter, either by an earlier call or by
    ''' a caller setting GetFillParameters()(0).Value. With no value set it throws
    ''' ArgumentException. The value is parsed from its string form, so it must be text that
    ''' Boolean.Parse accepts, such as "True".
    ''' </summary>
    Public Overridable Function Fill(
dataSet As vwHumidifierDataSet) As Int32 Implements IvwHumidifierDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Boolean.Parse(fillDataParameters(0).Value.ToString()))
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Follows the same rule as the Fill overload above: the active flag comes from the cached fill
    ''' parameter, and ArgumentException is thrown when it was never set.
    ''' </summary>
    Public Overridable Function FillPage(
dataSet As vwHumidifierDataSet,
startRow As Integer,
maxRows As Integer) As Int32 Implements IvwHumidifierDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Boolean.Parse(fillDataParameters(0).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

#End Region

    Public Sub executePrivate(
startRow As Integer,
maxRows As Integer)
        ' Chooses the connection the same way GetInternalRecordCount does.
        If daCurrentTransaction IsNot Nothing Then
            connptHumidifierSelect2 = dsDefault.GetReadOnlyExternalConnection(
  daCurrentTransaction.Connection,
  daCurrentTransaction)
        Else
            connptHumidifierSelect2 = dsDefault.GetReadOnlyConnection
        End If

        m_WhereString = " WHERE " & filterString & "  TM1.[HumidifierActive] = @blnActive"

        If maxRows >= 0 Then
            ' First page: a plain TOP maxRows. For example, maxRows 20 gives "SELECT TOP 20 ..."
            ' followed by the ORDER BY.
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & _
          "  TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier] TM1" & m_WhereString & _
                "" & orderString & _
                ""
            Else
                ' m_WhereString always begins with " WHERE ", so the trimmed text is never empty
                ' and sWhereSep becomes " AND ".
                Dim sWhereString As String = DirectCast(m_WhereString, String).TrimEnd(New Char() {" "c})
                If (DirectCast(sWhereString, String).CompareTo(DirectCast(("").TrimEnd(New Char() {" "c}), String)) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' The count limits this page. With recordCount 12, startRow 10 and maxRows 5,
                ' m_TopRowCount is 2; with recordCount 8 it is 0 and no query runs.
                Dim recordCount As Integer = GetInternalRecordCount(AV8blnActi)
                m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
                ' Exit Sub skips the fetch and the Cleanup below, but the callers' Finally blocks
                ' still run Cleanup.
                If m_TopRowCount = 0 Then Exit Sub

                ' Later pages: the innermost NOT IN query takes the first startRow IDs in order,
                ' the middle query takes the next maxRows IDs after them, and the outer query
                ' loads those rows and sorts them again, since an IN list has no order. Both
                ' subqueries repeat the same WHERE and ORDER BY so the split is consistent, and
                ' the HumidifierID tie-breaker keeps it stable.
                scmdbuf = "SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier]" & _
          " TM1 WHERE TM1.[HumidifierID] IN ( SELECT TOP " & maxRows.ToString() & _
          " TM1.[HumidifierID] " & _
          " FROM [ptHumidifier] TM1" & m_WhereString & _
          "" & sWhereSep & "TM1.[HumidifierID] NOT IN ( SELECT TOP " & startRow.ToString() & _
          " TM1.[HumidifierID] " & _
          " FROM [ptHumidifier] TM1" & m_WhereString & _
          "" & orderString & ")" & orderString & ")" & _
          "" & orderString & ""
            End If
        Else
            ' With maxRows below zero there is no TOP and no paging, so startRow is ignored.
            scmdbuf = "SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier]" & _
        " TM1" & m_WhereString & _
        "" & orderString & _
        " "
        End If

        cmptHumidifierSelect2 = connptHumidifierSelect2.GetCommand(scmdbuf, False)
        If cmptHumidifierSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnActive", System.Data.DbType.Boolean))
        End If
        cmptHumidifierSelect2.SetParameter(0, AV8blnActi)
        cmptHumidifierSelect2.ErrorMask = cmptHumidifierSelect2.ErrorMask Or ErrorMask.Throw
        ptHumidifierSelect2 = cmptHumidifierSelect2.FetchData()

        Dim i As Integer = 0
        ' Columns are read before Read is called, so the row FetchData leaves current is stored
        ' first. The test i <> maxRows caps the rows added, and with maxRows -1 that cap is never
        ' reached.
        While cmptHumidifierSelect2.HasMoreRows AndAlso i <> maxRows
            m_HumidifierID = dsDefault.Db.GetInt64(ptHumidifierSelect2, 0, m__HumidifierIDIsNull)
            m_HumidifierName = dsDefault.Db.GetString(ptHumidifierSelect2, 1, m__HumidifierNameIsNull)
            m_HumidifierActive = dsDefault.Db.GetBoolean(ptHumidifierSelect2, 2, m__HumidifierActiveIsNull)

            rowptHumidifier = vwHumidifierSet.ptHumidifier.NewptHumidifierRow()
            ' IIf evaluates both branches, so the buffered value is computed even for a null
            ' column, but only the flag decides what is stored.
            rowptHumidifier.Item("HumidifierID") = DirectCast(IIf(m__HumidifierIDIsNull, DBNull.Value, m_HumidifierID), Object)
            rowptHumidifier.Item("HumidifierName") = DirectCast(IIf(m__HumidifierNameIsNull, DBNull.Value, m_HumidifierName), Object)
            rowptHumidifier.Item("HumidifierActive") = DirectCast(IIf(m__HumidifierActiveIsNull, DBNull.Value, m_HumidifierActive), Object)
            AddRowPthumidifier()
            i += 1
            cmptHumidifierSelect2.HasMoreRows = ptHumidifierSelect2.Read()
        End While
        ptHumidifierSelect2.Close()

        dsDefault.CloseConnection(connptHumidifierSelect2)

        Cleanup()

    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' AcceptChanges marks the added row Unchanged, so loaded rows do not appear as pending inserts
    ''' among the set's changes.
    ''' </summary>
    Private Sub AddRowPthumidifier()

        vwHumidifierSet.ptHumidifier.AddptHumidifierRow(rowptHumidifier)
        rowptHumidifier.AcceptChanges()

    End Sub

    Private Sub Init_order_Pthumidifier()
        Order = New ArrayList()
    End Sub

    ''' <summary>
    ''' Maps an Attribute to its qualified column text. A value outside the enum's three members
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function GetAttributeName(
attributeValue As Attribute) As String
        Return attributeNames(attributeValue)
    End Function

#Region " Initialization "
    ''' <summary>
    ''' Resets every per-call field before a fill, so nothing from an earlier call carries into the
    ''' query or the row values.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        AV8blnActi = False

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

        ' An explicitly set Transaction takes precedence. Otherwise the one stored in the
        ' named thread slot is taken, and it then stays on this instance for later calls until it completes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = DirectCast(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
#End Region

#Region " Order support class "
    ''' <summary>
    ''' One sort key for the Order list. The column text is looked up once, at construction, from
    ''' the member's position in attributeNames.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(attributeName As Attribute, ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub

        ''' <summary>
        ''' Defaults to ascending.
        ''' </summary>
        Public Sub New(attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = True
            OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub
    End Class
#End Region

#End Region

End Class

''' <summary>
''' Runs the same [ptHumidifier] query but returns a live IDataReader instead of filling a DataSet.
''' Each Open starts a fresh store and connection, and Close or Dispose releases the reader, the
''' connection and the store.
''' </summary>
Public Class vwHumidifierDataReader
    Implements IDisposable

#Region " attributes for the entity attributes "

    ''' <summary>
    ''' Each value is used as an index into this class's own attributeNames array, which must follow
    ''' the same order.
    ''' </summary>
    Public Enum Attribute
        HumidifierID
        HumidifierName
        HumidifierActive
    End Enum

#End Region

#Region " Attribute Names "

    Private Shared attributeNames() As String = New String() {"TM1.[HumidifierID]", "TM1.[HumidifierName]", "TM1.[HumidifierActive]"}

#End Region

    ''' <summary>
    ''' Only the order strings are prepared here; the DataStore is created on each Open by
    ''' init_reader.
    ''' </summary>
    Public Sub New()
        Init_order_Pthumidifier()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' Releases the previous Open's reader, connection and store before starting over, so one
    ''' instance can be opened again. Dispose is skipped on the first call, when no store exists
    ''' yet.
    ''' </summary>
    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        dsDefault = New DataStore(
New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString,
DeklaritTransaction.TransactionSlotName)
        ' Cleared so the next Dispose releases this new store.
        m_Disposed = False
        m_Closed = True
    End Sub

#Region " the current transaction "
    Private daCurrentTransaction As IDbTransaction

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
#End Region

#Region "Open"
    ''' <summary>
    ''' Close or Dispose on this object releases the returned reader, the connection and the store
    ''' together.
    ''' </summary>
    Public Function Open(
blnActive As Boolean) As IDataReader

        init_reader()
        m_Closed = False

        ' The current transaction is passed in when the connection is taken. Initialize, run from
        ' init_reader, may have filled it from the thread slot.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        m_WhereString = " WHERE " & filterString & "  TM1.[HumidifierActive] = @blnActive"

        scmdbuf = "SELECT TM1.[HumidifierID], TM1.[HumidifierName], TM1.[HumidifierActive] FROM [ptHumidifier]" & _
            " TM1" & m_WhereString & _
            " " & orderString & _
            "  "

        cmptHumidifierSelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmptHumidifierSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptHumidifierSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnActive", System.Data.DbType.Boolean))
        End If
        cmptHumidifierSelect3.SetParameter(0, blnActive)
        cmptHumidifierSelect3.ErrorMask = cmptHumidifierSelect3.ErrorMask Or ErrorMask.Throw
        ' With a transaction, the reader uses CommandBehavior.Default, which leaves the connection
        ' open when the reader closes. Without one, the behavior comes from Configuration.
        ptHumidifierSelect3 = cmptHumidifierSelect3.ExecuteReader(CType(CInt(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default)), CommandBehavior))

        Return ptHumidifierSelect3

    End Function
#End Region

#Region " IDisposable Support "

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    ''' <summary>
    ''' m_Disposed is set before any release step, so repeated calls do nothing. The nested Finally
    ''' blocks ensure the connection close and the store cleanup still run even if closing the
    ''' reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If ptHumidifierSelect3 IsNot Nothing Then ptHumidifierSelect3.Close()
            Finally
                Try
                    If connDefault IsNot Nothing Then connDefault.Close()
                Finally
                    If dsDefault IsNot Nothing Then Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        Dispose()
    End Sub
#End Region

#Region "Order property"
    Private orderArray As ArrayList
    Private orderString As String
    Private reverseOrderString As String
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    'Returns an ORDERBY string based on the sort criteria specified in the ArrayList
    Public Shared Function GetOrderString(
ListOrder As ArrayList,
AscendingOrder As Boolean) As String

        ' Uses the same direction rules as the adapter's GetOrderString, but appends no
        ' HumidifierID. An empty Order therefore gives an empty string, and Open's query then has
        ' no ORDER BY.
        Dim sReturnString As String = ""
        Dim sOrderBy As String = ""

        If ListOrder.Count > 0 Then sOrderBy = " ORDER BY "

        For Each listItem As OrderAttribute In ListOrder
            If listItem.OrderAttributeAscending = AscendingOrder Then
                sReturnString = sReturnString & sOrderBy & " " & listItem.OrderAttributeString
            Else
                sReturnString = sReturnString & sOrderBy & " " & listItem.OrderAttributeString & " DESC"
            End If
            sOrderBy = ", "
        Next
        Return sReturnString
    End Function
#End Region

#Region " the data reader "

#Region " ptHumidifierSelect1 - Declarations "

    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String

#Region " filterCondition property"
    ''' <summary>
    ''' The stored filter text is placed verbatim before the HumidifierActive test, as in the
    ''' adapter. Nothing concatenates as an empty string.
    ''' </summary>
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region

#End Region

    Private Sub Init_order_Pthumidifier()
        Order = New ArrayList()
    End Sub

    Public Shared Function GetAttributeName(attributeValue As Attribute) As String
        Return attributeNames(attributeValue)
    End Function

    Private scmdbuf As String
    Private m_WhereString As String

    ''' <summary>
    ''' Nothing until the first Open; init_reader replaces it on every Open.
    ''' </summary>
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection

    ' Start ptHumidifierSelect3
    Private cmptHumidifierSelect3 As ReadWriteCommand
    Private ptHumidifierSelect3 As IDataReader

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

#Region " Initialization "
    ''' <summary>
    ''' Clears the query buffers and uses the same transaction fallback as the adapter's Initialize.
    ''' </summary>
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False

        scmdbuf = ""
        m_WhereString = ""

        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = DirectCast(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
#End Region

#Region " Order support class "

    ''' <summary>
    ''' Same as the adapter's OrderAttribute but resolved against this class's attributeNames. The
    ''' two nested classes are distinct types, so an adapter OrderAttribute placed in this reader's
    ''' Order list fails the For Each cast in GetOrderString.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(attributeName As Attribute, ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            OrderAttributeString = vwHumidifierDataReader.attributeNames(CInt(OrderAttributeName))
        End Sub

        Public Sub New(attributeName As Attribute)
            OrderAttributeName = attributeName
            OrderAttributeAscending = True
            OrderAttributeString = vwHumidifierDataReader.attributeNames(CInt(OrderAttributeName))
        End Sub

    End Class

#End Region

#End Region

End Class
