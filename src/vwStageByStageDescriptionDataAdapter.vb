Option Strict Off
Option Explicit On 
Imports System
Imports System.Collections
Imports System.Data.Common
Imports System.Data
Imports System.Data.SqlTypes
Imports Deklarit.Data
Imports System.Resources
Imports System.Configuration
Imports System.Reflection
Imports System.Threading


''' <summary>
''' Read-only adapter for ptStage rows with StageIsActive = 1 and a StageDescription equal to the
''' given text. Update always throws InvalidOperationException.
''' </summary>
Public Class vwStageByStageDescriptionDataAdapter
    Implements IDataAdapter, IvwStageByStageDescriptionDataAdapter

    ' Instance Declarations
    Private vwStageByStageDescriptionSet As vwStageByStageDescriptionDataSet
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    ' The Fill-parameters
    Private fillDataParameters() As DbParameter

    ' Declarations of Staging Table for Fill
    Private rowptStage As vwStageByStageDescriptionDataSet.ptStageRow

    ' Declarations of Fill() variables.
    Private m_RecordCount As Integer            ' Holds record count of select
    Private m_TopRowCount As Integer            ' Holds top-range row count of select
    ''' <summary>
    ''' Per-row staging values. They are overwritten for every fetched row and reset by Initialize.
    ''' </summary>
    Private m_StageID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m__StageIDIsNull As Boolean
    Private m__StageIsActiveIsNull As Boolean
    Private m_StageIsActive As Boolean
    Private m__StageDescriptionIsNull As Boolean
    Private m_StageDescription As String

    'Declarations from Stage "Read Table ptStage"
    Dim AV8strStag As String


    ' Declarations of the database-connections and -commands
    Private dsDefault As DataStore = New DataStore(New SqlServerHandler() _
                            , "System.Data.SqlClient" _
                            , Configuration.ConnectionString _
                            , DeklaritTransaction.TransactionSlotName)
    Private resourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager

    Private connptStageSelect1 As ReadOnlyConnection
    Private cmptStageSelect1 As ReadOnlyCommand
    Private ptStageSelect1 As IDataReader

    Private connptStageSelect2 As ReadOnlyConnection
    Private cmptStageSelect2 As ReadOnlyCommand
    Private ptStageSelect2 As IDataReader

    'Public Enum of attribute names
    Public Enum Attribute
        StageID
    End Enum

    'Attribute names
    Private Shared attributeNames() As String = {"TM1.[StageID]"}

    ' Constructors
    '-------------
    Public Sub New()

        Init_order_Ptstage()
        ' Order is empty at this point, so both strings start as "".
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Property Order() As ArrayList
        Get
            Order = orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds an ORDER BY clause from Order. A list holding StageID ascending gives " ORDER BY
    ''' TM1.[StageID]", and with AscendingOrder False gives " ORDER BY  TM1.[StageID] DESC". An
    ''' empty list gives "". A Nothing list raises NullReferenceException. Each element must be an
    ''' OrderAttribute of this class.
    ''' TM1.[StageID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim strOrderString As String = ""
        Dim strConcat As String = ""
        Dim orderEl As OrderAttribute
        If (ListOrder.Count > 0) Then
            strConcat = " ORDER BY "
        End If

        For Each orderEl In ListOrder
            If orderEl.OrderAttributeAscending = AscendingOrder Then
                strOrderString = strOrderString + strConcat + " " + orderEl.OrderAttributeString
            Else
                strOrderString = strOrderString + strConcat + " " + orderEl.OrderAttributeString + " DESC"
            End If
            strConcat = ", "
        Next

        If Not strOrderString.Contains("TM1.[StageID]") Then strOrderString = strOrderString & If(strOrderString = "", " ORDER BY ", ", ") & "TM1.[StageID]"
        Return strOrderString
    End Function

    'This class is used to hold an attribute and its sorting order
    Public Class OrderAttribute
        Public Sub New(ByVal orderAttributeName As Attribute _
                       , ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' Looks up the column text by the enum's value, so each Attribute member needs an
            ' entry at the matching position in attributeNames, with StageID at 0.
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
    End Class


    '****************************************************
    '
    ' SECTION 1: Auto-generated IDataAdapter members...
    '
    '****************************************************

    ' * IDataAdapter Members (1 of 5)
    ' -------------------------------
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' Fixed value. The setter discards whatever is assigned.
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
            ' NOTHING HAPPENS HERE
        End Set
    End Property

    ' * IDataAdapter Members (2 of 5)
    ' -------------------------------
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' Fixed value. The setter discards whatever is assigned.
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
            ' NOTHING HAPPENS HERE
        End Set
    End Property

    ' * IDataAdapter Members (3 of 5)
    ' -------------------------------
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection is built on every call, so mappings added to it are not kept.
            Dim mappings As New DataTableMappingCollection()
            Return mappings
        End Get
    End Property

    ' * IDataAdapter Members (4 of 5)
    ' -------------------------------
    Public Overridable Function FillSchema(ByVal dataSet As DataSet _
                                           , ByVal schemaType As SchemaType) _
                                           As DataTable() Implements IDataAdapter.FillSchema
        ' Returns the tables already in the given data set and ignores schemaType. A data set
        ' without tables yields an empty array.
        Dim schemaTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(schemaTables, 0)
        Return schemaTables
    End Function

    ' * IDataAdapter Members (5 of 5)
    ' -------------------------------
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' THIS CANNOT BE USED:
        Throw New InvalidOperationException()
    End Function

    ' * Select command property to support IDataAdapter
    ' -------------------------------------------------
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters

        '******************************************************
        ' Note: this could be modified to accommodate different
        ' Data Providers (SQL Server / Oracle / etc)...
        '******************************************************

        If fillDataParameters Is Nothing Then
            ' Parameters are built through the SqlClient provider factory.
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            ' Set up array of parameters making up where clause:
            '---------------------------------------------------
            Dim whereClauseParm1 As DbParameter = factory.CreateParameter()
            whereClauseParm1.ParameterName = "strStageDescription"
            whereClauseParm1.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {whereClauseParm1}
        End If
        Return fillDataParameters

    End Function

    ' * Select method: 
    '----------------
    Private Sub SetFillParameters(ByVal strStageDescription As String)
        ' The parameter array is created on first use, and every call stores the given
        ' description in it, matching AV8strStag.
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strStageDescription
    End Sub

    ' * Select method to fill a Typed Data Set: 
    '  (used by both Selects and Updates)
    '-------------------------------------------
    Public Overridable Function Fill(ByVal dataSet As vwStageByStageDescriptionDataSet, ByVal strStageDescription As String) As Integer _
    Implements IvwStageByStageDescriptionDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()

        ' Re-direct to what Select to fill
        '---------------------------------
        vwStageByStageDescriptionSet = dataSet

        ' Set select parameters
        '----------------------
        SetFillParameters(strStageDescription)
        ' Must follow Initialize, which clears AV8strStag. This field, not the fill parameter, is
        ' what gets bound to @strStageDescription.
        AV8strStag = strStageDescription
        ' Re-direct to what Select to fill
        '---------------------------------
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            Me.executePrivate(0, -1)
        Finally
            ' Runs even when the query throws, disposing dsDefault.
            Cleanup()
        End Try

        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ' * Select method to fill a Typed Data Set: 
    '  (used by both Selects and Updates)
    '-------------------------------------------
    Public Overridable Function FillPage(ByVal dataSet As vwStageByStageDescriptionDataSet, ByVal strStageDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) _
    As Integer Implements IvwStageByStageDescriptionDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()

        ' Re-direct output to a different Dataset/table:
        '-----------------------------------------------
        vwStageByStageDescriptionSet = dataSet

        ' Set select parameters
        '----------------------
        SetFillParameters(strStageDescription)
        AV8strStag = strStageDescription

        ' Count where top row isn't applied.
        '-----------------------------------
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        ' Returns the number of page rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function
    ' * Method to get record count for Fill methods. does not create data stores
    '--------------------------------------------------------------------------------------
    Public Overloads Overridable Function GetRecordCount(ByVal strStageDescription As String) As Integer _
    Implements IvwStageByStageDescriptionDataAdapter.GetRecordCount

        Try
            SetFillParameters(strStageDescription)
            GetRecordCount = GetInternalRecordCount(strStageDescription)

        Finally
            Cleanup()
        End Try
    End Function
    Private Overloads Function GetInternalRecordCount _
    (ByVal strStageDescription As String) As Integer
        If Not (daCurrentTransaction Is Nothing) Then
            connptStageSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptStageSelect1 = dsDefault.GetReadOnlyConnection
        End If
        ' The count uses the active flag, the description and Filter. Order has no effect on it.
        Dim whereString As String = " WHERE " + Me.filterString + "  (TM1.[StageIsActive] = 1) AND (TM1.[StageDescription] = @strStageDescription)"
        scmdbuf = "SELECT COUNT(*) FROM [ptStage] TM1" _
           + whereString + "  "
        cmptStageSelect1 = connptStageSelect1.GetCommand(scmdbuf, False)
        If cmptStageSelect1.IDbCommand.Parameters.Count = 0 Then
            ' The parameter is added once per command, as a 50-character non-Unicode string whose
            ' name matches the placeholder in the SQL text.
            cmptStageSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStageDescription", DbType.AnsiString, 50))
        End If
        cmptStageSelect1.SetParameter(0, strStageDescription)
        cmptStageSelect1.ErrorMask = cmptStageSelect1.ErrorMask Or (DataStore.ErrorMaskNoFetchRows)
        ptStageSelect1 = cmptStageSelect1.FetchData

        ' A DBNull result is read as zero records.
        If ptStageSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptStageSelect1.GetInt32(0)
        End If

        ptStageSelect1.Close()
        dsDefault.CloseConnection(connptStageSelect1)
        Return m_RecordCount
    End Function

    ' * Other overloads to strongly-type the parameters
    '-------------------------------------------------
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwStageByStageDescriptionDataAdapter.Fill
        ' A typed set is filled directly. Any other DataSet is filled through a new typed set
        ' that is then merged into it.
        vwStageByStageDescriptionSet = TryCast(dataSet, vwStageByStageDescriptionDataSet)
        If (vwStageByStageDescriptionSet IsNot Nothing) Then
            Return Fill(vwStageByStageDescriptionSet)
        Else
            vwStageByStageDescriptionSet = New vwStageByStageDescriptionDataSet()
            Fill(vwStageByStageDescriptionSet)
            dataSet.Merge(vwStageByStageDescriptionSet)
            Return vwStageByStageDescriptionSet.Tables(0).Rows.Count
        End If
    End Function
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStageByStageDescriptionDataAdapter.FillPage
        vwStageByStageDescriptionSet = TryCast(dataSet, vwStageByStageDescriptionDataSet)
        If (vwStageByStageDescriptionSet IsNot Nothing) Then
            Return FillPage(vwStageByStageDescriptionSet, startRow, maxRows)
        Else
            vwStageByStageDescriptionSet = New vwStageByStageDescriptionDataSet()
            FillPage(vwStageByStageDescriptionSet, startRow, maxRows)
            dataSet.Merge(vwStageByStageDescriptionSet)
            Return vwStageByStageDescriptionSet.Tables(0).Rows.Count
        End If
    End Function
    Public Overridable Function Fill(ByVal dataSet As vwStageByStageDescriptionDataSet) As Integer Implements IvwStageByStageDescriptionDataAdapter.Fill
        ' We're using the parameters in the Command object (rather than passed in):
        '--------------------------------------------------------------------------
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing) Then
            ' Reuses the description stored in the first fill parameter.
            Fill(dataSet, fillDataParameters(0).Value.ToString)
            ' Initialization is handled by that overloaded method call
        Else
            ' No fill parameters exist yet, so there is no description to query with.
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    Public Overridable Function FillPage(ByVal dataSet As vwStageByStageDescriptionDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwStageByStageDescriptionDataAdapter.FillPage
        ' We're using the parameters in the Command object (rather than passed in):
        '--------------------------------------------------------------------------
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString, startRow, maxRows)
            ' Initialization is handled by that overloaded method call
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '*******************************************************
    '
    ' SECTION 2:
    ' SECOND FOR EACH SQL RECEIPT:
    '
    ' Populate Fill Method(s) for each SQL Statement in
    ' this Select Receipt...
    '
    '*******************************************************

    '*****************
    ' SQL Statement 1:
    '*****************
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim i As Integer
        Dim iTotal As Integer

        ' When a transaction is set, the read runs on that transaction's own connection and inside
        ' it.
        If Not (daCurrentTransaction Is Nothing) Then
            connptStageSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptStageSelect2 = dsDefault.GetReadOnlyConnection
        End If
        ' filterString goes verbatim between WHERE and the fixed conditions, so a non-empty filter
        ' must end in a connector for the SQL to parse. Before Filter is set it is Nothing and
        ' adds nothing.
        m_WhereString = " WHERE " + Me.filterString + "  (TM1.[StageIsActive] = 1) AND (TM1.[StageDescription] = @strStageDescription)"
        ' A negative maxRows means a full fetch. Fill passes -1.
        If maxRows >= 0 Then
            If (startRow = 0) Then
                ' Fetch top number of rows:
                '--------------------------------------------
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[StageID], TM1.[StageIsActive], TM1.[StageDescription] FROM [ptStage] TM1" _
                   + m_WhereString + "" + orderString + ""
            Else
                ' m_WhereString always begins with " WHERE " at this point, so this check never
                ' finds it empty and the separator is always " AND ".
                If m_WhereString.TrimEnd(" ") = "".TrimEnd(" ") Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The total comes from a separate COUNT query, inside the current transaction. That query
                ' applies the active flag, the description and Filter.
                iTotal = GetInternalRecordCount(AV8strStag)
                ' The number of rows that actually fall inside the page. With 25 matches, startRow
                ' 20 and maxRows 10, 25 >= 30 fails and 25 >= 20 holds, so 5 rows are fetched.
                ' With 15 matches and startRow 20 the result is 0.
                m_TopRowCount = IIf(iTotal >= startRow + maxRows, maxRows, IIf(iTotal >= startRow, iTotal - startRow, 0))
                ' If the page starts past the last match, no rows are fetched, no connection is
                ' closed here and the data set is left untouched.
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If

                ' The page query works in three levels that all use the same orderString. The
                ' innermost level takes the first startRow IDs. The middle level takes the next
                ' maxRows IDs that are not among those. The outer level reloads the full rows for
                ' those IDs and sorts them again. With startRow 20 and maxRows 10, rows 21 to 30
                ' of the ordered result come back.
                scmdbuf = "SELECT TM1.[StageID], TM1.[StageIsActive], TM1.[StageDescription] FROM [ptStage] TM1 WHERE TM1.[StageID] IN ( " _
                   + "SELECT TOP " & maxRows.ToString & " TM1.[StageID] " _
                   + " FROM [ptStage] TM1" _
                   + m_WhereString + "" _
                   + sWhereSep _
                   + "TM1.[StageID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[StageID] " _
                   + " FROM [ptStage] TM1" _
                   + m_WhereString + "" _
                   + orderString _
                   + ")" _
                   + orderString _
                   + ")" _
                   + orderString _
                   + ""
            End If
        Else
            ' Full Fetch without limitation.. Start-row and max-rows not applied:
            '--------------------------------------------------------------------
            scmdbuf = "SELECT TM1.[StageID], TM1.[StageIsActive], TM1.[StageDescription] FROM [ptStage] TM1" _
               + m_WhereString + "" + orderString + " "
        End If

        cmptStageSelect2 = connptStageSelect2.GetCommand(scmdbuf, False)

        If cmptStageSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptStageSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStageDescription", DbType.AnsiString, 50))
        End If
        cmptStageSelect2.SetParameter(0, AV8strStag)
        cmptStageSelect2.ErrorMask = cmptStageSelect2.ErrorMask Or (DataStore.ErrorMaskNoFetchRows)
        ptStageSelect2 = cmptStageSelect2.FetchData


        ' Fetch rows into the DAO and/or presentation layer:
        '---------------------------------------------------
        i = 0
        ' A full fetch passes -1, which i never equals, so the loop reads until HasMoreRows is
        ' false. A page stops after maxRows rows.
        While (cmptStageSelect2.HasMoreRows) AndAlso (i <> maxRows)
            m_StageID = dsDefault.Db.GetInt64(ptStageSelect2, 0, m__StageIDIsNull)
            m_StageIsActive = dsDefault.Db.GetBoolean(ptStageSelect2, 1, m__StageIsActiveIsNull)
            m_StageDescription = dsDefault.Db.GetString(ptStageSelect2, 2, m__StageDescriptionIsNull)
            rowptStage = vwStageByStageDescriptionSet.ptStage.NewptStageRow
            ' Only StageID is copied into the row, and it is stored as DBNull when the column was
            ' null. IIf evaluates both branches before choosing one.
            rowptStage("StageID") = IIf(Me.m__StageIDIsNull, Convert.DBNull, m_StageID)
            Me.AddRowPtstage()
            i = i + 1
            cmptStageSelect2.HasMoreRows = ptStageSelect2.Read
        End While

        ptStageSelect2.Close()
        dsDefault.CloseConnection(connptStageSelect2)
        Cleanup()

    End Sub

    '*******************************************************
    '
    ' SECTION 3: Fill call learning methods and properties:
    '
    '*******************************************************

    ' * Select Method to fill DataStore-database...:
    ' **********************************************
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowPtstage()
        vwStageByStageDescriptionSet.ptStage.AddptStageRow(rowptStage)
        ' Marks each loaded row Unchanged, so the data set does not report it as a pending insert.
        rowptStage.AcceptChanges()
    End Sub

    Public Property Filter() As String _
    Implements IvwStageByStageDescriptionDataAdapter.Filter
        Get
            Filter = filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptstage()
        Order = New ArrayList()
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    Private Sub Initialize()
        '----------------------------------
        ' Initialize Resource Managers used
        ' for loading localized column heads,
        ' and validation error-messages
        '----------------------------------
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

        ' Initialize Select Items & Variables:
        AV8strStag = ""
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__StageIDIsNull = False
        m_StageID = 0
        m__StageIsActiveIsNull = False
        m_StageIsActive = False
        m__StageDescriptionIsNull = False
        m_StageDescription = ""
        ' An explicitly set Transaction takes precedence. Otherwise the adapter picks up the
        ' transaction stored in the thread's named data slot, which may be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

End Class

' This class provides a forward-only cursor-based reader similar
' to e.g. ADO.NET SqlDataReader. The SqlDataReader cannot be used in
' stateless systems, however, since the connection must be open
' all the time when is is used. Clearly, this is in contradiction
' to the stateless concept where connections should be open 
' as briefly as possible.

' forward-only cursor-based reader
Public Class vwStageByStageDescriptionDataReader
    Implements IDisposable

    ' Instance Declarations
    '-----------------------
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    ' Declarations used during reads
    '--------------------------------
    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    ' Declarations of the database-connections and -commands
    '--------------------------------------------------------
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection

    Private cmptStageSelect3 As ReadWriteCommand
    Private ptStageSelect3 As IDataReader

    'Public Enum of attribute names
    '-------------------------------
    Public Enum Attribute
        StageID
    End Enum

    'Attribute names
    '----------------
    Private Shared attributeNames() As String = {"TM1.[StageID]"}

    ' Constructors
    '-------------
    Public Sub New()

        Init_order_Ptstage()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    ' Initialization of new DataStore
    '--------------------------------
    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        ' Initialize runs first. Then every Open gets a new DataStore, and Dispose later releases
        ' that store.
        Initialize()

        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString _
                                  , DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        ' Left True here and then set False by Open right after this call returns.
        m_Closed = True
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ' Open A DataReader
    '------------------
    Public Function Open(ByVal strStageDescription As String) As IDataReader
        ' Initialize DataStore
        '---------------------
        init_reader()
        m_Closed = False

        ' Attach Connection to current Transaction
        '-----------------------------------------
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Set up SQL command
        '-------------------
        m_WhereString = " WHERE " + Me.filterString + "  (TM1.[StageIsActive] = 1) AND (TM1.[StageDescription] = @strStageDescription)"
        ' The same filter rule applies here: filterString sits between WHERE and the fixed
        ' conditions. This query has no row limit.
        scmdbuf = "SELECT TM1.[StageID], TM1.[StageIsActive], TM1.[StageDescription] FROM [ptStage] TM1" _
                 + m_WhereString + " " + orderString + "  "

        ' Parse new Command:
        '-------------------
        cmptStageSelect3 = connDefault.GetCommand(scmdbuf, False)

        ' Set parameter(s) and error-mask (if any) and Fetch:
        '----------------------------------------------------
        If cmptStageSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptStageSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStageDescription", DbType.AnsiString, 50))
        End If
        cmptStageSelect3.SetParameter(0, strStageDescription)
        cmptStageSelect3.ErrorMask = cmptStageSelect3.ErrorMask Or (DataStore.ErrorMaskNoFetchRows)
        ' Inside a transaction the behavior is Default, so closing the reader leaves the
        ' transaction's connection open.
        ptStageSelect3 = cmptStageSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        ' Closing only the returned reader does not release connDefault or dsDefault. Those are
        ' released by this object's Dispose or Close.
        Return ptStageSelect3
    End Function

    ' Implementation of IDisposable.Dispose: closes cursor and connection
    ' when we're done with the reader, mark the reader as disposed
    '-------------------------------------------------------------------
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' The flag is set before closing, so a second call, such as Close followed by Dispose,
        ' does nothing.
        If Not m_Disposed Then
            m_Disposed = True
            Try
                ' Before any Open the reader, connection and data store are Nothing, and are skipped.
                If Not ptStageSelect3 Is Nothing Then ptStageSelect3.Close()
            Finally
                ' The nested Finally blocks close the connection and dispose the store even if
                ' closing the reader throws.
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub
    Public Sub Close()
        Dispose()
    End Sub

    Public Property Order() As ArrayList
        Get
            Order = orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim strOrderString As String = ""
        Dim strConcat As String = ""
        Dim orderEl As OrderAttribute
        If (ListOrder.Count > 0) Then
            strConcat = " ORDER BY "
        End If

        For Each orderEl In ListOrder
            If orderEl.OrderAttributeAscending = AscendingOrder Then
                strOrderString = strOrderString + strConcat + " " + orderEl.OrderAttributeString
            Else
                strOrderString = strOrderString + strConcat + " " + orderEl.OrderAttributeString + " DESC"
            End If
            strConcat = ", "
        Next

        Return strOrderString
    End Function

    Public Property Filter() As String
        Get
            Filter = filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    '*******************************************************
    '
    ' SECTION 3: Generic Learning methods and properties:
    '
    '*******************************************************

    Private Sub Init_order_Ptstage()
        Order = New ArrayList()
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    ' * Cleaup method:
    ' **************
    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub
    '*****************************************
    '
    ' This method initializes declared object.
    '
    '*****************************************
    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False

        ' Initialize Select Items & Variables:
        scmdbuf = ""
        m_WhereString = ""
        ' As in the adapter, an explicit Transaction wins over the one in the thread's named data
        ' slot.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

    'This class is used to hold an attribute and its sorting order
    Public Class OrderAttribute
        Public Sub New(ByVal orderAttributeName As Attribute _
                       , ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
    End Class

End Class
