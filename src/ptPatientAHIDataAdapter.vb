' Moves rows of the ptPatientAHI table between SQL Server and a typed ptPatientAHIDataSet, through
' IDataAdapter and a typed interface offering loads by key, by patient and by page, row counts,
' and write-back of changes. Each fill, count and update path first calls InitializeMembers to
' build a fresh DataStore and ends in Cleanup to dispose it. The current row, reader, command and
' mode fields are instance state that lives for one call, so one instance must not serve two calls
' at once. Reads run Load* → Scan* → ScanLoad/LoadData, filling one current row object from the
' reader and then adding it to the table. Writes walk the changed rows inside one transaction,
' check each against a locked re-read, run the INSERT, UPDATE or DELETE, and raise Updating before
' and Updated after each statement.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Threading
Imports System.Runtime.Serialization
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Implements both the general IDataAdapter contract and the typed IptPatientAHIDataAdapter
''' contract, so most Fill overloads serve both interfaces.
''' </summary>
Public Class ptPatientAHIDataAdapter
    Implements IDataAdapter, IptPatientAHIDataAdapter

#Region "Events"

    ''' <summary>
    ''' Handler shape shared by both events: the sender is this adapter and the arguments carry the
    ''' row being written plus its statement type.
    ''' </summary>
    Public Delegate Sub ptPatientAHIUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientAHIEventArgs)

    ''' <summary>
    ''' Raised after each INSERT, UPDATE or DELETE statement has run, inside the still-open
    ''' transaction, so a later failure can still roll that statement back.
    ''' </summary>
    Public Event ptPatientAHIUpdated As ptPatientAHIUpdateEventHandler
    ''' <summary>
    ''' Raised before each write statement runs and after the concurrency check has passed, from
    ''' AfterConfirmPtpatientahi.
    ''' </summary>
    Public Event ptPatientAHIUpdating As ptPatientAHIUpdateEventHandler

    Private Sub OnptPatientAHIUpdated(ByVal e As ptPatientAHIEventArgs)
        RaiseEvent ptPatientAHIUpdated(Me, e)
    End Sub

    Private Sub OnptPatientAHIUpdating(ByVal e As ptPatientAHIEventArgs)
        RaiseEvent ptPatientAHIUpdating(Me, e)
    End Sub

#End Region

#Region "Member variables"


    ''' <summary>
    ''' Target dataset for the current call; each public method reassigns it to the caller's dataset
    ''' after InitializeMembers has replaced it with an empty one.
    ''' </summary>
    Private ptPatientAHISet As ptPatientAHIDataSet
    ''' <summary>
    ''' Transaction from the caller or from the thread data slot; Update opens its read-write
    ''' connection with it, so writes join that transaction when one is set.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction


    ''' <summary>
    ''' Working row shared by the read and write steps: during reads it first holds the search key,
    ''' then the values of the reader's current record; during Update it is the row being written.
    ''' </summary>
    Private rowptPatientAHI As ptPatientAHIDataSet.ptPatientAHIRow
    ''' <summary>
    ''' Created lazily by GetFillParameters; when its first value is set, Fill(ptPatientAHIDataSet)
    ''' loads that one key instead of every row.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    ''' <summary>
    ''' Column list for all scan queries; ScanLoadPtpatientahi reads the reader by ordinals 0 to 3,
    ''' so this order must match those reads.
    ''' </summary>
    Private ReadOnly m_SelectString33 As String = _
"TM1.[PatientAHIID], TM1.[AHI], TM1.[PatientAHIDate], TM1.[PatientID]"

    ''' <summary>
    ''' Found flag, 1 or 0, set by the scan and key-lookup steps; FillByPatientAHIID turns it into
    ''' its Boolean result.
    ''' </summary>
    Private RcdFound33 As Short
    Private IsModified As Short
    ''' <summary>
    ''' Last count read by the COUNT(*) helpers, which also return it.
    ''' </summary>
    Private recordCount As Integer
    ''' <summary>
    ''' Rows left in the requested page, derived from the total count; a zero ends a paged scan
    ''' before any query runs.
    ''' </summary>
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' SQL text built by the scan methods and then handed to the command.
    ''' </summary>
    Private scmdbuf As String
    ''' <summary>
    ''' Filter clause of the current scan, empty for the unfiltered scan; the paged query repeats it
    ''' in both nested subqueries.
    ''' </summary>
    Private m_WhereString As String
    ''' <summary>
    ''' Joins the NOT IN clause of a paged query to the filter: " AND " when a filter exists, "
    ''' WHERE " when it is empty.
    ''' </summary>
    Private sWhereSep As String
    ''' <summary>
    ''' True while the row being written is a deleted row; Update uses it to choose Delete over
    ''' UpdatePtpatientahi.
    ''' </summary>
    Private _Gxremove As Boolean
    ''' <summary>
    ''' Connection factory built afresh by InitializeMembers and disposed by Cleanup, so it is valid
    ''' only between those two calls.
    ''' </summary>
    Private dsDefault As DataStore
    Private m_resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    ''' <summary>
    ''' Connection, command and reader for the COUNT by patient query; they are opened and closed
    ''' within GetInternalRecordCountByPatientID.
    ''' </summary>
    Private connptPatientAHISelect1 As ReadOnlyConnection
    Private cmptPatientAHISelect1 As ReadOnlyCommand
    Private ptPatientAHISelect1 As IDataReader
    ''' <summary>
    ''' Connection, command and reader for the unfiltered COUNT query, opened and closed within
    ''' GetInternalRecordCount.
    ''' </summary>
    Private connptPatientAHISelect2 As ReadOnlyConnection
    Private cmptPatientAHISelect2 As ReadOnlyCommand
    Private ptPatientAHISelect2 As IDataReader
    ''' <summary>
    ''' Read-write connection that Update opens with the current transaction; all write and locking
    ''' commands run on it.
    ''' </summary>
    Private connDefault As ReadWriteConnection
    ''' <summary>
    ''' Connection, command and reader of the running scan; they stay open across ScanStart/ScanBy*,
    ''' ScanNext and ScanLoad until ScanEndPtpatientahi closes them.
    ''' </summary>
    Private connptPatientAHISelect5 As ReadOnlyConnection
    Private cmptPatientAHISelect5 As ReadOnlyCommand
    Private ptPatientAHISelect5 As IDataReader
    ''' <summary>
    ''' Statement type of the row being processed; it is passed to the Updating event and tells the
    ''' concurrency check to skip inserts.
    ''' </summary>
    Private Gx_mode As StatementType
    ''' <summary>
    ''' Holds Gx_mode while it is temporarily changed, so the previous value can be put back.
    ''' </summary>
    Private sMode33 As StatementType
    ''' <summary>
    ''' Snapshot of the row's values before editing, taken by ReadRowPtpatientahi; the concurrency
    ''' check compares the database row against these.
    ''' </summary>
    Private m__AHIOriginal As Object
    Private m__PatientAHIDateOriginal As Object
    Private m__PatientIDOriginal As Object

#End Region

#Region "Data Events"
    ''' <summary>
    ''' Event data for the Updating and Updated events; for a delete the row is the copy rebuilt
    ''' from the original values.
    ''' </summary>
    Public Class ptPatientAHIEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType

        Private m_dataRow As ptPatientAHIDataSet.ptPatientAHIRow

        Public Sub New(ByVal row As ptPatientAHIDataSet.ptPatientAHIRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property
        ''' <summary>
        ''' The row is settable, so a handler can replace the object carried by the event arguments.
        ''' </summary>
        Public Property Row() As ptPatientAHIDataSet.ptPatientAHIRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal Value As ptPatientAHIDataSet.ptPatientAHIRow)

                m_dataRow = Value

            End Set
        End Property
    End Class
#End Region

#Region "Exceptions"

    ''' <summary>
    ''' Raised when a lookup by PatientAHIID finds no row; the serialization constructor lets the
    ''' [Serializable] type be rebuilt when deserialized.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientAHINotFoundException
        Inherits Deklarit.DataNotFoundException

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised by CheckIntegrityErrorsPtpatientahi when the PatientID being written has no matching
    ''' row in ptPatient.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientForeignKeyNotFoundException
        Inherits Deklarit.ForeignKeyNotFoundException

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised by CheckIntegrityErrorsPtpatientahi when the database reported a foreign-key error
    ''' even though the referenced ptPatient row exists.
    ''' </summary>
    <Serializable()> _
    Public Class ForeignKeyNotFoundException
        Inherits Deklarit.ForeignKeyNotFoundException

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when the locking re-read in the concurrency check reports that the row is locked.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientAHIDataLockedException
        Inherits Deklarit.DataLockedException

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when the row is gone from the database or its AHI, date or PatientID no longer match
    ''' the values captured when the row was read.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientAHIDataChangedException
        Inherits Deklarit.DataChangedException

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

#Region "Contructor"
    ''' <summary>
    ''' Creates no connection; every operation builds its own DataStore through InitializeMembers.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "IDataAdapter Implementation"

    '========================================================================
    ' InitializeMembers
    '
    Private Sub InitializeMembers()
        ' Initialize runs before the DataStore is built, so the transaction taken from the thread
        ' slot is set by the time Update asks for its read-write connection.
        ptPatientAHISet = New ptPatientAHIDataSet
        Initialize()
        ' The SQL Server handler, the SqlClient provider name and the configured connection string
        ' fix this adapter to SQL Server; the slot name lets the store find an ambient
        ' transaction.
        dsDefault = New DataStore(New SqlServerHandler, _
                                   "System.Data.SqlClient", _
                                   Configuration.ConnectionString, _
                                   DeklaritTransaction.TransactionSlotName)
    End Sub

    '========================================================================
    ' Get or Set the current transaction for the descendent Data Sources.
    '
    Public Property Transaction() As IDbTransaction
        Get
            ' Initialize overwrites this with the thread-slot transaction whenever it is unset or
            ' has no connection, so a value set here counts only while it still has a connection.
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    '========================================================================
    ' IDataAdapter.MissingMappingAction Property
    '
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' Fixed value; the setter discards any assignment.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    '========================================================================
    ' IDataAdapter.MissingSchemaAction Property
    '
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' Fixed value; the setter discards any assignment.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    '========================================================================
    ' IDataAdapter.TableMappings Property
    '
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection on every read, so mappings added to it are not kept and play
            ' no part in filling.
            Return New DataTableMappingCollection
        End Get
    End Property


    '========================================================================
    ' IDataAdapter.FillSchema Method
    '
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, _
                                           ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' Reads no schema from the database: the dataset's existing tables are copied into an
        ' array sized Count - 1 as upper bound, so a dataset with no tables yields an empty array.
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable

        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

#End Region

#Region "Read Methods"

    '========================================================================
    ' Fill Method
    ' Handles:
    '         Fill(DataSet) 
    '         Fill(DataSet, DataRow)
    '
    Public Overridable Overloads Function Fill( _
                         ByVal dataSet As ptPatientAHIDataSet, _
                         ByVal dataRecord As IDataRecord) As Integer
        ' Only the PatientAHIID field of the record is used; CLng converts it, and a DBNull value
        ' makes the conversion throw.
        Return Fill(dataSet, CLng(dataRecord("PatientAHIID")))
    End Function

    Public Overridable Overloads Function Fill( _
                         ByVal dataSet As ptPatientAHIDataSet, _
                         ByVal dataRecord As DataRow) As Integer
        Return Fill(dataSet, CLng(dataRecord("PatientAHIID")))
    End Function

    ''' <summary>
    ''' Adds the row with the given key or throws ptPatientAHINotFoundException; returns how many
    ''' rows the table gained, e.g. 3 before and 4 after gives 1.
    ''' </summary>
    Public Overridable Overloads Function Fill( _
                         ByVal dataSet As ptPatientAHIDataSet, _
                         ByVal patientAHIID As Int64) As Integer Implements IptPatientAHIDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not FillByPatientAHIID(dataSet, patientAHIID) Then
            Throw New ptPatientAHINotFoundException( _
                  String.Format(CultureInfo.InvariantCulture, _
                                m_resourceManager.GetString("inex"), _
                                resourceManagerTables.GetString("ptPatientAHI")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientAHIDataSet) As Integer Implements IptPatientAHIDataAdapter.Fill
        ' Once GetFillParameters has been called, Fill loads only the record whose key is in
        ' parameter 0, when that value is set. Otherwise, all rows load.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' The value is parsed from its string form, so any value whose text is a whole number
        ' works, e.g. 42 gives the key 42.
        If (fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing) Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                ' LoadChildPtpatientahi with 0 and -1 means no page limit, so every row of the
                ' table is read.
                InitializeMembers()
                Me.ptPatientAHISet = dataSet
                LoadChildPtpatientahi(0, -1)
                dataSet.AcceptChanges()
            Finally
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '========================================================================
    ' FillByPatientAHIID Method
    '
    Public Overridable Overloads Function FillByPatientAHIID(ByVal dataSet As ptPatientAHIDataSet, _
                                   ByVal patientAHIID As Int64) As Boolean Implements IptPatientAHIDataAdapter.FillByPatientAHIID
        ' InitializeMembers replaces ptPatientAHISet, so the caller's dataset must be assigned
        ' after it, not before.
        InitializeMembers()
        Me.ptPatientAHISet = dataSet
        ' The new detached row carries the search key for the scan; ScanLoad then overwrites it
        ' with the database values and LoadRow adds this same object to the table.
        rowptPatientAHI = Me.ptPatientAHISet.ptPatientAHI.NewptPatientAHIRow
        rowptPatientAHI.PatientAHIID = patientAHIID

        Try
            LoadByPatientAHIID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try


        ' RcdFound33 is 1 when the scan loaded at least one row and 0 when the key matched
        ' nothing.
        If (RcdFound33 = 0) Then
            Return (False)
        End If
        Return (True)

    End Function

    '========================================================================
    ' FillByPatientID Method
    '
    Public Overridable Overloads Function FillByPatientID(ByVal dataSet As ptPatientAHIDataSet, _
             ByVal patientID As Int64) As Integer Implements IptPatientAHIDataAdapter.FillByPatientID
        ' Loads every row for the patient; the key sits in a detached row because the scan reads
        ' its parameter from rowptPatientAHI.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        Me.ptPatientAHISet = dataSet
        rowptPatientAHI = Me.ptPatientAHISet.ptPatientAHI.NewptPatientAHIRow
        rowptPatientAHI.PatientID = patientID
        Try
            LoadByPatientID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    '========================================================================
    ' FillPageByPatientID Method
    '
    Public Overridable Overloads Function FillPageByPatientID(ByVal dataSet As ptPatientAHIDataSet, _
        ByVal patientID As Int64, ByVal startRow As Int32, ByVal maxRows As Int32) _
        As Integer Implements IptPatientAHIDataAdapter.FillPageByPatientID
        ' Same as FillByPatientID but passes the page bounds, e.g. startRow 20 and maxRows 10 ask
        ' for the 21st to 30th rows in PatientAHIID order.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        Me.ptPatientAHISet = dataSet
        rowptPatientAHI = Me.ptPatientAHISet.ptPatientAHI.NewptPatientAHIRow
        rowptPatientAHI.PatientID = patientID
        Try
            LoadByPatientID(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Returns the number of rows for the patient; Cleanup runs even when the query throws.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCountByPatientID(ByVal patientID As Int64) As Int32 Implements IptPatientAHIDataAdapter.GetRecordCountByPatientID

        Dim Count As Int32

        Try
            InitializeMembers()
            Count = GetInternalRecordCountByPatientID(patientID)
        Finally
            Cleanup()
        End Try
        Return Count
    End Function

    ''' <summary>
    ''' Reads COUNT(*) for one patient under NOLOCK, so rows from uncommitted transactions may be
    ''' counted; a null result is treated as 0.
    ''' </summary>
    Private Function GetInternalRecordCountByPatientID(ByVal patientID As Int64) As Int32
        connptPatientAHISelect1 = dsDefault.GetReadOnlyConnection
        cmptPatientAHISelect1 = connptPatientAHISelect1.GetCommand( _
                                    "SELECT COUNT(*) " & _
                                    "FROM [ptPatientAHI] WITH (NOLOCK) " & _
                                    "WHERE [PatientID] = @PatientID " _
                                     , False)
        ' The parameter is added only when the command has none yet, so a command handed back with
        ' its parameter already present is not given a second one.
        If (cmptPatientAHISelect1.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHISelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmptPatientAHISelect1.SetParameter(0, patientID)
        ptPatientAHISelect1 = cmptPatientAHISelect1.FetchData
        If (ptPatientAHISelect1.IsDBNull(0)) Then
            recordCount = 0
        Else
            recordCount = ptPatientAHISelect1.GetInt32(0)
        End If
        ptPatientAHISelect1.Close()
        dsDefault.CloseConnection(connptPatientAHISelect1)

        Return recordCount
    End Function

    ''' <summary>
    ''' The Integer returned on the merge path is the row count of the temporary dataset, not the
    ''' number of rows the merge added to the caller's dataset.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IptPatientAHIDataAdapter.Fill
        ' A ptPatientAHIDataSet is filled directly. Any other DataSet type gets the rows
        ' through a merge.
        ptPatientAHISet = TryCast(dataSet, ptPatientAHIDataSet)
        If (ptPatientAHISet IsNot Nothing) Then
            Return (Fill(ptPatientAHISet))
        End If

        ptPatientAHISet = New ptPatientAHIDataSet
        Fill(ptPatientAHISet)

        dataSet.Merge(ptPatientAHISet)
        Return ptPatientAHISet.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Pages over the whole table ordered by PatientAHIID; a negative maxRows loads every row and
    ''' ignores startRow.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As ptPatientAHIDataSet, _
                                  ByVal startRow As Int32, ByVal maxRows As Int32) As Integer Implements IptPatientAHIDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        InitializeMembers()
        Me.ptPatientAHISet = dataSet
        Try
            LoadChildPtpatientahi(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts every row of the table; Cleanup runs even if the query throws.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCount() As Int32 Implements IptPatientAHIDataAdapter.GetRecordCount
        Dim Count As Int32

        Try
            InitializeMembers()
            Count = GetInternalRecordCount()

        Finally
            Cleanup()
        End Try

        Return Count

    End Function

    ''' <summary>
    ''' Unfiltered COUNT(*) under NOLOCK; the paged scans also call it to size the last page.
    ''' </summary>
    Private Function GetInternalRecordCount() As Int32
        connptPatientAHISelect2 = dsDefault.GetReadOnlyConnection
        cmptPatientAHISelect2 = connptPatientAHISelect2.GetCommand( _
                                    "SELECT COUNT(*) " & _
                                    "FROM [ptPatientAHI] WITH (NOLOCK) " _
                                     , False)
        ptPatientAHISelect2 = cmptPatientAHISelect2.FetchData
        If (ptPatientAHISelect2.IsDBNull(0)) Then
            recordCount = 0
        Else
            recordCount = ptPatientAHISelect2.GetInt32(0)
        End If
        ptPatientAHISelect2.Close()
        dsDefault.CloseConnection(connptPatientAHISelect2)

        Return recordCount
    End Function

    ''' <summary>
    ''' Builds the parameter once with a SqlClient provider factory and returns the same array
    ''' afterwards, so a value set by the caller stays until it is changed.
    ''' </summary>
    Public Overridable Overloads Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim providerFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")


            Dim parameter0 As DbParameter = providerFactory.CreateParameter
            parameter0.ParameterName = "PatientAHIID"
            parameter0.DbType = DbType.Int64
            fillDataParameters = New DbParameter() {parameter0}
        End If
        Return fillDataParameters
    End Function

#End Region

#Region "Write Methods"

    '========================================================================
    ' Update Method
    '
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IptPatientAHIDataAdapter.Update

        ' InitializeMembers must come first, because it builds the DataStore that provides the
        ' read-write connection.
        Dim row As ptPatientAHIDataSet.ptPatientAHIRow

        InitializeMembers()
        Me.ptPatientAHISet = TryCast(dataSet, ptPatientAHIDataSet)
        ' The connection is opened before the null check, so the null-dataset branch also runs
        ' Cleanup to dispose the store.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)


        If (Not Me.ptPatientAHISet Is Nothing) Then

            Try

                connDefault.BeginTransaction()

                ' Each changed row passes through ReadRowPtpatientahi first, which sets Gx_mode,
                ' the original-value snapshot and the delete flag that the branch below and the
                ' write methods rely on.
                For Each row In ptPatientAHISet.ptPatientAHI

                    Me.rowptPatientAHI = row

                    ' Record content changed?
                    If (Helpers.IsRowChanged(Me.rowptPatientAHI)) Then
                        ReadRowPtpatientahi()
                        If (Me.rowptPatientAHI.RowState = DataRowState.Added) Then
                            ' New record was added.
                            InsertPtpatientahi()
                        ElseIf (Me._Gxremove) Then
                            ' Record was marked for deletion.
                            Delete()
                        Else
                            ' Updated record.
                            UpdatePtpatientahi()
                        End If
                    End If

                Next

                ' This runs only after every row and the commit have succeeded. On failure it
                ' is skipped, and the DataSet keeps its row states.
                connDefault.Commit()
                ' AcceptChanges turns the Added and Modified rows into Unchanged and removes the
                ' rows marked Deleted from the table.
                dataSet.AcceptChanges()
            Catch ex As Exception
                ' Any failure from any row undoes every statement of this Update, because all of
                ' them ran in the one transaction begun above.
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try

        Else
            Cleanup()
            Throw New ArgumentException(m_resourceManager.GetString("nulldset"))
        End If


        ' Returns 0 whatever the number of rows written.
        Return (0)

    End Function

#End Region

#Region "Load Methods"

    '========================================================================
    ' LoadRowPtpatientahi
    '
    Private Sub LoadRowPtpatientahi()

        ' Adds the current row object to the table; the caller must then create a fresh row before
        ' the reader moves on, or the next record would overwrite a row already in the table.
        AddRowPtpatientahi()

    End Sub

    '========================================================================
    ' ReadRowPtpatientahi
    '
    Private Sub ReadRowPtpatientahi()

        ' Gx_mode follows the row state and drives the concurrency check and the Updating event.
        Gx_mode = Mode.FromRowState(Me.rowptPatientAHI.RowState)
        If (Not Me.rowptPatientAHI.RowState = DataRowState.Deleted) Then
            ' Skipped for deleted rows, because ADO.NET throws when the current values of a
            ' deleted row are read; the date is passed through DateTimeUtil.ResetTimeObject before
            ' it is written.
            Me.rowptPatientAHI.Item("PatientAHIDate") = DateTimeUtil.ResetTimeObject(Me.rowptPatientAHI.Item("PatientAHIDate"))
        End If

        ' For existing rows the Original version is captured, since it is what was read from the
        ' database; added rows have no Original version, so their current values are taken
        ' instead.
        If (Not Me.rowptPatientAHI.RowState = DataRowState.Added) Then
            Me.m__AHIOriginal = Me.rowptPatientAHI("AHI", DataRowVersion.Original)
            Me.m__PatientAHIDateOriginal = Me.rowptPatientAHI("PatientAHIDate", DataRowVersion.Original)
            Me.m__PatientIDOriginal = Me.rowptPatientAHI("PatientID", DataRowVersion.Original)

        Else
            Me.m__AHIOriginal = Me.rowptPatientAHI.Item("AHI")
            Me.m__PatientAHIDateOriginal = Me.rowptPatientAHI.Item("PatientAHIDate")
            Me.m__PatientIDOriginal = Me.rowptPatientAHI.Item("PatientID")

        End If

        Me._Gxremove = CBool(Me.rowptPatientAHI.RowState = DataRowState.Deleted)
        If (Me._Gxremove) Then
            ' A deleted row's current values cannot be read, so later steps work on a copy built
            ' from the original values; Delete and the events then see that copy instead of the
            ' table's row.
            rowptPatientAHI = CType(DataSetUtil.CloneOriginalDataRow(rowptPatientAHI), ptPatientAHIDataSet.ptPatientAHIRow)
        End If
    End Sub

    '========================================================================
    ' CheckIntegrityErrorsPtpatientahi
    '
    Private Sub CheckIntegrityErrorsPtpatientahi()

        ' Called only after the database reported a foreign-key error; it tells the two causes
        ' apart by looking for the parent ptPatient row, and it ends by throwing in either case.
        Dim cmptPatientAHISelect3 As ReadOnlyCommand
        Dim connptPatientAHISelect3 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        cmptPatientAHISelect3 = connptPatientAHISelect3.GetCommand( _
                         "SELECT [PatientID] FROM [ptPatient] WITH (NOLOCK) " & _
                         "WHERE [PatientID] = @PatientID " _
                          , False)
        Dim ptPatientAHISelect3 As IDataReader
        If (cmptPatientAHISelect3.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHISelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmptPatientAHISelect3.SetParameter(0, Me.rowptPatientAHI("PatientID"))
        ptPatientAHISelect3 = cmptPatientAHISelect3.FetchData

        ' No row means the PatientID being written has no parent in ptPatient.
        If (Not cmptPatientAHISelect3.HasMoreRows) Then
            ptPatientAHISelect3.Close()
            dsDefault.CloseConnection(connptPatientAHISelect3)
            Throw New ptPatientForeignKeyNotFoundException( _
                  String.Format(CultureInfo.InvariantCulture, _
                                m_resourceManager.GetString("inex"), _
                                resourceManagerTables.GetString("ptPatient")))
        End If
        ptPatientAHISelect3.Close()
        dsDefault.CloseConnection(connptPatientAHISelect3)
        ' The parent exists, so the error came from another constraint and is reported with the
        ' general referential-integrity message.
        Throw New ForeignKeyNotFoundException( _
              m_resourceManager.GetString("refinterror"))

    End Sub

#End Region

#Region "GetByPrimaryKey Method"

    '========================================================================
    ' GetByPrimaryKey Method
    '
    Private Sub GetByPrimaryKey()

        ' Looks one row up by the key held in rowptPatientAHI, copies its four columns into that
        ' row and sets RcdFound33 to 1, or to 0 when no row matches.
        Dim cmptPatientAHISelect4 As ReadOnlyCommand
        Dim connptPatientAHISelect4 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        cmptPatientAHISelect4 = connptPatientAHISelect4.GetCommand( _
                             "SELECT [PatientAHIID], [AHI], [PatientAHIDate], [PatientID] " & _
                             "FROM [ptPatientAHI] WITH (NOLOCK) " & _
                             "WHERE [PatientAHIID] = @PatientAHIID " _
                              , False)
        Dim ptPatientAHISelect4 As IDataReader
        If (cmptPatientAHISelect4.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHISelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIID", DbType.Int64))
        End If
        cmptPatientAHISelect4.SetParameter(0, Me.rowptPatientAHI("PatientAHIID"))
        ptPatientAHISelect4 = cmptPatientAHISelect4.FetchData
        If (cmptPatientAHISelect4.HasMoreRows) Then
            RcdFound33 = 1
            Me.rowptPatientAHI.Item("PatientAHIID") = dsDefault.Db.GetInt64(ptPatientAHISelect4, 0)
            Me.rowptPatientAHI.Item("AHI") = dsDefault.Db.GetDecimal(ptPatientAHISelect4, 1)
            Me.rowptPatientAHI.Item("PatientAHIDate") = dsDefault.Db.GetDateTime(ptPatientAHISelect4, 2)
            Me.rowptPatientAHI.Item("PatientID") = dsDefault.Db.GetInt64(ptPatientAHISelect4, 3)

            sMode33 = Gx_mode
            Gx_mode = StatementType.Select
            Gx_mode = sMode33

        Else
            RcdFound33 = 0
        End If
        ptPatientAHISelect4.Close()
        dsDefault.CloseConnection(connptPatientAHISelect4)

    End Sub

#End Region

#Region "CheckOptimisticConcurrency Methods"

    '========================================================================
    ' CheckOptimisticConcurrencyPtpatientahi
    '
    Private Sub CheckOptimisticConcurrencyPtpatientahi()

        ' Inserts have nothing to compare against, so only updates and deletes re-read the row.
        Dim cmptPatientAHILockDelete As ReadWriteCommand
        Dim ptPatientAHILockDelete As IDataReader
        If (Gx_mode <> StatementType.Insert) Then
            ' UPDLOCK on the transaction's connection holds the row until commit or rollback, so
            ' no other writer can change it between this check and the write that follows.
            cmptPatientAHILockDelete = connDefault.GetCommand( _
                                 "SELECT [PatientAHIID], [AHI], [PatientAHIDate], [PatientID] " & _
                                 "FROM [ptPatientAHI] WITH (UPDLOCK) " & _
                                 "WHERE [PatientAHIID] = @PatientAHIID " _
                                  , False)
            If (cmptPatientAHILockDelete.IDbCommand.Parameters.Count = 0) Then
                cmptPatientAHILockDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIID", DbType.Int64))
            End If
            cmptPatientAHILockDelete.SetParameter(0, Me.rowptPatientAHI("PatientAHIID"))
            ptPatientAHILockDelete = cmptPatientAHILockDelete.FetchData
            If (cmptPatientAHILockDelete.Locked) Then
                ptPatientAHILockDelete.Close()
                Throw New ptPatientAHIDataLockedException( _
                      String.Format(CultureInfo.InvariantCulture, _
                                    m_resourceManager.GetString("lock"), _
                                    resourceManagerTables.GetString("ptPatientAHI")))
            End If
            ' Fails when the row is missing or any column differs from the snapshot; the date is
            ' compared through DateTimeUtil.ObjectDateEquals rather than Equals.
            If (Not cmptPatientAHILockDelete.HasMoreRows OrElse _
                      (Not m__AHIOriginal.Equals(dsDefault.Db.GetDecimal(ptPatientAHILockDelete, 1))) OrElse _
                      (Not DateTimeUtil.ObjectDateEquals(m__PatientAHIDateOriginal, dsDefault.Db.GetDateTime(ptPatientAHILockDelete, 2))) OrElse _
                      (Not m__PatientIDOriginal.Equals(dsDefault.Db.GetInt64(ptPatientAHILockDelete, 3)))) Then
                ptPatientAHILockDelete.Close()
                Throw New ptPatientAHIDataChangedException( _
                      String.Format(CultureInfo.InvariantCulture, _
                                    m_resourceManager.GetString("waschg"), _
                                    resourceManagerTables.GetString("ptPatientAHI")))
            End If
            ptPatientAHILockDelete.Close()
        End If

    End Sub

#End Region

#Region "Insert Methods"

    '========================================================================
    ' InsertPtpatientahi
    '
    Private Sub InsertPtpatientahi()
        ' For an insert the concurrency check returns at once; Updating is still raised before the
        ' statement runs.
        CheckOptimisticConcurrencyPtpatientahi()
        AfterConfirmPtpatientahi()

        Dim cmptPatientAHIInsert As ReadWriteCommand = connDefault.GetCommand( _
                               "INSERT INTO [ptPatientAHI] " & _
                               "([AHI], [PatientAHIDate], [PatientID]) " & _
                               "VALUES (@AHI, @PatientAHIDate, @PatientID); SELECT SCOPE_IDENTITY()" _
                                , False)
        Dim ptPatientAHIInsert As IDataReader
        If (cmptPatientAHIInsert.IDbCommand.Parameters.Count = 0) Then
            ' AHI is bound as DbType.Currency and the date as DbType.Date, matching the types the
            ' reads use for these columns.
            cmptPatientAHIInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AHI", DbType.Currency))
            cmptPatientAHIInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIDate", DbType.Date))
            cmptPatientAHIInsert.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmptPatientAHIInsert.ErrorMask = cmptPatientAHIInsert.ErrorMask Or ErrorMask.ForceIntegrityCheck
        cmptPatientAHIInsert.ErrorMask = cmptPatientAHIInsert.ErrorMask Or ErrorMask.ForceNoCheckRowCount
        cmptPatientAHIInsert.SetParameter(0, Me.rowptPatientAHI("AHI"))
        cmptPatientAHIInsert.SetParameterDateObject(1, Me.rowptPatientAHI("PatientAHIDate"))
        cmptPatientAHIInsert.SetParameter(2, Me.rowptPatientAHI("PatientID"))
        ptPatientAHIInsert = cmptPatientAHIInsert.FetchData
        ' The new key is read only when the insert neither broke a foreign key nor duplicated a
        ' key; SCOPE_IDENTITY comes back as a decimal, so it is converted to Int64 before being
        ' stored.
        If Not (cmptPatientAHIInsert.ForeignKeyError OrElse cmptPatientAHIInsert.DupKey) Then
            Me.rowptPatientAHI.PatientAHIID = Convert.ToInt64(ptPatientAHIInsert.GetDecimal(0))

            ptPatientAHIInsert.Close()
        End If
        ' A foreign-key failure is turned into one of the two foreign-key exceptions, which aborts
        ' Update and rolls the transaction back.
        If (cmptPatientAHIInsert.ForeignKeyError) Then
            CheckIntegrityErrorsPtpatientahi()
        End If
        OnptPatientAHIUpdated(New ptPatientAHIEventArgs(Me.rowptPatientAHI, StatementType.Insert))
        EndLevelPtpatientahi()

    End Sub

#End Region

#Region "Update Methods"

    '========================================================================
    ' UpdatePtpatientahi
    '
    Private Sub UpdatePtpatientahi()

        ' The locked re-read runs before Updating is raised, so handlers only see rows that passed
        ' the concurrency check.
        CheckOptimisticConcurrencyPtpatientahi()
        AfterConfirmPtpatientahi()

        Dim cmptPatientAHIUpdate As ReadWriteCommand = connDefault.GetCommand( _
                               "UPDATE [ptPatientAHI] " & _
                               "SET [AHI]=@AHI, " & _
                               "[PatientAHIDate]=@PatientAHIDate, " & _
                               "[PatientID]=@PatientID  " & _
                               "WHERE [PatientAHIID] = @PatientAHIID" _
                                , False)
        If (cmptPatientAHIUpdate.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHIUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AHI", DbType.Currency))
            cmptPatientAHIUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIDate", DbType.Date))
            cmptPatientAHIUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
            cmptPatientAHIUpdate.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIID", DbType.Int64))
        End If
        cmptPatientAHIUpdate.ErrorMask = cmptPatientAHIUpdate.ErrorMask Or ErrorMask.ForceIntegrityCheck
        cmptPatientAHIUpdate.SetParameter(0, Me.rowptPatientAHI("AHI"))
        cmptPatientAHIUpdate.SetParameterDateObject(1, Me.rowptPatientAHI("PatientAHIDate"))
        cmptPatientAHIUpdate.SetParameter(2, Me.rowptPatientAHI("PatientID"))
        ' The key is bound last to fill the WHERE clause; the SET clause never changes
        ' PatientAHIID.
        cmptPatientAHIUpdate.SetParameter(3, Me.rowptPatientAHI("PatientAHIID"))
        cmptPatientAHIUpdate.ExecuteStmt()
        If (cmptPatientAHIUpdate.ForeignKeyError) Then
            CheckIntegrityErrorsPtpatientahi()
        End If
        OnptPatientAHIUpdated(New ptPatientAHIEventArgs(Me.rowptPatientAHI, StatementType.Update))
        EndLevelPtpatientahi()


    End Sub
    '========================================================================
    ' Delete
    '
    Private Sub Delete()
        ' Set explicitly so the concurrency check runs for the delete and the Updating event
        ' reports a delete.
        Gx_mode = StatementType.Delete

        CheckOptimisticConcurrencyPtpatientahi()
        AfterConfirmPtpatientahi()

        Dim cmptPatientAHIDelete As ReadWriteCommand = connDefault.GetCommand( _
                               "DELETE FROM [ptPatientAHI]  " & _
                               "WHERE [PatientAHIID] = @PatientAHIID" _
                                , False)
        If (cmptPatientAHIDelete.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHIDelete.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIID", DbType.Int64))
        End If
        cmptPatientAHIDelete.ErrorMask = cmptPatientAHIDelete.ErrorMask Or ErrorMask.ForceIntegrityCheck
        cmptPatientAHIDelete.SetParameter(0, Me.rowptPatientAHI("PatientAHIID"))
        cmptPatientAHIDelete.ExecuteStmt()
        OnptPatientAHIUpdated(New ptPatientAHIEventArgs(Me.rowptPatientAHI, StatementType.Delete))

        ' Marks the working copy as deleted after the database delete; the table's own deleted row
        ' is then removed by AcceptChanges in Update.
        Me.rowptPatientAHI.Delete()
        ' Gx_mode is saved and restored around EndLevelPtpatientahi, so it holds the same value
        ' before and after that call.
        sMode33 = Gx_mode
        Gx_mode = StatementType.Delete
        EndLevelPtpatientahi()
        Gx_mode = sMode33

    End Sub

#End Region

#Region "Other Methods"

    '========================================================================
    ' EndLevelPtpatientahi
    '
    Private Sub EndLevelPtpatientahi()

        ' Clears the modified flag once a row's write has finished.
        IsModified = 0

    End Sub

#End Region

#Region "Scan Methods"

    '========================================================================
    ' ScanByPatientAHIID Method
    '
    Private Sub ScanByPatientAHIID(ByVal startRow As Int32, ByVal maxRows As Int32)

        ' Opens the scan connection that stays open until ScanEndPtpatientahi runs at the end of
        ' LoadDataPtpatientahi.
        connptPatientAHISelect5 = dsDefault.GetReadOnlyConnection
        m_WhereString = " WHERE TM1.[PatientAHIID] = @PatientAHIID"

        ' Three query shapes: negative maxRows reads every match, page zero uses a plain TOP, and
        ' later pages use nested TOP and NOT IN subqueries.
        If Not (maxRows < 0) Then
            If (startRow = 0) Then
                ' No need to execute inner query for the firt page,
                ' avoindg its overhead.
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & _
                          m_SelectString33 & " FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                          m_WhereString & " ORDER BY TM1.[PatientAHIID]"
            Else
                ' Compares the trimmed filter with an empty string; here the filter is never
                ' empty, so the separator is always " AND ".
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim count As Integer = GetInternalRecordCount()
                ' Rows left in the page, e.g. count 25, startRow 20, maxRows 10: 25 is under 30
                ' but not under 20, giving 25 - 20 = 5; with count 15 the result is 0.
                m_TopRowCount = CInt(IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0)))

                ' A page that starts past the last row ends the scan here, before any query runs,
                ' so nothing is loaded and RcdFound33 keeps its earlier value.
                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                ' The innermost subquery takes the first startRow keys, the middle one the next
                ' maxRows keys outside them, and the outer query reads full columns for those
                ' keys; e.g. startRow 20 and maxRows 10 yields keys 21 to 30 in order.
                scmdbuf = _
                    "SELECT " & m_SelectString33 & " FROM [ptPatientAHI] TM1 " & _
                  "WITH (NOLOCK) WHERE TM1.[PatientAHIID] IN ( " & _
                "SELECT TOP " & maxRows.ToString & " TM1.[PatientAHIID]  " & _
                    "FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                    m_WhereString & _
                           "" & sWhereSep & _
                    "TM1.[PatientAHIID] NOT IN ( " & _
                  "SELECT TOP " & startRow.ToString & " TM1.[PatientAHIID]  " & _
                    "FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                    m_WhereString & _
             " ORDER BY TM1.[PatientAHIID])" & _
                  " ORDER BY TM1.[PatientAHIID])" & _
                " ORDER BY TM1.[PatientAHIID]"
            End If
        Else
            scmdbuf = _
                "SELECT " & m_SelectString33 & " FROM [ptPatientAHI] TM1 " & _
                "WITH (NOLOCK)" & _
                m_WhereString & _
            " ORDER BY TM1.[PatientAHIID] "

        End If
        cmptPatientAHISelect5 = connptPatientAHISelect5.GetCommand(scmdbuf, False)
        If (cmptPatientAHISelect5.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHISelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientAHIID", DbType.Int64))
        End If
        ' The key comes from the working row set up by FillByPatientAHIID, so that row must hold
        ' it before the scan starts.
        cmptPatientAHISelect5.SetParameter(0, Me.rowptPatientAHI("PatientAHIID"))
        ptPatientAHISelect5 = cmptPatientAHISelect5.FetchData
        ' Reset before ScanLoad, which sets it back to 1 only when the reader is on a record.
        RcdFound33 = 0
        ScanLoadPtpatientahi()
        LoadDataPtpatientahi(maxRows)

    End Sub

    '========================================================================
    ' ScanByPatientID Method
    '
    Private Sub ScanByPatientID(ByVal startRow As Int32, ByVal maxRows As Int32)

        connptPatientAHISelect5 = dsDefault.GetReadOnlyConnection
        m_WhereString = " WHERE TM1.[PatientID] = @PatientID"

        If Not (maxRows < 0) Then
            If (startRow = 0) Then
                ' No need to execute inner query for the firt page,
                ' avoindg its overhead.
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & _
                          m_SelectString33 & " FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                          m_WhereString & " ORDER BY TM1.[PatientAHIID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Unlike the key scan, the page is sized from the count of this patient's rows
                ' only.
                Dim count As Integer = GetInternalRecordCountByPatientID(Me.rowptPatientAHI.PatientID)
                m_TopRowCount = CInt(IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0)))

                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                scmdbuf = _
                    "SELECT " & m_SelectString33 & " FROM [ptPatientAHI] TM1 " & _
                  "WITH (NOLOCK) WHERE TM1.[PatientAHIID] IN ( " & _
                "SELECT TOP " & maxRows.ToString & " TM1.[PatientAHIID]  " & _
                    "FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                    m_WhereString & _
                           "" & sWhereSep & _
                    "TM1.[PatientAHIID] NOT IN ( " & _
                  "SELECT TOP " & startRow.ToString & " TM1.[PatientAHIID]  " & _
                    "FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                    m_WhereString & _
             " ORDER BY TM1.[PatientAHIID])" & _
                  " ORDER BY TM1.[PatientAHIID])" & _
                " ORDER BY TM1.[PatientAHIID]"
            End If
        Else
            scmdbuf = _
                "SELECT " & m_SelectString33 & " FROM [ptPatientAHI] TM1 " & _
                "WITH (NOLOCK)" & _
                m_WhereString & _
            " ORDER BY TM1.[PatientAHIID] "

        End If
        cmptPatientAHISelect5 = connptPatientAHISelect5.GetCommand(scmdbuf, False)
        If (cmptPatientAHISelect5.IDbCommand.Parameters.Count = 0) Then
            cmptPatientAHISelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        ' The patient id comes from the working row that FillByPatientID or FillPageByPatientID
        ' prepared.
        cmptPatientAHISelect5.SetParameter(0, Me.rowptPatientAHI("PatientID"))
        ptPatientAHISelect5 = cmptPatientAHISelect5.FetchData
        RcdFound33 = 0
        ScanLoadPtpatientahi()
        LoadDataPtpatientahi(maxRows)

    End Sub

    '========================================================================
    ' ScanStart Method
    '
    Private Sub ScanStartPtpatientahi(ByVal startRow As Int32, ByVal maxRows As Int32)

        connptPatientAHISelect5 = dsDefault.GetReadOnlyConnection

        ' An empty filter makes every branch read the whole table.
        m_WhereString = ""
        If Not (maxRows < 0) Then
            If (startRow = 0) Then
                ' No need to execute inner query for the firt page,
                ' avoindg its overhead.
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  " & _
                          m_SelectString33 & " FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                          m_WhereString & " ORDER BY TM1.[PatientAHIID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Page sizing here counts the whole table, which matches the unfiltered query.
                Dim count As Integer = GetInternalRecordCount()
                m_TopRowCount = CInt(IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0)))

                If (m_TopRowCount = 0) Then
                    Exit Sub
                End If
                scmdbuf = _
                    "SELECT " & m_SelectString33 & " FROM [ptPatientAHI] TM1 " & _
                  "WITH (NOLOCK) WHERE TM1.[PatientAHIID] IN ( " & _
                "SELECT TOP " & maxRows.ToString & " TM1.[PatientAHIID]  " & _
                    "FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                            " WHERE TM1.[PatientAHIID] NOT IN ( " & _
                  "SELECT TOP " & startRow.ToString & " TM1.[PatientAHIID]  " & _
                    "FROM [ptPatientAHI] TM1 WITH (NOLOCK)" & _
                    m_WhereString & _
             " ORDER BY TM1.[PatientAHIID])" & _
                  " ORDER BY TM1.[PatientAHIID])" & _
                " ORDER BY TM1.[PatientAHIID]"
            End If
        Else
            scmdbuf = _
                "SELECT " & m_SelectString33 & " FROM [ptPatientAHI] TM1 " & _
                "WITH (NOLOCK)" & _
                m_WhereString & _
            " ORDER BY TM1.[PatientAHIID] "

        End If
        cmptPatientAHISelect5 = connptPatientAHISelect5.GetCommand(scmdbuf, False)
        ' No parameters are needed because the query has no filter.
        ptPatientAHISelect5 = cmptPatientAHISelect5.FetchData
        RcdFound33 = 0
        ScanLoadPtpatientahi()
        LoadDataPtpatientahi(maxRows)

    End Sub

    '========================================================================
    ' ScanNext Method
    '
    Private Sub ScanNextPtpatientahi()

        ' Moves the reader on and records whether a record is there, so ScanLoad knows whether to
        ' copy values into the working row.
        cmptPatientAHISelect5.HasMoreRows = ptPatientAHISelect5.Read
        RcdFound33 = 0
        ScanLoadPtpatientahi()

    End Sub

    '========================================================================
    ' ScanLoad Method
    '
    Private Sub ScanLoadPtpatientahi()

        ' Gx_mode is forced to Select for every record read, so a scan leaves the mode at Select.
        Gx_mode = StatementType.Select
        If (cmptPatientAHISelect5.HasMoreRows) Then
            RcdFound33 = 1
            ' Ordinals 0 to 3 follow the column order of m_SelectString33 and of the key lookup
            ' query.
            Me.rowptPatientAHI.Item("PatientAHIID") = dsDefault.Db.GetInt64(ptPatientAHISelect5, 0)
            Me.rowptPatientAHI.Item("AHI") = dsDefault.Db.GetDecimal(ptPatientAHISelect5, 1)
            Me.rowptPatientAHI.Item("PatientAHIDate") = dsDefault.Db.GetDateTime(ptPatientAHISelect5, 2)
            Me.rowptPatientAHI.Item("PatientID") = dsDefault.Db.GetInt64(ptPatientAHISelect5, 3)
        End If
    End Sub

    '========================================================================
    ' ScanEnd Method
    '
    Private Sub ScanEndPtpatientahi()

        ' Closes the reader and its connection; LoadDataPtpatientahi calls it once the loop ends,
        ' whether or not rows were found.
        ptPatientAHISelect5.Close()
        dsDefault.CloseConnection(connptPatientAHISelect5)

    End Sub

#End Region

#Region "AfterConfirm Methods"
    '========================================================================
    ' AfterConfirmPtpatientahi
    '
    Private Sub AfterConfirmPtpatientahi()

        ' Passes the current Gx_mode, so handlers see Insert, Update or Delete for the row about
        ' to be written.
        OnptPatientAHIUpdating(New ptPatientAHIEventArgs(Me.rowptPatientAHI, Gx_mode))
    End Sub

#End Region

#Region "CreateNewRow Methods"

    '========================================================================
    ' CreateNewRowPtpatientahi Method
    '
    Private Sub CreateNewRowPtpatientahi()

        ' A new detached row from the typed table; it is added only when LoadRowPtpatientahi runs.
        Me.rowptPatientAHI = Me.ptPatientAHISet.ptPatientAHI.NewptPatientAHIRow
    End Sub

#End Region

#Region "LevelLoad Methods"

    '========================================================================
    ' LoadChildPtpatientahi Method
    '
    Private Sub LoadChildPtpatientahi(ByVal startRow As Int32, ByVal maxRows As Int32)
        ' The row has to exist before the scan, because ScanLoad writes the first record straight
        ' into rowptPatientAHI.
        CreateNewRowPtpatientahi()
        ' The dataset's setting is saved and put back after loading, so the caller keeps the
        ' EnforceConstraints value it had before the load.
        Dim bEnforceConstraints As Boolean = ptPatientAHISet.EnforceConstraints

        ' Loading between BeginLoadData and EndLoadData turns off notifications, index upkeep and
        ' constraint checks until the whole batch is in.
        ptPatientAHISet.ptPatientAHI.BeginLoadData()
        ScanStartPtpatientahi(startRow, maxRows)
        ptPatientAHISet.ptPatientAHI.EndLoadData()
        ptPatientAHISet.EnforceConstraints = bEnforceConstraints
    End Sub


    '========================================================================
    ' LoadDataPtpatientahi Method
    '
    Private Sub LoadDataPtpatientahi(ByVal maxRows As Int32)

        ' Counts rows added; maxRows -1 is never reached, so an unlimited scan runs until the
        ' reader is exhausted.
        Dim count As Int32 = 0

        ' The scan methods already ran ScanLoad once; this second call copies the same current
        ' record again, so the first row is still right.
        If (Not RcdFound33 = 0) Then
            ScanLoadPtpatientahi()
            ' Each pass adds the filled row, makes a fresh one and advances the reader; e.g.
            ' maxRows 10 over 25 matches stops after 10 adds, and the row created last stays
            ' detached.
            Do While (Not RcdFound33 = 0) AndAlso (Not (count = maxRows))

                count = count + 1
                LoadRowPtpatientahi()
                CreateNewRowPtpatientahi()
                ScanNextPtpatientahi()
            Loop
        End If
        ' The loop leaves RcdFound33 at 0 when the reader runs out, so it is set back to 1
        ' whenever at least one row was added.
        If (count > 0) Then
            RcdFound33 = 1
        End If
        ScanEndPtpatientahi()
        ' Points the working row at the last row in the table, which may be a row the caller had
        ' before this load when nothing new was added.
        If (ptPatientAHISet.ptPatientAHI.Count > 0) Then
            Me.rowptPatientAHI = ptPatientAHISet.ptPatientAHI(ptPatientAHISet.ptPatientAHI.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Same load bracket as LoadChildPtpatientahi but filtered by key; the working row must already
    ''' hold the key, so it creates no new row.
    ''' </summary>
    Private Sub LoadByPatientAHIID(ByVal startRow As Int32, ByVal maxRows As Int32)

        Dim bEnforceConstraints As Boolean = ptPatientAHISet.EnforceConstraints

        ptPatientAHISet.ptPatientAHI.BeginLoadData()
        ScanByPatientAHIID(startRow, maxRows)
        ptPatientAHISet.ptPatientAHI.EndLoadData()
        ptPatientAHISet.EnforceConstraints = bEnforceConstraints

        If (ptPatientAHISet.ptPatientAHI.Count > 0) Then
            Me.rowptPatientAHI = ptPatientAHISet.ptPatientAHI(ptPatientAHISet.ptPatientAHI.Count - 1)
        End If

    End Sub
    ''' <summary>
    ''' Filtered by patient id; like LoadByPatientAHIID it keeps the working row the caller prepared
    ''' instead of creating one.
    ''' </summary>
    Private Sub LoadByPatientID(ByVal startRow As Int32, ByVal maxRows As Int32)

        Dim bEnforceConstraints As Boolean = ptPatientAHISet.EnforceConstraints

        ptPatientAHISet.ptPatientAHI.BeginLoadData()
        ScanByPatientID(startRow, maxRows)
        ptPatientAHISet.ptPatientAHI.EndLoadData()
        ptPatientAHISet.EnforceConstraints = bEnforceConstraints

        If (ptPatientAHISet.ptPatientAHI.Count > 0) Then
            Me.rowptPatientAHI = ptPatientAHISet.ptPatientAHI(ptPatientAHISet.ptPatientAHI.Count - 1)
        End If

    End Sub

#End Region

#Region "AddRow Methods"

    '========================================================================
    ' AddRowPtpatientahi
    '
    Private Sub AddRowPtpatientahi()
        ' Adds the current row object itself to the table, so it becomes attached and must not be
        ' reused for the next record.
        ptPatientAHISet.ptPatientAHI.AddptPatientAHIRow(Me.rowptPatientAHI)

    End Sub

#End Region

#Region "Cleanup Method"

    '========================================================================
    ' Cleanup
    '
    Protected Sub Cleanup()
        ' Disposes the DataStore built by InitializeMembers; every fill, count and update path
        ' calls it in Finally, so a store is never reused across calls.
        dsDefault.Dispose()
    End Sub

#End Region

#Region "Initialize Method"

    '========================================================================
    ' Initialize
    '
    Private Sub Initialize()
        ' Resets every per-call field, so values from the previous call do not carry into this
        ' one.
        m_resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        RcdFound33 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' Placeholder objects until ReadRowPtpatientahi stores the row's real original values.
        m__AHIOriginal = New Object
        m__PatientAHIDateOriginal = New Object
        m__PatientIDOriginal = New Object

        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0

        ' A transaction set through the property wins only while it still has a connection;
        ' otherwise the one stored in the named thread slot is taken, which may be Nothing.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            ' If the transaction is not set through the IDataAdapter interface, 
            ' try to get it from the thread data
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

#End Region

End Class
