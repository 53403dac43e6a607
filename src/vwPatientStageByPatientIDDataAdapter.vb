Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Collections
Imports System.Resources
Imports System.Data.Common
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Deklarit.Diagnostics
Imports Deklarit.Configuration.Security



''' <summary>
''' Data Stores adapter for vwPatientStageByPatientID view.
''' </summary>
Public Class vwPatientStageByPatientIDDataAdapter

    Implements IDataAdapter, IvwPatientStageByPatientIDDataAdapter

    ''' <summary>
    ''' Target dataset for the current fill. Each Fill or FillPage overload sets it before querying,
    ''' and executePrivate adds every fetched row to its ptPatientStage table.
    ''' </summary>
    Private vwPatientStageByPatientIDSet As vwPatientStageByPatientIDDataSet
    ''' <summary>
    ''' When this is set, both the count query and the row query open a read-only connection bound
    ''' to this transaction's connection. Initialize replaces it with the transaction stored in the
    ''' thread's named data slot whenever it is Nothing or has no connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    '****************************************************
    ' Here we are getting the Filter String and Store in 
    ' Filter Condition 
    '****************************************************
    Private filterCondition As String
    ''' <summary>
    ''' Set only by the Filter setter. It is pasted verbatim between " WHERE " and the PatientID
    ''' test in both queries, so its text must form valid SQL at that spot. While Filter has never
    ''' been set it is Nothing, which VB string concatenation treats as empty.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String

    ''' <summary>
    ''' ORDER BY clause built by GetOrderString with AscendingOrder True. Fill and FillPage rebuild
    ''' it from Order on every call, so changes to Order take effect on the next fill.
    ''' </summary>
    Private orderString As String
    ''' <summary>
    ''' Built from the same Order list with every direction flipped, for example " ORDER BY
    ''' TM1.[PatientStageID]" for the default descending order.
    ''' </summary>
    Private reverseOrderString As String
    Private orderArray As ArrayList


    ''' <summary>
    ''' One-element parameter array, created lazily by GetFillParameters. Element 0 carries the
    ''' patient ID, and the parameterless-ID Fill and FillPage overloads read it back from there.
    ''' </summary>
    Private fillDataParameters As DbParameter()

    '****************************************************
    ' Define Data row objects to hold data to be used in 
    ' inserting, updating or making adjustment into Dataset.
    '****************************************************
    Dim rowptPatientStage As vwPatientStageByPatientIDDataSet.ptPatientStageRow

    '****************************************************
    '<Variable definitions for procedure EXECUTE>
    '****************************************************
    Private AV8longPat As Integer
    ''' <summary>
    ''' Result of the last COUNT query. executePrivate uses it only through the local copy it takes
    ''' when a page starts after row 0.
    ''' </summary>
    Private m_RecordCount As Integer
    ''' <summary>
    ''' Number of rows the requested page can actually hold. Only its being zero is acted on; the
    ''' SQL itself still uses maxRows.
    ''' </summary>
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' Buffers for the columns of the current reader row. Each is paired with an IsNull flag that
    ''' the Db.Get* calls set, and executePrivate turns a set flag into DBNull in the row.
    ''' </summary>
    Private m_PatientStageID As Long
    Private m_PatientID As Long
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m_PatientStageDate As DateTime
    Private m__PatientStageIDIsNull As Boolean
    Private m_PatientStageDueDate As DateTime
    Private m__PatientStageDueDateIsNull As Boolean
    Private m__StageIDIsNull As Boolean
    Private m__StageDescriptionIsNull As Boolean
    Private m__OutcomeIDIsNull As Boolean
    Private m__OutcomeDescriptionIsNull As Boolean
    Private m__PatientStageNoteIsNull As Boolean
    Private m__PatientIDIsNull As Boolean
    Private m__PatientStageDateIsNull As Boolean
    Private m_StageID As Long
    Private m_StageDescription As String
    Private m_OutcomeID As Long
    Private m_OutcomeDescription As String
    Private m_PatientStageNote As String
    ''' <summary>
    ''' Indexed by the ordinal of the Attribute enum, so positions here must stay in step with the
    ''' enum's member order. Each entry is the aliased column text used in ORDER BY clauses.
    ''' </summary>
    Private Shared attributeNames() As String = _
        {"TM1.[PatientStageID]", "TM1.[PatientID]", "TM1.[PatientStageDate]", "TM1.[PatientStageDueDate]", "TM1.[StageID]", "T3.[StageDescription]", "TM1.[OutcomeID]", "T2.[OutcomeDescription]", "TM1.[PatientStageNote]"}

    ''' <summary>
    ''' Single SQL Server data store shared by every query this adapter runs. Cleanup disposes it at
    ''' the end of every fill and record count.
    ''' </summary>
    Private dsDefault As DataStore = New DataStore( _
        New SqlServerHandler(), _
        "System.Data.SqlClient", _
        Configuration.ConnectionString, _
        DeklaritTransaction.TransactionSlotName _
    )

    ' Resource manager for the application.
    Private resourceManager As System.Resources.ResourceManager

    ' Hashtable of table image ResourceManagers, indexed by table name.
    Private resourceManagerTables As System.Resources.ResourceManager

    '****************************************************
    ' Data store objects to be used to get to the database
    ' for any data I/O.
    '****************************************************
    Private connptPatientStageSelect1 As ReadOnlyConnection
    ''' <summary>
    ''' Pair used only by GetInternalRecordCount for the COUNT query.
    ''' </summary>
    Private cmptPatientStageSelect1 As ReadOnlyCommand
    Private ptPatientStageSelect1 As IDataReader

    ''' <summary>
    ''' Pair used only by executePrivate for the row query. During a page that starts after row 0,
    ''' this connection is already open when the count query opens its own.
    ''' </summary>
    Private connptPatientStageSelect2 As ReadOnlyConnection
    Private cmptPatientStageSelect2 As ReadOnlyCommand
    Private ptPatientStageSelect2 As IDataReader

    ''' <summary>
    ''' Creates an instance of vwPatientStageByPatientIDDataAdapter.
    ''' </summary>
    Public Sub New()

        ' The default order is PatientStageID descending, so a new adapter's orderString is "
        ' ORDER BY  TM1.[PatientStageID] DESC".
        MyBase.New()

        Init_order_Ptpatientstage()
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)

    End Sub

    ''' <summary>
    ''' Set this before a fill to run the queries inside an open transaction. If it is left empty,
    ''' Initialize tries the thread slot instead.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing or editing this list does not rebuild the order strings here. Fill and FillPage
    ''' rebuild them just before querying.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds an ORDER BY clause from the list. Each attribute whose flag equals AscendingOrder
    ''' stays ascending, and the others get DESC. For example, [StageID ascending] with True gives "
    ''' ORDER BY  TM1.[StageID], TM1.[PatientStageID]". ListOrder must not be Nothing.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderString As String = ""
        Dim sCommaSep As String = ""

        ' With an empty list no prefix is set here, and the tie-breaker step below supplies "
        ' ORDER BY ".
        If ListOrder.Count > 0 Then sCommaSep = " ORDER BY "

        For Each OrderAttribute As OrderAttribute In ListOrder
            If OrderAttribute.OrderAttributeAscending = AscendingOrder Then
                orderString = orderString & sCommaSep & " " & OrderAttribute.OrderAttributeString
            Else
                orderString = orderString & sCommaSep & " " & OrderAttribute.OrderAttributeString & " DESC"
            End If
            sCommaSep = ", "
        Next

        ' PatientStageID is appended as a final key whenever it is absent, so the order is total.
        ' The paging query depends on this: its nested TOP subqueries must pick the same rows on
        ' each evaluation. An empty list yields " ORDER BY TM1.[PatientStageID]", ascending.
        If Not orderString.Contains("TM1.[PatientStageID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[PatientStageID]"
        Return orderString
    End Function

    ''' <summary>
    ''' The setter discards its value, so the getter always reports Passthrough.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The setter discards its value, so the getter always reports Ignore.
    ''' </summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is returned on every read, so any mapping a caller adds to it is
    ''' lost.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim tm As New DataTableMappingCollection
            Return tm
        End Get
    End Property

    ''' <summary>
    ''' Returns the dataset's existing tables, ignores schemaType and adds no schema of its own.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema

        '****************************************************
        ' This function is not used.
        ' It is enough to advertise any tables the DataAdapter
        ' handles.
        '****************************************************
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables

    End Function

    ''' <summary>
    ''' This adapter is read-only, and every call throws.
    ''' </summary>
    Public Overridable Function [Update](ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update

        '****************************************************
        ' This function is not used.
        '****************************************************
        Throw New InvalidOperationException

    End Function

    ''' <summary>
    ''' Builds the parameter through the SqlClient provider factory on first use, then returns the
    ''' same array every time. A caller can therefore set element 0's Value here and later call a
    ''' Fill overload that takes no patient ID.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters

        ' If we have no parameters, create them
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim longPatientIDParam As DbParameter = factory.CreateParameter()
            longPatientIDParam.ParameterName = "longPatientID"
            longPatientIDParam.DbType = System.Data.DbType.Int32
            fillDataParameters = New DbParameter(0) {longPatientIDParam}
        End If

        Return fillDataParameters

    End Function

    ''' <summary>
    ''' Always writes to element 0. That works because the array holds exactly the one Int32
    ''' patient-ID parameter.
    ''' </summary>
    Private Sub SetFillParameters(ByVal longPatientID As Integer)

        '****************************************************
        ' Sets the values of the parameters for the select
        ' Note that the default version of the method assumes 
        ' that the parameters always remain in the same order, 
        ' i.e. the first parameter is always the filter 
        ' parameter, and it is set using an integer.
        '****************************************************

        ' Make sure we have fill parameters
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If

        fillDataParameters(0).Value = longPatientID

    End Sub

    ''' <summary>
    ''' Fills the typed dataset with every stage row of one patient and returns how many rows were
    ''' added to ptPatientStage.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientStageByPatientIDDataSet, ByVal longPatientID As Integer) As Integer Implements IvwPatientStageByPatientIDDataAdapter.Fill

        '****************************************************
        ' Start with initialization
        '****************************************************
        Initialize()

        '****************************************************
        ' First fills the referenced data set which will be
        ' used later to populate it with fetched data.
        '****************************************************
        Me.vwPatientStageByPatientIDSet = dataSet

        '****************************************************
        ' Here the values to be assigned to formal parameters
        ' are available.
        '****************************************************
        Me.SetFillParameters(longPatientID)
        ' This must come after Initialize, which zeroes AV8longPat. executePrivate binds this
        ' field, not the argument, as the query parameter.
        AV8longPat = longPatientID
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)

        '****************************************************
        ' Call to the procedure event
        '****************************************************
        Dim rowsBefore As Integer = dataSet.ptPatientStage.Rows.Count
        Try
            ' A maxRows of -1 selects the unpaged query. It also means the read loop's i <>
            ' maxRows test never stops it, so all matching rows are read.
            executePrivate(0, -1)
        Finally
            ' executePrivate already calls Cleanup on its normal path, so on success dsDefault is
            ' disposed twice. On an exception this call is the one that runs.
            Cleanup()
        End Try

        Return dataSet.ptPatientStage.Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Paged form of the fill above. The return value is the growth of the dataset's first table.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientStageByPatientIDDataSet, ByVal longPatientID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientStageByPatientIDDataAdapter.FillPage

        '****************************************************
        ' Start with initialization
        '****************************************************
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()

        '****************************************************
        ' First fills the referenced data set which will be
        ' used later to populate it with fetched data.
        '****************************************************
        Me.vwPatientStageByPatientIDSet = dataSet

        '****************************************************
        ' Here the values to be assigned to formal parameters
        ' are available.
        '****************************************************
        Me.SetFillParameters(longPatientID)
        AV8longPat = longPatientID
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)

        '****************************************************
        ' Call to the procedure event
        '****************************************************
        Try
            ' For example, startRow 20 and maxRows 10 ask for the 21st through 30th rows in
            ' orderString order.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    ''' <summary>
    ''' Unlike Fill, this does not call Initialize. The count therefore runs under whatever
    ''' Transaction already holds, without consulting the thread slot.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal longPatientID As Integer) As Integer Implements IvwPatientStageByPatientIDDataAdapter.GetRecordCount

        Try
            SetFillParameters(longPatientID)
            GetRecordCount = Me.GetInternalRecordCount(longPatientID)
        Finally
            Cleanup()
        End Try

    End Function

    ''' <summary>
    ''' Counts rows using the same joins, filter and patient condition as the row query, so the
    ''' count matches what an unpaged fill would return. Because the joins are INNER JOINs, stage
    ''' rows without a matching outcome or stage are neither counted nor fetched.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal longPatientID As Integer) As Integer

        Dim sWhere As String

        If Not (Me.daCurrentTransaction Is Nothing) Then
            connptPatientStageSelect1 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connptPatientStageSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' Unlike the row query, the count query uses the argument directly rather than AV8longPat.
        sWhere = " WHERE " + filterString + "  TM1.[PatientID] = @longPatientID"
        scmdbuf = "SELECT COUNT(*) FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" + sWhere + "  "
        cmptPatientStageSelect1 = connptPatientStageSelect1.GetCommand(scmdbuf, False)

        ' The parameter is added only when the command has none, so a command that already carries
        ' it does not get a second one. SetParameter then fills position 0.
        If cmptPatientStageSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", System.Data.DbType.Int32))
        End If
        cmptPatientStageSelect1.SetParameter(0, longPatientID)

        cmptPatientStageSelect1.ErrorMask = cmptPatientStageSelect1.ErrorMask Or ErrorMask.NoDataFound
        ptPatientStageSelect1 = cmptPatientStageSelect1.FetchData()
        ' A null COUNT result is treated as zero.
        If ptPatientStageSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptPatientStageSelect1.GetInt32(0)
        End If
        ' The reader and connection are closed here, before the row query builds its own command.
        ptPatientStageSelect1.Close()
        dsDefault.CloseConnection(connptPatientStageSelect1)

        Return m_RecordCount

    End Function


    ''' <summary>
    ''' Fills vwPatientStageByPatientID table.
    ''' </summary>
    ''' <param name="dataSet">Strong typed vwPatientStageByPatientIDDataSet.</param>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer

        ' Go strong typed
        Me.vwPatientStageByPatientIDSet = TryCast(dataSet, vwPatientStageByPatientIDDataSet)

        If Not Me.vwPatientStageByPatientIDSet Is Nothing Then

            ' Strong typed
            Return Fill(Me.vwPatientStageByPatientIDSet)

        Else

            ' Untyped
            Me.vwPatientStageByPatientIDSet = New vwPatientStageByPatientIDDataSet
            Dim rowsAdded As Integer = Fill(Me.vwPatientStageByPatientIDSet)
            dataSet.Merge(Me.vwPatientStageByPatientIDSet)
            Return rowsAdded

        End If
        
    End Function

    ''' <summary>
    ''' Explicit IDataAdapter.Fill implementation that routes every interface caller to the public
    ''' untyped Fill.
    ''' </summary>
    Private Function Fill2(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function

    ''' <summary>
    ''' Same routing for the adapter's own interface.
    ''' </summary>
    Private Function Fill3(ByVal dataSet As DataSet) As Integer Implements IvwPatientStageByPatientIDDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function

    ''' <summary>
    ''' Fills a page of records from vwPatientStageByPatientID table
    ''' </summary>
    ''' <param name="dataSet">The strongly typed dataset to fill with data.</param>
    ''' <param name="startRow">The index of the first row to select.</param>
    ''' <param name="maxRows">The maximum number of rows to retrieve.</param>
    Public Overridable Function FillPage(ByVal dataSet As DataSet, _
        ByVal startRow As Integer, ByVal maxRows As Integer) _
        As Integer Implements IvwPatientStageByPatientIDDataAdapter.FillPage

        ' Same typed and untyped split as Fill(DataSet). The untyped path returns the row count of
        ' the freshly filled typed set.
        Me.vwPatientStageByPatientIDSet = TryCast(dataSet, vwPatientStageByPatientIDDataSet)
        If Not Me.vwPatientStageByPatientIDSet Is Nothing Then

            ' Strong typed
            Return FillPage(Me.vwPatientStageByPatientIDSet, startRow, maxRows)

        Else

            ' Generic dataset. Go strong typed
            Me.vwPatientStageByPatientIDSet = New vwPatientStageByPatientIDDataSet
            FillPage(Me.vwPatientStageByPatientIDSet, startRow, maxRows)
            dataSet.Merge(Me.vwPatientStageByPatientIDSet)
            Return vwPatientStageByPatientIDSet.Tables(0).Rows.Count

        End If

    End Function

    ''' <summary>
    ''' Reads the patient ID back from the fill parameter, parsing its text as Int32. A missing
    ''' parameter array or value gives ArgumentException, and non-numeric text makes Int32.Parse
    ''' throw.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientStageByPatientIDDataSet) As Integer Implements IvwPatientStageByPatientIDDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Return Fill(dataSet, Int32.Parse(fillDataParameters(0).Value.ToString()))
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Paged counterpart of the overload above. It has the same requirement that the patient ID be
    ''' preset in the fill parameter.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientStageByPatientIDDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientStageByPatientIDDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Int32.Parse(fillDataParameters(0).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Builds one of three SELECT shapes, binds AV8longPat, and appends one row to ptPatientStage
    ''' per reader row. A negative maxRows gives the whole ordered result. A non-negative maxRows
    ''' with startRow 0 gives a TOP query. Otherwise a count is run first, then a nested NOT IN
    ''' query skips startRow rows.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim i As Integer
        Dim int1 As Integer

        '****************************************************
        ' Attach to existing connection of specified open
        ' transaction.
        '****************************************************
        If Not (Me.daCurrentTransaction Is Nothing) Then
            connptPatientStageSelect2 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connptPatientStageSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        ' The same WHERE text is reused inside every subquery of the paging statement, so the
        ' filter applies at each level.
        m_WhereString = " WHERE " + filterString + "  TM1.[PatientID] = @longPatientID"

        If (maxRows >= 0) Then

            If startRow = 0 Then

                ' With maxRows 0 this is SELECT TOP 0, and the read loop also stops at once
                ' because i equals maxRows.
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[PatientStageID], TM1.[PatientID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[StageID], T3.[StageDescription], TM1.[OutcomeID], T2.[OutcomeDescription], TM1.[PatientStageNote]" + " FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" + m_WhereString + "" + orderString + ""

            Else

                ' The WHERE string built above is never empty after trimming, so this always picks
                ' " AND " to attach the NOT IN condition to the existing WHERE clause.
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                int1 = Me.GetInternalRecordCount(AV8longPat)
                ' Clamps the page to the rows that exist. For example, with 25 matching rows,
                ' startRow 20 and maxRows 10: 25 >= 30 fails, 25 >= 20 holds, so 5. With only 15
                ' rows the result is 0, and the method returns before any row query.
                Me.m_TopRowCount = IIf(int1 >= startRow + maxRows, maxRows, IIf(int1 >= startRow, int1 - startRow, 0))
                If Me.m_TopRowCount = 0 Then
                    Exit Sub
                End If

                ' The innermost subquery takes the first startRow IDs in orderString order. The
                ' middle one takes the next maxRows IDs not among them. The outer query fetches
                ' those rows' columns in the same order. With startRow 20 and maxRows 10 this
                ' returns positions 21 to 30.
                scmdbuf = "SELECT TM1.[PatientStageID], TM1.[PatientID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[StageID], T3.[StageDescription], TM1.[OutcomeID], T2.[OutcomeDescription], TM1.[PatientStageNote]" + _
                    " FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" + _
                    " WHERE TM1.[PatientStageID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientStageID]  FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" + m_WhereString + "" + sWhereSep + "TM1.[PatientStageID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientStageID]  FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""

            End If

        Else

            ' Unpaged form: the same columns, joins and filter, with no TOP.
            scmdbuf = "SELECT TM1.[PatientStageID], TM1.[PatientID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[StageID], T3.[StageDescription], TM1.[OutcomeID], T2.[OutcomeDescription], TM1.[PatientStageNote] FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" + m_WhereString + "" + orderString + " "

        End If

        ' Command for the SQL chosen above. The parameter handling below mirrors the count query.
        cmptPatientStageSelect2 = connptPatientStageSelect2.GetCommand(scmdbuf, False)

        If cmptPatientStageSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", System.Data.DbType.Int32))
        End If
        cmptPatientStageSelect2.SetParameter(0, AV8longPat)
        cmptPatientStageSelect2.ErrorMask = cmptPatientStageSelect2.ErrorMask Or ErrorMask.NoDataFound
        ptPatientStageSelect2 = cmptPatientStageSelect2.FetchData()
        i = 0
        ' The loop stops when the reader is exhausted or maxRows rows have been added. In the
        ' paged shapes TOP already limits the rows, and in the unpaged shape maxRows is -1 so only
        ' exhaustion ends it.
        Do While (cmptPatientStageSelect2.HasMoreRows AndAlso i <> maxRows)
            ' Column positions 0 to 8 follow the SELECT list order. Each Get* call also sets the
            ' matching IsNull flag for the column.
            Me.m_PatientStageID = dsDefault.Db.GetInt64(ptPatientStageSelect2, 0, m__PatientStageIDIsNull)
            Me.m_PatientID = dsDefault.Db.GetInt64(ptPatientStageSelect2, 1, m__PatientIDIsNull)
            Me.m_PatientStageDate = dsDefault.Db.GetDateTime(ptPatientStageSelect2, 2, m__PatientStageDateIsNull)
            Me.m_PatientStageDueDate = dsDefault.Db.GetDateTime(ptPatientStageSelect2, 3, m__PatientStageDueDateIsNull)
            Me.m_StageID = dsDefault.Db.GetInt64(ptPatientStageSelect2, 4, m__StageIDIsNull)
            Me.m_StageDescription = dsDefault.Db.GetString(ptPatientStageSelect2, 5, m__StageDescriptionIsNull)
            Me.m_OutcomeID = dsDefault.Db.GetInt64(ptPatientStageSelect2, 6, m__OutcomeIDIsNull)
            Me.m_OutcomeDescription = dsDefault.Db.GetString(ptPatientStageSelect2, 7, m__OutcomeDescriptionIsNull)
            Me.m_PatientStageNote = dsDefault.Db.GetString(ptPatientStageSelect2, 8, m__PatientStageNoteIsNull)
            Me.m_OutcomeDescription = dsDefault.Db.GetString(ptPatientStageSelect2, 7, m__OutcomeDescriptionIsNull)
            Me.m_StageDescription = dsDefault.Db.GetString(ptPatientStageSelect2, 5, m__StageDescriptionIsNull)

            ' Each column gets DBNull when its flag is set, and otherwise the buffered value. IIf
            ' evaluates both branches, which is harmless here since both are plain values.
            Me.rowptPatientStage = Me.vwPatientStageByPatientIDSet.ptPatientStage.NewptPatientStageRow()
            Me.rowptPatientStage("PatientStageID") = IIf(m__PatientStageIDIsNull, System.Convert.DBNull, Me.m_PatientStageID)
            Me.rowptPatientStage("PatientID") = IIf(m__PatientIDIsNull, System.Convert.DBNull, Me.m_PatientID)
            Me.rowptPatientStage("PatientStageDate") = IIf(m__PatientStageDateIsNull, System.Convert.DBNull, Me.m_PatientStageDate)
            Me.rowptPatientStage("PatientStageDueDate") = IIf(m__PatientStageDueDateIsNull, System.Convert.DBNull, Me.m_PatientStageDueDate)
            Me.rowptPatientStage("StageID") = IIf(m__StageIDIsNull, System.Convert.DBNull, Me.m_StageID)
            Me.rowptPatientStage("StageDescription") = IIf(m__StageDescriptionIsNull, System.Convert.DBNull, Me.m_StageDescription)
            Me.rowptPatientStage("OutcomeID") = IIf(m__OutcomeIDIsNull, System.Convert.DBNull, Me.m_OutcomeID)
            Me.rowptPatientStage("OutcomeDescription") = IIf(m__OutcomeDescriptionIsNull, System.Convert.DBNull, Me.m_OutcomeDescription)
            Me.rowptPatientStage("PatientStageNote") = IIf(m__PatientStageNoteIsNull, System.Convert.DBNull, Me.m_PatientStageNote)

            ' Adds the row to the table and marks it Unchanged, so the dataset does not report
            ' fetched rows as pending additions.
            Me.AddRowPtpatientstage()
            i += 1
            ' Advancing the reader updates HasMoreRows, which is the loop's main exit condition.
            cmptPatientStageSelect2.HasMoreRows = ptPatientStageSelect2.Read()

        Loop ' Loop for next record
        ' Closes the reader, then the connection, then disposes the data store.
        ptPatientStageSelect2.Close()
        dsDefault.CloseConnection(connptPatientStageSelect2)
        Cleanup()

    End Sub

    ''' <summary>
    ''' Disposes the shared data store. Fill, FillPage and GetRecordCount all reach this in a
    ''' Finally block.
    ''' </summary>
    Protected Sub Cleanup()

        '****************************************************
        ' Terminate the connection
        '****************************************************
        dsDefault.Dispose()

    End Sub


    ''' <summary>
    ''' AcceptChanges runs after the add, so the new row's state is Unchanged rather than Added.
    ''' </summary>
    Private Sub AddRowPtpatientstage()

        '****************************************************
        ' Add the row to the data store.
        '****************************************************
        Me.vwPatientStageByPatientIDSet.ptPatientStage.AddptPatientStageRow(Me.rowptPatientStage)
        Me.rowptPatientStage.AcceptChanges()

    End Sub

    ''' <summary>
    ''' The getter returns the text as given. The setter also derives filterString through
    ''' QueryHelper, which is what the queries actually use.
    ''' </summary>
    Public Property Filter() As String Implements IvwPatientStageByPatientIDDataAdapter.Filter
        Get
            Return Me.filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' Default order: a single key, PatientStageID, not ascending, which GetOrderString renders as
    ''' DESC.
    ''' </summary>
    Private Sub Init_order_Ptpatientstage()
        Me.Order = New ArrayList
        Me.Order.Add(New OrderAttribute(Attribute.PatientStageID, False))
    End Sub
    ''' <summary>
    ''' Ordinals index attributeNames. Adding or reordering members requires the same change to that
    ''' array.
    ''' </summary>
    Public Enum Attribute
        PatientStageID
        PatientID
        PatientStageDate
        PatientStageDueDate
        StageID
        StageDescription
        OutcomeID
        OutcomeDescription
        PatientStageNote
    End Enum

    ''' <summary>
    ''' One ORDER BY key. The column text is looked up once in the constructor from the attribute's
    ''' ordinal.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        ''' <summary>
        ''' This overload defaults the direction to ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

    End Class


    ''' <summary>
    ''' Returns the aliased SQL column text for an attribute. For example, StageDescription gives
    ''' "T3.[StageDescription]" from the joined stage table.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    '****************************************************
    ' Internal functions to be used by the current program
    '****************************************************

    Private Sub Initialize()

        '****************************************************
        ' Initialize the variables to be used in the EXEC
        ' these variables can be reinitialized depending on the
        ' logic flow in the procedure.
        '****************************************************

        ' Resource manager for the application.
        resourceManager = Deklarit.Utils.ResourceManager.Instance

        ' Hashtable of table image ResourceManagers, indexed by table name.
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        ' Every per-call field is reset. Because this zeroes AV8longPat, the fill methods assign
        ' the patient ID only after calling Initialize.
        AV8longPat = 0
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__PatientStageIDIsNull = False
        m_PatientStageID = 0L
        m__PatientIDIsNull = False
        m_PatientID = 0L
        m__PatientStageDateIsNull = False
        m_PatientStageDate = Date.MinValue
        m__PatientStageDueDateIsNull = False
        m_PatientStageDueDate = Date.MinValue
        m__StageIDIsNull = False
        m_StageID = 0L
        m__StageDescriptionIsNull = False
        m_StageDescription = ""
        m__OutcomeIDIsNull = False
        m_OutcomeID = 0L
        m__OutcomeDescriptionIsNull = False
        m_OutcomeDescription = ""
        m__PatientStageNoteIsNull = False
        m_PatientStageNote = ""
        ' If no usable transaction was set, the one stored in the thread's named data slot is
        ' used. An empty slot leaves Transaction Nothing, and the queries then open their own
        ' read-only connection.
        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            Me.Transaction = CType(Threading.Thread.GetData( _
              Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
