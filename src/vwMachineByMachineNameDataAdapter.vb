' Reads active ptMachine rows whose MachineName equals a given name into a
' vwMachineByMachineNameDataSet, either all at once or one page at a time, and can count those
' rows. Each typed Fill or FillPage first resets per-call state in Initialize. It then stores the
' name both in the fill parameter and in AV8strMach, rebuilds the ORDER BY text from Order, runs
' executePrivate, and calls Cleanup in a Finally block. Filter, Order and Transaction persist
' across calls; when no Transaction is set, Initialize takes one from the thread's named slot. The
' untyped and parameterless overloads route back to the named ones and reuse the name stored by
' the last named call. Update throws, so the adapter only reads.
Imports System
Imports System.ComponentModel
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports System.Resources
Imports System.Reflection
Imports System.Threading

Imports Deklarit.Utils
Imports Deklarit.Data

Imports Deklarit.Data.SqlServerHandler
Imports Deklarit.Data.QueryHelper


Imports DeKlaritPatientTracking.vwMachineByMachineNameDataSetTableAdapters


Public Class vwMachineByMachineNameDataAdapter
    Implements IDataAdapter, IvwMachineByMachineNameDataAdapter

    ''' <summary>
    ''' Target dataset for the current fill. executePrivate and AddRowPtmachine add rows to its
    ''' ptMachine table, so it must be assigned before either of them runs.
    ''' </summary>
    Private vwMachineByMachineNameSet As vwMachineByMachineNameDataSet

    ''' <summary>
    ''' Starts with an empty Order, so both order strings are " ORDER BY TM1.[MachineID]" until keys
    ''' are added.
    ''' </summary>
    Public Sub New()
        Init_order_Ptmachine()
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)
    End Sub

' Variable to save the Current Transaction passed to the BA
Private daCurrentTransaction As IDbTransaction
' Public Property to access the Transaction variable
Public Property Transaction() As IDbTransaction
' Begin Get Property 
Get
Return daCurrentTransaction
End Get
' End Get Property 

' Begin Set Property 
Set(ByVal Value As IDbTransaction)
daCurrentTransaction = Value
End Set
' End Set Property 
End Property

Private filterCondition As String 'Filter condition
''' <summary>
''' Text that AddFilterString derives from Filter. It is spliced in right after WHERE in both the
''' count query and the row query. If Filter was never set, this is Nothing, which VB string
''' concatenation treats as empty.
''' </summary>
Private filterString As String 'Filter condition
Private filterStringCond As String 'Filter condition

Private orderString As String
Private reverseOrderString As String
''' <summary>
''' Must hold only OrderAttribute items; any other element makes the For Each in GetOrderString
''' throw an InvalidCastException.
''' </summary>
Private orderArray As ArrayList 'Order Array

Public Property [Order]() As ArrayList
Get
Return orderArray
End Get
Set(ByVal Value As ArrayList)
orderArray = Value
End Set
End Property

''' <summary>
''' Builds the ORDER BY clause from OrderAttribute items. For one ascending MachineID key,
''' True gives " ORDER BY  TM1.[MachineID]" and False gives " ORDER BY  TM1.[MachineID]
''' DESC". Passing False flips the direction of every key. Further keys are joined with ",
''' ", and an empty list gives " ORDER BY TM1.[MachineID]". A list of Nothing throws.
''' TM1.[MachineID] ends the clause when the list lacks it, so no two rows tie.
''' </summary>
Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
Dim OrderString As String = ""
Dim StringSep As String = ""

        If ListOrder.Count > 0 Then
            StringSep = " ORDER BY "
        End If

        For Each oa As OrderAttribute In ListOrder
            If oa.OrderAttributeAscending = AscendingOrder Then
                OrderString += StringSep + " " + oa.OrderAttributeString
            Else
                OrderString += StringSep + " " + oa.OrderAttributeString + " DESC"
            End If
            StringSep = ", "
        Next
' The test is on text, so a key already present as " TM1.[MachineID] DESC" also counts and no
' second copy is appended.
If Not OrderString.Contains("TM1.[MachineID]") Then OrderString = OrderString & If(OrderString = "", " ORDER BY ", ", ") & "TM1.[MachineID]"
Return OrderString
End Function

''' <summary>
''' Single-parameter array, built on first use by GetFillParameters. Element 0 holds the last name
''' given to a named Fill, FillPage or GetRecordCount, and the parameterless overloads reuse it.
''' </summary>
Private fillDataParameters() As DbParameter

' -----------------------------------------------------------------
' Interface IDataAdapter
' -----------------------------------------------------------------

Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
Get
' The setter discards its value, so this always reports Passthrough.
Return System.Data.MissingMappingAction.Passthrough
End Get
Set(ByVal Value As MissingMappingAction)
End Set
End Property

' -----------------------------------------------------------------
Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
Get
' The setter discards its value, so this always reports Ignore.
Return System.Data.MissingSchemaAction.Ignore
End Get
Set(ByVal Value As MissingSchemaAction)
End Set
End Property


' -----------------------------------------------------------------
Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
Get
' Returns a fresh empty collection on every call, so mappings added to it are neither kept nor
' used.
Return New System.Data.Common.DataTableMappingCollection()
End Get
End Property

' -----------------------------------------------------------------
Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
' Returns the dataset's existing tables without touching the database. For a dataset with no
' tables, the upper bound -1 yields an empty array.
Dim ret As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}
dataSet.Tables.CopyTo(ret, 0)
Return ret
End Function

' -----------------------------------------------------------------
Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
' Writing changes back is not supported; every call throws.
Throw New InvalidOperationException()
End Function

' -----------------------------------------------------------------
Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
If (fillDataParameters Is Nothing) Then
' Built once through the SqlClient provider factory and reused afterwards. This parameter only
' carries the name for the parameterless overloads; the queries create their own @strMachineName
' parameter.
Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

Dim p1 As DbParameter = factory.CreateParameter()
p1.ParameterName = "strMachineName"
p1.DbType = DbType.AnsiString

fillDataParameters = New DbParameter() {p1}
End If

Return fillDataParameters
End Function

' -----------------------------------------------------------------
Private Sub SetFillParameters(ByVal strMachineName As String)
' Creates the cached array on first use, so index 0 exists before the value is written to it.
If (fillDataParameters Is Nothing) Then
GetFillParameters()
End If
fillDataParameters(0).Value = strMachineName
End Sub

' -----------------------------------------------------------------
Public Overridable Function Fill(ByVal dataSet As vwMachineByMachineNameDataSet, ByVal strMachineName As String) As Integer Implements IvwMachineByMachineNameDataAdapter.Fill
' Existing rows are not cleared, so this count is subtracted at the end.
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
' Must come before the assignments below, because it resets them and picks up the thread's
' transaction.
Initialize()
        vwMachineByMachineNameSet = dataSet
        SetFillParameters(strMachineName)

        ' Initialize has just cleared this field, so it is set again here for executePrivate to
        ' bind.
        AV8strMach = strMachineName


        ' Recomputed on every fill, so changes made to Order after construction take effect.
        Me.orderString = GetOrderString(Me.Order, True)
Me.reverseOrderString = GetOrderString(Me.Order, False)

        Try
            ' Start 0 with maxRows -1 selects every matching row, with no TOP and no loop limit.
            executePrivate(0, -1)
        Finally
            ' Runs even when the query throws, and disposes the data store.
            Cleanup()
        End Try
' This returns the number of rows added.
Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

    ' -----------------------------------------------------------------
    Public Overridable Function FillPage(ByVal dataSet As vwMachineByMachineNameDataSet, ByVal strMachineName As String, ByVal startRow As Int32, ByVal maxRows As Int32) As Integer Implements IvwMachineByMachineNameDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwMachineByMachineNameSet = dataSet
        SetFillParameters(strMachineName)

        AV8strMach = strMachineName


        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)

        Try
            ' With startRow 0 this is a single TOP query; otherwise executePrivate counts matches
            ' first and may return without running the query.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ' -----------------------------------------------------------------
    Public Overridable Function GetRecordCount(ByVal strMachineName As String) As Integer Implements IvwMachineByMachineNameDataAdapter.GetRecordCount
        ' Initialize is not called here, so only a Transaction already on this instance is used,
        ' not the thread slot.
        Try
            SetFillParameters(strMachineName)
            ' The count comes from the name passed here and from Filter.
            Return GetInternalRecordCount(strMachineName)
        Finally
            Cleanup()
        End Try
    End Function


#Region "multiPKmachine"

    ''' <summary>
    ''' Result of the last GetInternalRecordCount; Initialize resets it to 0.
    ''' </summary>
    Private m_RecordCount As Int32
''' <summary>
''' Number of rows the requested page can hold given the count. It is used only to stop early when
''' it is 0.
''' </summary>
Private m_TopRowCount As Int32
    ''' <summary>
    ''' Counts the active ptMachine rows with the given name, inside Transaction when one is
    ''' set. A NULL count is returned as 0. Paging in executePrivate calls
    ''' this to size the last page.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal strMachineName As String) As Integer


        ' With a transaction set, the count runs on that transaction's connection and inside that
        ' transaction.
        If Not daCurrentTransaction Is Nothing Then
            connptMachineSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptMachineSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' The active flag, the name and Filter limit the count.
        Dim sWhere As String = " WHERE " + filterString + "  (TM1.[MachineActive] = 1) AND (TM1.[MachineName] = @strMachineName)"
        scmdbuf = "SELECT COUNT(*) FROM [ptMachine] TM1" & sWhere & "  "
        cmptMachineSelect1 = connptMachineSelect1.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none, so a command that already carries
        ' it is not given a duplicate.
        If cmptMachineSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptMachineSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strMachineName", System.Data.DbType.AnsiString, 50))
        End If

        ' Index 0 is @strMachineName, the only parameter of this query.
        cmptMachineSelect1.SetParameter(0, strMachineName)

        cmptMachineSelect1.ErrorMask = (cmptMachineSelect1.ErrorMask Or Deklarit.Data.ErrorMask.Command)
        ptMachineSelect1 = cmptMachineSelect1.FetchData()

        If ptMachineSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptMachineSelect1.GetInt32(0)
        End If

        ptMachineSelect1.Close()
        dsDefault.CloseConnection(connptMachineSelect1)

        Return m_RecordCount

    End Function

#End Region

    ' -----------------------------------------------------------------
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Fill, IvwMachineByMachineNameDataAdapter.Fill
        ' Overwrites the field, so the typed path below and executePrivate work on the same
        ' dataset.
        vwMachineByMachineNameSet = TryCast(dataSet, vwMachineByMachineNameDataSet)
        If (Not (vwMachineByMachineNameSet) Is Nothing) Then
            Return Fill(vwMachineByMachineNameSet)
        End If
        ' A plain DataSet is filled through a temporary typed set, which is then merged into it.
        ' The return value is that set's row count, which equals the rows read because the set
        ' starts empty.
        vwMachineByMachineNameSet = New vwMachineByMachineNameDataSet()
        Fill(vwMachineByMachineNameSet)
        dataSet.Merge(vwMachineByMachineNameSet)
        Return vwMachineByMachineNameSet.Tables(0).Rows.Count
    End Function


    ' -----------------------------------------------------------------
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Int32, ByVal maxRows As Int32) As Integer Implements IvwMachineByMachineNameDataAdapter.FillPage
        ' Same routing as the untyped Fill, with startRow and maxRows passed through.
        vwMachineByMachineNameSet = TryCast(dataSet, vwMachineByMachineNameDataSet)
        If (Not (vwMachineByMachineNameSet) Is Nothing) Then
            Return FillPage(vwMachineByMachineNameSet, startRow, maxRows)
        End If
        vwMachineByMachineNameSet = New vwMachineByMachineNameDataSet()
        FillPage(vwMachineByMachineNameSet, startRow, maxRows)
        dataSet.Merge(vwMachineByMachineNameSet)
        Return vwMachineByMachineNameSet.Tables(0).Rows.Count
    End Function

    ' -----------------------------------------------------------------

    Public Overridable Function Fill(ByVal dataSet As vwMachineByMachineNameDataSet) As Integer Implements IvwMachineByMachineNameDataAdapter.Fill

        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Uses the name stored by an earlier named call. Without one, ArgumentException is thrown
        ' before any query runs.
        If (Not (fillDataParameters) Is Nothing AndAlso Not (fillDataParameters(0).Value) Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString)
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ' -----------------------------------------------------------------
    Public Overridable Function FillPage(ByVal dataSet As vwMachineByMachineNameDataSet, ByVal startRow As Int32, ByVal maxRows As Int32) As Integer Implements IvwMachineByMachineNameDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' Same requirement as the parameterless Fill: a name must already be stored, or
        ' ArgumentException is thrown.
        If (Not (fillDataParameters) Is Nothing AndAlso Not (fillDataParameters(0).Value) Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString, startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    '-----------------------------------------------------

' Variables to access the Datastore
Private dsDefault As New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, _
							"System.Data.SqlClient", _
							Configuration.ConnectionString, _
							DeklaritTransaction.TransactionSlotName)


' Private variables used to execute the command
' -----------------------------------------------------------------
Private resourceManagerDefault As System.Resources.ResourceManager
Private resourceManagerTables As System.Resources.ResourceManager
Private AV8strMach As String
Private scmdbuf As String
''' <summary>
''' Rebuilt for each query. It always begins with " WHERE ", so the paging branch joins its extra
''' condition with " AND ".
''' </summary>
Private m_WhereString As String
Private sWhereSep As String
' -----------------------------------------------------------------

' Variables for the ptMachine primary table 
' -----------------------------------------------------------------
Private connptMachineSelect1 As ReadOnlyConnection
Private cmptMachineSelect1 As ReadOnlyCommand
Private ptMachineSelect1 As IDataReader
''' <summary>
''' Row under construction; AddRowPtmachine adds whatever this field holds.
''' </summary>
Private rowptMachine As vwMachineByMachineNameDataSet.ptMachineRow


' -----------------------------------------------------------------
Private m__MachineIDIsNull As Boolean
''' <summary>
''' Buffers for the current reader row. The Db getters set the IsNull flags, which decide whether
''' DBNull is stored.
''' </summary>
Private m_MachineID As Int64
    Private m__MachineNameIsNull As Boolean
    Private m_MachineName As String
    Private m__MachineActiveIsNull As Boolean
    Private m_MachineActive As Boolean
    Private connptMachineSelect2 As ReadOnlyConnection
    Private cmptMachineSelect2 As ReadOnlyCommand
    Private ptMachineSelect2 As IDataReader
    ' -----------------------------------------------------------------


' -----------------------------------------------------------------
Public Enum Attribute
        ''' <summary>
        ''' Each member indexes attributeNames, so member values must stay in step with that array's
        ''' order.
        ''' </summary>
        MachineID
End Enum
' -----------------------------------------------------------------
    Private Shared attributeNames() As String = { _
        "TM1.[MachineID]" _
    }
' -----------------------------------------------------------------
Public Class OrderAttribute

Public OrderAttributeName As Attribute
Public OrderAttributeAscending As Boolean
''' <summary>
''' SQL text for the column, looked up once in the constructor; GetOrderString concatenates it
''' directly.
''' </summary>
Public OrderAttributeString As String

' -----------------------------------------------------------------
Public Sub New(ByVal orderAttributeName As Attribute, _
			ByVal orderAttributeAscending As Boolean)

Me.OrderAttributeName = orderAttributeName
Me.OrderAttributeAscending = orderAttributeAscending
' An Attribute value outside the array's range throws IndexOutOfRangeException here.
Me.OrderAttributeString = attributeNames(OrderAttributeName)
End Sub

        ''' <summary>
        ''' Ascending by default.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

    End Class


    ' Fill Method (executed for each FillXX methods)
#Region "Execute Fill code"


' executes the fill method
' -----------------------------------------------------------------
    Public Sub executePrivate(ByVal startRow As Int32, ByVal maxRows As Int32)


        ' Uses the transaction's connection when a transaction is set; otherwise a read-only
        ' connection from the data store.
        If Not daCurrentTransaction Is Nothing Then
            connptMachineSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptMachineSelect2 = dsDefault.GetReadOnlyConnection()
        End If


        ' The active flag and the name are fixed conditions, and the Filter text is placed before
        ' them.
        m_WhereString = " WHERE " + filterString + "  (TM1.[MachineActive] = 1) AND (TM1.[MachineName] = @strMachineName)"

        ' A maxRows below 0 means no paging, so the full ordered query in the Else branch is used.
        If maxRows >= 0 Then

            If startRow = 0 Then
                ' The first page only needs TOP maxRows over the ordered query.
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + "TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1" & m_WhereString & "" + orderString + ""
            Else
                ' m_WhereString always holds " WHERE ..." at this point, so this test is false and
                ' the separator becomes " AND ".
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Counts the matches first, so a page past the end is detected without running the
                ' paging query.
                Dim nRecordCount As Int32 = GetInternalRecordCount(AV8strMach)
                ' With startRow 10 and maxRows 5: a count of 20 gives 5, a count of 12 gives 2,
                ' and a count of 8 gives 0. VB IIf evaluates both branches, which is harmless here
                ' because both are plain arithmetic.
                m_TopRowCount = IIf(nRecordCount >= startRow + maxRows, maxRows, IIf(nRecordCount >= startRow, nRecordCount - startRow, 0))
                ' Returning here runs no row query, so the dataset is unchanged and the caller
                ' reports 0 rows added.
                If (m_TopRowCount = 0) Then
                    Return
                End If

                ' The innermost query takes the first startRow IDs in order. The middle query
                ' takes the next maxRows IDs not among them, and the outer query returns those
                ' rows in order. This depends on the order ending in the unique TM1.[MachineID],
                ' which GetOrderString appends.
                scmdbuf = "SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] " + _
                        "FROM [ptMachine] TM1 " + _
                        "WHERE TM1.[MachineID] IN ( " + _
                        "SELECT TOP " + maxRows.ToString + " TM1.[MachineID]  FROM [ptMachine] TM1" & m_WhereString & "" + sWhereSep + "TM1.[MachineID] NOT IN (" + _
                        " SELECT TOP " + startRow.ToString + " TM1.[MachineID]  FROM [ptMachine] TM1" & m_WhereString & "" + orderString + ")" + orderString + "" + ")" + orderString + ""

            End If
        Else
            ' Unpaged: every matching row, in order.
            scmdbuf = "SELECT TM1.[MachineID], TM1.[MachineName], TM1.[MachineActive] FROM [ptMachine] TM1" & m_WhereString & "" + orderString + " "
        End If
        cmptMachineSelect2 = connptMachineSelect2.GetCommand(scmdbuf, False)
        If cmptMachineSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptMachineSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strMachineName", System.Data.DbType.AnsiString, 50))
        End If

        ' The name comes from AV8strMach, not from fillDataParameters.
        cmptMachineSelect2.SetParameter(0, AV8strMach)

        cmptMachineSelect2.ErrorMask = (cmptMachineSelect2.ErrorMask Or Deklarit.Data.ErrorMask.Command)
        ptMachineSelect2 = cmptMachineSelect2.FetchData()
Dim outCount1 As Integer = 0

' A maxRows of -1 never equals the counter, so the unpaged query reads to the end; a page stops
' after maxRows rows.
While cmptMachineSelect2.HasMoreRows And outCount1<>maxRows

            m_MachineID = dsDefault.Db.GetInt64(ptMachineSelect2, 0, m__MachineIDIsNull)

            m_MachineName = dsDefault.Db.GetString(ptMachineSelect2, 1, m__MachineNameIsNull)

            m_MachineActive = dsDefault.Db.GetBoolean(ptMachineSelect2, 2, m__MachineActiveIsNull)

            rowptMachine = vwMachineByMachineNameSet.ptMachine.NewptMachineRow()

            ' IIf yields DBNull.Value when the getter flagged a NULL, and the boxed Int64
            ' otherwise.
            rowptMachine("MachineID") = IIf (m__MachineIDIsNull, DBNull.Value,  m_MachineID )

AddRowPtmachine()
outCount1 = outCount1 + 1
' Refreshed from Read after each row, which also advances the reader for the next pass.
cmptMachineSelect2.HasMoreRows = ptMachineSelect2.Read()

End While

ptMachineSelect2.Close()
dsDefault.CloseConnection(connptMachineSelect2)

        ' Disposes the data store at the end of each query; the caller's Finally then calls
        ' Cleanup again.
        Cleanup()


    End Sub


#End Region

    ' Release allocated resources
' -----------------------------------------------------------------
Protected Sub Cleanup()

' Disposes the DataStore field that every fill, count and query uses.
dsDefault.Dispose()

End Sub


#Region "AddRowXX Functions"

    ' -----------------------------------------------------------------
    Private Sub AddRowPtmachine()

        vwMachineByMachineNameSet.ptMachine.AddptMachineRow(rowptMachine)

        ' Marks the row Unchanged, so after a fill the dataset holds no pending inserts.
        rowptMachine.AcceptChanges()

    End Sub

#End Region


' -----------------------------------------------------------------
Public Property Filter() As String Implements IvwMachineByMachineNameDataAdapter.Filter
Get
Return Me.filterCondition
End Get
Set(ByVal Value As String)
Me.filterCondition = Value
' The derived text is cached on assignment and used by later fills and counts, so Filter must be
' set before them.
Me.filterString = AddFilterString(filterCondition)
End Set
End Property


#Region "Init for Order Attributes"

    Private Sub Init_order_Ptmachine()
        ' With an empty list, the ORDER BY falls back to TM1.[MachineID].
        Order = New ArrayList()

    End Sub

#End Region

' -----------------------------------------------------------------
Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
' Uses the same lookup as OrderAttribute, so an out-of-range value throws.
Return attributeNames(attribute)

End Function


#Region "Initialize()"
' -----------------------------------------------------------------
Private Sub Initialize()


resourceManagerDefault = Deklarit.Utils.ResourceManager.Instance
resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())


        ' Per-call fields are reset so nothing from an earlier fill carries over; the named fills
        ' set AV8strMach again right after this.
        AV8strMach = ""

        scmdbuf = ""
m_WhereString = ""

m_RecordCount = 0
sWhereSep = ""
m_TopRowCount = 0


        m__MachineIDIsNull = False
        m_MachineID = 0

        m__MachineNameIsNull = False
        m_MachineName = ""

        m__MachineActiveIsNull = False
        m_MachineActive = False

' A Transaction set explicitly by the caller wins. Otherwise the transaction stored in
' the thread's named slot is used, and that value stays on this instance for later
' calls until it completes.
If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then

Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))

End If

End Sub
#End Region

End Class
