' Moves patient rows between the ptPatient table of a SQL Server database and the ptPatient table
' of a ptPatientDataSet. Every public operation first calls InitializeMembers, which resets the
' working fields and builds a fresh DataStore, and ends with Cleanup, which disposes that store.
' The instance's fields therefore hold one operation's state at a time. Reads flow from a Scan
' method, which builds the SQL and opens the shared cursor, through ScanLoadPtpatient, which
' copies one record, to LoadDataPtpatient, which adds rows and advances. Update captures each
' changed row's originals, then inserts, updates or deletes it inside one transaction, raising
' events around each statement.
Option Strict On

Imports System.Data
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports Deklarit.Utils
Imports Deklarit.Data
Imports System.Globalization
Imports System.Reflection
Imports System.Resources

''' <summary>
''' A component for transferring data between the ptPatientDataSet 
''' class and the underlying database. 
''' </summary>
''' <remarks>
''' Use this class to populate a ptPatientDataSet with table ptPatient, and upsert
''' data from a ptPatientDataSet to the ptPatient table.
'''
''' The ptPatientDataAdapter class implements the <see cref="IDataAdapter"/>
''' interface to behave like an ADO DataAdapter.
''' </remarks>
''' <seealso cref="IDataAdapter"/>
''' <seealso cref="ptPatientDataSet"/>
Public Class ptPatientDataAdapter
    Implements IDataAdapter, IptPatientDataAdapter

    ''' <summary>
    ''' Raised after the insert, update or delete statement for a row has run, while the transaction
    ''' is still open. A handler that throws makes Update roll back every row written so far in that
    ''' call.
    ''' </summary>
    Public Event ptPatientUpdated As ptPatientUpdateEventHandler
    ''' <summary>
    ''' Raised from AfterConfirmPtpatient before the statement parameters are read from the row. A
    ''' handler that edits column values therefore changes what is written. A handler that throws
    ''' aborts Update and rolls back the whole transaction.
    ''' </summary>
    Public Event ptPatientUpdating As ptPatientUpdateEventHandler

    Public Delegate Sub ptPatientUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientEventArgs)

    ''' <summary>
    ''' Arguments passed to events of the ptPatientDataAdapter data adapter.
    ''' </summary>
    Public Class ptPatientEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As ptPatientDataSet.ptPatientRow

        ''' <summary>
        ''' The adapter passes its current working row. For a delete, that is the value returned by
        ''' DataSetUtil.CloneOriginalDataRow, not the row that is in the caller's dataset.
        ''' </summary>
        Sub New(ByVal row As ptPatientDataSet.ptPatientRow, ByVal statementType As StatementType)
            Me.m_dataRow = row
            Me.m_statementType = statementType
        End Sub

        ''' <summary>
        ''' Gets or sets the row that caused the event to fire.
        ''' </summary>
        Public Property Row() As ptPatientDataSet.ptPatientRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal value As ptPatientDataSet.ptPatientRow)
                ' The adapter never reads Row back from the arguments. Assigning another row here
                ' does not change which row is written.
                m_dataRow = value
            End Set
        End Property


        ''' <summary>
        ''' Gets the statement type applied to the row.
        ''' </summary>
        Public ReadOnly Property StatementType() As StatementType
            Get
                ' Set only by the constructor and read-only afterwards, so handlers can see but
                ' not alter the kind of statement.
                Return Me.m_statementType
            End Get
        End Property

    End Class


    ''' <summary>
    ''' The dataset being filled or saved. InitializeMembers replaces it with a new empty set, and
    ''' every public method then overwrites it with its own argument.
    ''' </summary>
    Private ptPatientSet As ptPatientDataSet
    ''' <summary>
    ''' Transaction supplied through the Transaction property. When that is empty, or has no
    ''' connection, Initialize takes it from the thread's named data slot. Update hands it to
    ''' GetReadWriteConnection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Working row shared by the scan and save methods. In a filtered fill it starts as a detached
    ''' row carrying the filter value into the SQL parameter, and is then overwritten by the first
    ''' record read. During Update it is the row being written.
    ''' </summary>
    Private rowptPatient As ptPatientDataSet.ptPatientRow

    ''' <summary>
    ''' Created lazily by GetFillParameters and kept for the adapter's lifetime. A Value set on its
    ''' first element is therefore still present when the parameterless typed Fill runs.
    ''' </summary>
    Private fillDataParameters() As DbParameter

#Region "Generated SQL Strings"
    ''' <summary>
    ''' Column list shared by every scan query. ScanLoadPtpatient reads these columns by ordinal, 0
    ''' for PatientID through 22 for SiteID. A column added or moved here must be matched there.
    ''' </summary>
    Private ReadOnly m_SelectString29 As String = _
               "TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], " & _
               "TM1.[PatientSex], TM1.[PatientWeight], TM1.[PatientReferralDate], TM1.[PatientSleepStudyDate], " & _
               "TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], " & _
               "TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], " & _
               "TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], " & _
               "TM1.[PatientTherapyInfoMachineSerial], TM1.[PatientTherapyInfoMaskIssued], " & _
               "TM1.[PatientTherapyInfoChinstrap], TM1.[PatientTherapyInfoGeneralComment], TM1.[SiteID]"
#End Region 'Generated SQL Strings

    ''' <summary>
    ''' Prepares working state for one operation. It resets the fields and resolves Transaction in
    ''' Initialize, then builds the DataStore with the SQL Server handler, the SqlClient provider
    ''' name, Configuration.ConnectionString and the transaction slot name. The empty ptPatientSet
    ''' made here is replaced by callers straight afterwards.
    ''' </summary>
    Private Sub InitializeMembers()
        Me.ptPatientSet = New ptPatientDataSet
        Me.Initialize()
        Me.dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

#Region "IDataAdapter Implementation"
    ''' <summary>
    ''' Not part of IDataAdapter. Setting a transaction that still has a connection stops Initialize
    ''' from reading one from the thread slot. Update passes it on to GetReadWriteConnection.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal value As IDbTransaction)
            daCurrentTransaction = value
        End Set
    End Property

    ''' <summary>
    ''' Reports Passthrough whatever was assigned. The adapter reads and writes every column by name
    ''' in its own code, so no mapping action is ever consulted.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal value As System.Data.MissingMappingAction)
            ' Property setting is ignored
        End Set
    End Property

    ''' <summary>
    ''' The value is not used anywhere. Fill(DataSet) relies on DataSet.Merge's own default, which
    ''' adds missing tables and columns to the target.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal value As System.Data.MissingSchemaAction)
            ' Property setting is ignored
        End Set
    End Property

    ''' <summary>
    ''' Builds a new empty collection on every get. Mappings a caller adds to it are lost and never
    ''' applied.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim mappings As New DataTableMappingCollection
            Return mappings
        End Get
    End Property

    ''' <summary>
    ''' Returns the tables of the dataset.
    ''' </summary>
    ''' <param name="dataSet">The dataset whose tables are returned.</param>
    ''' <param name="schemaType">The schema type to read.</param>
    ''' <returns>An array holding the tables of the dataset.</returns>
    ''' <seealso cref="IDataAdapter.FillSchema"/>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' Sized from Tables.Count, so a dataset with no tables gives an upper bound of -1 and an
        ' empty array. schemaType is ignored, and no database call is made.
        Dim tables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

    ''' <summary>
    ''' Fills a dataset with data from the database.
    ''' </summary>
    ''' <remarks>This method uses the "Fill By Primary Key" method internally.</remarks>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="dataRecord">An <see cref="IDataRecord"/> that contains the primary key of the record being filled.</param>
    ''' <returns>The number of rows added. A ptPatientNotFoundException is thrown if the record was not found.</returns>
    Public Overridable Function Fill(ByVal dataSet As ptPatientDataSet, ByVal dataRecord As IDataRecord) As Integer
        ' The record must expose a PatientID column convertible to Long. CLng throws on DBNull or
        ' on a non-numeric value.
        Return Fill(dataSet, CLng(dataRecord("PatientID")))
    End Function

    ''' <summary>
    ''' Fills a dataset with data from the database.
    ''' </summary>
    ''' <remarks>This method uses the "Fill By Primary Key" method internally.</remarks>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="dataRecord">A  <see cref="DataRow"/> that contains the primary key of the record being filled.</param>
    ''' <returns>The number of rows added. A ptPatientNotFoundException is thrown if the record was not found.</returns>
    Public Overridable Function Fill(ByVal dataSet As ptPatientDataSet, ByVal dataRecord As System.Data.DataRow) As Integer
        ' Reads the row's current PatientID. A row in Deleted state has no current version in
        ' ADO.NET, so passing one throws.
        Return Fill(dataSet, CLng(dataRecord("PatientID")))
    End Function

    ''' <summary>
    ''' Fills a dataset with data from the database.
    ''' </summary>
    ''' <remarks>This method uses the "Fill By Primary Key" method internally.</remarks>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="patientID">The PatientID value to fill on.</param>
    ''' <returns>The number of rows added. A ptPatientNotFoundException is thrown if the record was not found.</returns>
    Public Overridable Function Fill(ByVal dataSet As ptPatientDataSet, ByVal patientID As System.Int64) As Integer Implements IptPatientDataAdapter.Fill
        ' The result is the growth of the first table, so rows already in the dataset are not
        ' counted; a found patient adds one row and gives 1.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not FillByPatientID(dataSet, patientID) Then
            ' FillByPatientID reports a missing patient as False. This overload turns that into
            ' ptPatientNotFoundException, whose message is the "inex" resource formatted with the
            ' localized ptPatient table name.
            Throw New ptPatientNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatient")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fills a dataset with data from the database.
    ''' </summary>
    ''' <remarks>
    ''' <para>If a <see cref="GetFillParameters">fill parameter</see> was set, the row matching it is filled;
    ''' otherwise all the rows of the ptPatient table are filled.
    ''' </para>
    ''' </remarks>
    ''' <param name="dataSet">The ptPatientDataSet to populate.</param>
    ''' <returns>The number of rows added.</returns>
    Public Overridable Function Fill(ByVal dataSet As ptPatientDataSet) As Integer Implements IptPatientDataAdapter.Fill
        ' After GetFillParameters has been called, Fill loads the single patient whose PatientID
        ' is in the first parameter's Value, when it is set. Long.Parse reads it through its string
        ' form.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Parameters that were never requested, or were requested but left with a Nothing Value,
        ' fall through to the full-table load below. Otherwise the Value's string form must parse
        ' as a Long, or Long.Parse throws.
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
        Else
            Try
                Me.InitializeMembers()
                Me.ptPatientSet = dataSet

                ' Start 0 with maxRows -1 takes the unpaged branch of ScanStartPtpatient, loading
                ' every patient ordered by PatientID.
                Me.LoadChildPtpatient(0, -1)
                ' Marks the loaded rows Unchanged, so a later Update only sees edits made after
                ' the fill.
                dataSet.AcceptChanges()
            Finally
                Me.Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fills a dataset with the patients of a site.
    ''' </summary>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="patientID">The PatientID value to fill on.</param>
    ''' <returns>True if the record was found; otherwise False.</returns>
    Public Overridable Function FillByPatientID(ByVal dataSet As ptPatientDataSet, ByVal patientID As Long) As Boolean Implements IptPatientDataAdapter.FillByPatientID
        ' After InitializeMembers, the caller's dataset is installed. A detached row then carries
        ' the key into ScanByPatientID's @PatientID parameter. That same row is overwritten with
        ' the record found and becomes the row added to the table.
        Me.InitializeMembers()
        Me.ptPatientSet = dataSet
        Me.rowptPatient = Me.ptPatientSet.ptPatient.NewptPatientRow()
        Me.rowptPatient.PatientID = patientID
        Try
            ' maxRows -1 means no TOP clause in the SQL and no limit in the read loop.
            Me.LoadByPatientID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try
        ' Cleanup does not touch RcdFound29. LoadDataPtpatient leaves it at 1 when at least one
        ' row was added and at 0 otherwise, which is how a missing patient becomes False.
        If Me.RcdFound29 = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Fills a dataset with the patients of a site.
    ''' </summary>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="siteID">The SiteID value to fill on.</param>
    ''' <returns>The number of rows added.</returns>
    Public Overridable Function FillBySiteID(ByVal dataSet As ptPatientDataSet, ByVal siteID As Long) As Integer Implements IptPatientDataAdapter.FillBySiteID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()
        Me.ptPatientSet = dataSet
        ' The detached row only supplies SiteID to the scan's parameter. Once ScanLoadPtpatient
        ' overwrites it, it becomes the first loaded patient.
        Me.rowptPatient = Me.ptPatientSet.ptPatient.NewptPatientRow()
        Me.rowptPatient.SiteID = siteID
        Try
            Me.LoadBySiteID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fills a page of the patients of a site.
    ''' </summary>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="siteID">The SiteID value to fill on.</param>
    ''' <param name="startRow">The index of the first row to retrieve.</param>
    ''' <param name="maxRows">The maximum number of rows to retrieve.</param>
    ''' <returns>The number of rows added.</returns>
    Public Overridable Function FillPageBySiteID(ByVal dataSet As ptPatientDataSet, ByVal siteID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientDataAdapter.FillPageBySiteID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()
        Me.ptPatientSet = dataSet
        Me.rowptPatient = Me.ptPatientSet.ptPatient.NewptPatientRow()
        Me.rowptPatient.SiteID = siteID
        Try
            ' startRow 0 uses a plain TOP maxRows. Any other start first counts the site's
            ' patients. For example, 12 patients with startRow 10 and maxRows 5 give a page of 2,
            ' while startRow 15 adds nothing.
            Me.LoadBySiteID(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Returns the number of patients of a site.
    ''' </summary>
    ''' <param name="siteID">The SiteID value to count on.</param>
    ''' <returns>The number of rows of the site.</returns>
    Public Overridable Function GetRecordCountBySiteID(ByVal siteID As Long) As Integer Implements IptPatientDataAdapter.GetRecordCountBySiteID
        Try
            Me.InitializeMembers()
            ' Only reads. The count runs on its own read-only connection, which
            ' GetInternalRecordCountBySiteID closes before returning.
            Return Me.GetInternalRecordCountBySiteID(siteID)
        Finally
            Me.Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCountBySiteID(ByVal siteID As Long) As Integer
        ' Uses the select1 fields, kept apart from the select5 scan cursor. ScanBySiteID can
        ' therefore call this while building its paged query without disturbing the scan's
        ' connection.
        connptPatientSelect1 = dsDefault.GetReadOnlyConnection()
        cmptPatientSelect1 = connptPatientSelect1.GetCommand("SELECT COUNT(*) FROM [ptPatient] WITH (NOLOCK) WHERE [SiteID] = @SiteID ", False)
        ' The parameter is added only when the command has none, so index 0 in SetParameter is
        ' always @SiteID.
        If cmptPatientSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptPatientSelect1.SetParameter(0, siteID)
        ptPatientSelect1 = cmptPatientSelect1.FetchData()
        ' COUNT(*) returns a row even when nothing matches, so zero usually arrives as a value. A
        ' null result is also mapped to 0.
        If ptPatientSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptPatientSelect1.GetInt32(0)
        End If
        ptPatientSelect1.Close()
        dsDefault.CloseConnection(connptPatientSelect1)
        Return recordCount
    End Function

    ''' <summary>
    ''' Fills a dataSet with data from the database.
    ''' </summary>
    ''' <remarks>
    ''' If the dataSet is not a ptPatientDataSet, the data is read into a new ptPatientDataSet
    ''' that is then merged into the dataSet.
    ''' </remarks>
    ''' <param name="dataSet">The DataSet to populate.</param>
    ''' <returns>The number of rows added.</returns>
    ''' <seealso cref="IDataAdapter.Fill"/>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IptPatientDataAdapter.Fill
        ' A typed ptPatientDataSet goes straight to the typed Fill. Any other DataSet gets a
        ' private ptPatientDataSet that is filled and then merged in. A Nothing argument takes
        ' that second branch and fails at Merge.
        Me.ptPatientSet = TryCast(dataSet, ptPatientDataSet)
        If Me.ptPatientSet IsNot Nothing Then
            Return Me.Fill(ptPatientSet)
        Else
            Me.ptPatientSet = New ptPatientDataSet
            Me.Fill(ptPatientSet)
            dataSet.Merge(ptPatientSet)
            ' The private set started empty, so its row count is exactly the number of rows read
            ' in this call.
            Return ptPatientSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Fills a page bounded by <paramref name="startRow"/> and <paramref name="maxRows"/> with the data from the database.
    ''' </summary>
    ''' <remarks>
    '''     <para>This method returns the rows identified by <paramref name="startRow"/> and <paramref name="maxRows"/>, and is useful
    ''' for populating the dataset with a specific page containing a bounded subset of the rows returned by Fill().
    '''     </para>
    ''' </remarks>
    ''' <param name="dataSet">The ptPatientDataSet to fill.</param>
    ''' <param name="startRow">The index of the first row to retrieve. This parameter defines the start of the page.</param>
    ''' <param name="maxRows">The maximum number of rows to retrieve. This parameter defines the page size.</param>
    ''' <returns>The number of rows added.</returns>
    Public Overridable Function FillPage(ByVal dataSet As ptPatientDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientDataAdapter.FillPage
        ' Follows the same path as the unfiltered Fill, but passes the page limits through to
        ' ScanStartPtpatient, where the paging SQL is explained. startRow 0 with maxRows 0 issues
        ' TOP 0 and adds nothing.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()
        Me.ptPatientSet = dataSet

        Try
            Me.LoadChildPtpatient(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Returns the total number of rows of the ptPatient table.
    ''' </summary>
    ''' <remarks>
    ''' Use this method in conjunction with the <see cref="FillPage"/> method to count the total 
    ''' number of rows returned by the Fill() method, in order to query/present the data a page at
    ''' a time.
    ''' </remarks>
    ''' <returns>The total number of rows of the entire unpaged result set.</returns>
    Public Overridable Function GetRecordCount() As Integer Implements IptPatientDataAdapter.GetRecordCount
        Try
            Me.InitializeMembers()
            Return Me.GetInternalRecordCount()
        Finally
            Me.Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount() As Integer
        connptPatientSelect2 = dsDefault.GetReadOnlyConnection()
        ' NOLOCK reads uncommitted data. The count can include rows from transactions that are
        ' still open or are later rolled back.
        cmptPatientSelect2 = connptPatientSelect2.GetCommand("SELECT COUNT(*) FROM [ptPatient] WITH (NOLOCK) ", False)
        ptPatientSelect2 = cmptPatientSelect2.FetchData()
        If ptPatientSelect2.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptPatientSelect2.GetInt32(0)
        End If
        ptPatientSelect2.Close()
        dsDefault.CloseConnection(connptPatientSelect2)
        Return recordCount
    End Function

    ''' <summary>
    ''' Returns the parameters used as a filter in the Fill method.
    ''' </summary>
    ''' <remarks>
    '''     The Fill method returns a subset of the data available in
    ''' the database. This method returns the parameters used to filter the rows of the result set.
    ''' </remarks>
    ''' <returns>Array of <see cref="DbParameter"/> objects.</returns>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' Builds the array once, with a single PatientID parameter of type Int64 created through
        ' the SqlClient provider factory. Later calls return the same array.
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            ' Value is left unset. Until the caller assigns a PatientID, the typed Fill treats
            ' that as no filter and loads every patient.
            Dim paramPatientID As DbParameter = factory.CreateParameter()
            paramPatientID.ParameterName = "PatientID"
            paramPatientID.DbType = DbType.Int64
            fillDataParameters = New DbParameter() {paramPatientID}
        End If

        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Saves the changes made to the dataset by a database update.
    ''' </summary>
    ''' <param name="dataSet">The <see cref="ptPatientDataSet"/> with the data to upsert on the database.</param>
    ''' <returns>The number of rows added.</returns>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IptPatientDataAdapter.Update

        ' The DataStore is built before the type check, so the ArgumentException branch below must
        ' also call Cleanup to dispose it.
        Me.InitializeMembers()
        ' A DataSet of another type, or Nothing, reaches the ArgumentException below.
        Me.ptPatientSet = TryCast(dataSet, ptPatientDataSet)
        ' Every write and the UPDLOCK concurrency select below run on this one connection, which
        ' is opened with the caller's or the thread's transaction.
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(daCurrentTransaction)

        If Not Me.ptPatientSet Is Nothing Then
            Try
                ' One transaction spans every changed row. A failure on any row rolls back the
                ' inserts, updates and deletes already made in this call.
                Me.connDefault.BeginTransaction()
                For Each rowptPatient As ptPatientDataSet.ptPatientRow In Me.ptPatientSet.ptPatient

                    Me.rowptPatient = rowptPatient
                    ' Rows for which Helpers.IsRowChanged is False are skipped without any SQL.
                    If Helpers.IsRowChanged(rowptPatient) Then
                        ' Must run before the statement is chosen. It sets Gx_mode and captures
                        ' the originals that the concurrency check compares against. It also sets
                        ' _Gxremove, and for a deleted row it swaps rowptPatient for the
                        ' CloneOriginalDataRow result.
                        Me.ReadRowPtpatient()

                        ' Added rows are inserted, rows flagged by _Gxremove are deleted, and
                        ' every other changed row is updated.
                        If Me.rowptPatient.RowState = DataRowState.Added Then
                            Me.InsertPtpatient()

                        ElseIf _Gxremove Then
                            Me.Delete()
                        Else
                            Me.UpdatePtpatient()
                        End If
                    End If
                Next

                ' Commit happens only after every row has succeeded. AcceptChanges then removes
                ' deleted rows and marks the rest Unchanged, and added rows keep the PatientID the
                ' database generated.
                connDefault.Commit()
                dataSet.AcceptChanges()

            Catch ex As Exception
                ' The exception propagates after the rollback, and the Finally block still
                ' disposes the DataStore.
                Me.connDefault.Rollback()
                Throw ex
            Finally
                Me.Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If
        Return 0
    End Function


#End Region 'IDataAdapter implementation

#Region "CRUD logic for ptPatient"


    ''' <summary>
    ''' Adds the working row, already filled by ScanLoadPtpatient, to the dataset table. The read
    ''' loop then gives rowptPatient a new detached row, so the row just added is not overwritten by
    ''' the next record.
    ''' </summary>
    Private Sub LoadRowPtpatient()

        Me.AddRowPtpatient()
    End Sub


    Private Sub ReadRowPtpatient()
        ' Gx_mode decides whether the concurrency check runs, since inserts skip it, and is passed
        ' to ptPatientUpdating.
        Me.Gx_mode = Deklarit.Utils.Mode.FromRowState(Me.rowptPatient.RowState)

        ' ADO.NET refuses to read or write the current values of a deleted row. The three date
        ' columns are therefore passed through DateTimeUtil.ResetTimeObject only for rows that
        ' still have current values.
        If Me.rowptPatient.RowState <> DataRowState.Deleted Then
            Me.rowptPatient("PatientDOB") = DateTimeUtil.ResetTimeObject(Me.rowptPatient("PatientDOB"))
            Me.rowptPatient("PatientReferralDate") = DateTimeUtil.ResetTimeObject(Me.rowptPatient("PatientReferralDate"))
            Me.rowptPatient("PatientSleepStudyDate") = DateTimeUtil.ResetTimeObject(Me.rowptPatient("PatientSleepStudyDate"))
        End If

        ' An added row has no Original version in ADO.NET, so its current values are stored
        ' instead. They are never compared, because the concurrency check returns at once for
        ' inserts.
        If Me.rowptPatient.RowState <> DataRowState.Added Then
            ' Original values are those the row had when it was loaded.
            ' CheckOptimisticConcurrencyPtpatient compares each one with the locked database row
            ' to detect another user's change.
            Me.m__PatientFirstNameOriginal = Me.rowptPatient("PatientFirstName", DataRowVersion.Original)
            Me.m__PatientLastNameOriginal = Me.rowptPatient("PatientLastName", DataRowVersion.Original)
            Me.m__PatientDOBOriginal = Me.rowptPatient("PatientDOB", DataRowVersion.Original)
            Me.m__PatientSexOriginal = Me.rowptPatient("PatientSex", DataRowVersion.Original)
            Me.m__PatientWeightOriginal = Me.rowptPatient("PatientWeight", DataRowVersion.Original)
            Me.m__PatientReferralDateOriginal = Me.rowptPatient("PatientReferralDate", DataRowVersion.Original)
            Me.m__PatientSleepStudyDateOriginal = Me.rowptPatient("PatientSleepStudyDate", DataRowVersion.Original)
            Me.m__PatientBMIOriginal = Me.rowptPatient("PatientBMI", DataRowVersion.Original)
            Me.m__PatientESSOriginal = Me.rowptPatient("PatientESS", DataRowVersion.Original)
            Me.m__PatientBerlinPosOriginal = Me.rowptPatient("PatientBerlinPos", DataRowVersion.Original)
            Me.m__PatientAHIOriginal = Me.rowptPatient("PatientAHI", DataRowVersion.Original)
            Me.m__PatientCurrentStageOriginal = Me.rowptPatient("PatientCurrentStage", DataRowVersion.Original)
            Me.m__PatientCurrentStageOutcomeOriginal = Me.rowptPatient("PatientCurrentStageOutcome", DataRowVersion.Original)
            Me.m__PatientNotesOriginal = Me.rowptPatient("PatientNotes", DataRowVersion.Original)
            Me.m__PatientIsActiveOriginal = Me.rowptPatient("PatientIsActive", DataRowVersion.Original)
            Me.m__PatientTherapyInfoSymptomsOriginal = Me.rowptPatient("PatientTherapyInfoSymptoms", DataRowVersion.Original)
            Me.m__PatientTherapyInfoMachineNameOriginal = Me.rowptPatient("PatientTherapyInfoMachineName", DataRowVersion.Original)
            Me.m__PatientTherapyInfoMachineSerialOriginal = Me.rowptPatient("PatientTherapyInfoMachineSerial", DataRowVersion.Original)
            Me.m__PatientTherapyInfoMaskIssuedOriginal = Me.rowptPatient("PatientTherapyInfoMaskIssued", DataRowVersion.Original)
            Me.m__PatientTherapyInfoChinstrapOriginal = Me.rowptPatient("PatientTherapyInfoChinstrap", DataRowVersion.Original)
            Me.m__PatientTherapyInfoGeneralCommentOriginal = Me.rowptPatient("PatientTherapyInfoGeneralComment", DataRowVersion.Original)
            Me.m__SiteIDOriginal = Me.rowptPatient("SiteID", DataRowVersion.Original)
        Else
            Me.m__PatientFirstNameOriginal = Me.rowptPatient("PatientFirstName")
            Me.m__PatientLastNameOriginal = Me.rowptPatient("PatientLastName")
            Me.m__PatientDOBOriginal = Me.rowptPatient("PatientDOB")
            Me.m__PatientSexOriginal = Me.rowptPatient("PatientSex")
            Me.m__PatientWeightOriginal = Me.rowptPatient("PatientWeight")
            Me.m__PatientReferralDateOriginal = Me.rowptPatient("PatientReferralDate")
            Me.m__PatientSleepStudyDateOriginal = Me.rowptPatient("PatientSleepStudyDate")
            Me.m__PatientBMIOriginal = Me.rowptPatient("PatientBMI")
            Me.m__PatientESSOriginal = Me.rowptPatient("PatientESS")
            Me.m__PatientBerlinPosOriginal = Me.rowptPatient("PatientBerlinPos")
            Me.m__PatientAHIOriginal = Me.rowptPatient("PatientAHI")
            Me.m__PatientCurrentStageOriginal = Me.rowptPatient("PatientCurrentStage")
            Me.m__PatientCurrentStageOutcomeOriginal = Me.rowptPatient("PatientCurrentStageOutcome")
            Me.m__PatientNotesOriginal = Me.rowptPatient("PatientNotes")
            Me.m__PatientIsActiveOriginal = Me.rowptPatient("PatientIsActive")
            Me.m__PatientTherapyInfoSymptomsOriginal = Me.rowptPatient("PatientTherapyInfoSymptoms")
            Me.m__PatientTherapyInfoMachineNameOriginal = Me.rowptPatient("PatientTherapyInfoMachineName")
            Me.m__PatientTherapyInfoMachineSerialOriginal = Me.rowptPatient("PatientTherapyInfoMachineSerial")
            Me.m__PatientTherapyInfoMaskIssuedOriginal = Me.rowptPatient("PatientTherapyInfoMaskIssued")
            Me.m__PatientTherapyInfoChinstrapOriginal = Me.rowptPatient("PatientTherapyInfoChinstrap")
            Me.m__PatientTherapyInfoGeneralCommentOriginal = Me.rowptPatient("PatientTherapyInfoGeneralComment")
            Me.m__SiteIDOriginal = Me.rowptPatient("SiteID")
        End If
        ' Update reads this flag to route the row to Delete.
        Me._Gxremove = Me.rowptPatient.RowState = DataRowState.Deleted
        If Me._Gxremove Then
            ' From here on, the deletion works with the CloneOriginalDataRow result, so the
            ' concurrency check and the DELETE can read column values the deleted row would not
            ' give.
            Me.rowptPatient = DirectCast(DataSetUtil.CloneOriginalDataRow(Me.rowptPatient), ptPatientDataSet.ptPatientRow)
        End If
    End Sub

#Region "Referential Integrity"
    ''' <summary>
    ''' Runs only after the database reported a foreign key error on insert or update. It checks the
    ''' one parent shown here, ptSite, for the row's SiteID. A missing site raises
    ''' ptSiteForeignKeyNotFoundException; otherwise the nested ForeignKeyNotFoundException is
    ''' raised, so every path ends in an exception.
    ''' </summary>
    Private Sub CheckIntegrityErrorsPtpatient()
        Dim connCheckIntegrityErrors As ReadOnlyConnection
        Dim cmCheckIntegrityErrors As ReadOnlyCommand
        Dim ptPatientSelectCheck As IDataReader

        connCheckIntegrityErrors = Me.dsDefault.GetReadOnlyConnection()
        cmCheckIntegrityErrors = connCheckIntegrityErrors.GetCommand( _
            "SELECT [SiteID] FROM [ptSite] WITH (NOLOCK) WHERE [SiteID] = @SiteID ", False)

        If cmCheckIntegrityErrors.IDbCommand.Parameters.Count = 0 Then
            cmCheckIntegrityErrors.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        ' Uses the current SiteID of the row being written, the same value the failing statement
        ' sent.
        cmCheckIntegrityErrors.SetParameter(0, Me.rowptPatient("SiteID"))
        ptPatientSelectCheck = cmCheckIntegrityErrors.FetchData
        If Not cmCheckIntegrityErrors.HasMoreRows Then

            ' The local reader and connection are closed before throwing, because no caller holds
            ' them to close later.
            ptPatientSelectCheck.Close()
            Me.dsDefault.CloseConnection(connCheckIntegrityErrors)

            Throw New ptSiteForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptSite")))

        End If
        ptPatientSelectCheck.Close()
        Me.dsDefault.CloseConnection(connCheckIntegrityErrors)

        Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
    End Sub

#End Region 'Referential Integrity

#Region "Primary Key Retrieval"
    ''' <summary>
    ''' Reads one patient by the PatientID in rowptPatient, on its own read-only connection. It
    ''' copies all 23 columns into that row and sets RcdFound29 to 1 when found, 0 when not.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim connGetByPrimaryKey As ReadOnlyConnection
        Dim cmGetByPrimaryKey As ReadOnlyCommand
        Dim ptPatientSelectPK As IDataReader

        connGetByPrimaryKey = Me.dsDefault.GetReadOnlyConnection()
        cmGetByPrimaryKey = connGetByPrimaryKey.GetCommand( _
            "SELECT [PatientID], [PatientFirstName], [PatientLastName], [PatientDOB], [PatientSex], [PatientWeight], [PatientReferralDate], [PatientSleepStudyDate], [PatientBMI], [PatientESS], [PatientBerlinPos], [PatientAHI], [PatientCurrentStage], [PatientCurrentStageOutcome], [PatientNotes], [PatientIsActive], [PatientTherapyInfoSymptoms], [PatientTherapyInfoMachineName], [PatientTherapyInfoMachineSerial], [PatientTherapyInfoMaskIssued], [PatientTherapyInfoChinstrap], [PatientTherapyInfoGeneralComment], [SiteID] FROM [ptPatient] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmGetByPrimaryKey.IDbCommand.Parameters.Count = 0 Then
            cmGetByPrimaryKey.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmGetByPrimaryKey.SetParameter(0, Me.rowptPatient("PatientID"))
        ptPatientSelectPK = cmGetByPrimaryKey.FetchData
        If cmGetByPrimaryKey.HasMoreRows Then
            Me.RcdFound29 = 1
            Me.rowptPatient("PatientID") = dsDefault.Db.GetInt64(ptPatientSelectPK, 0)
            Me.rowptPatient("PatientFirstName") = dsDefault.Db.GetString(ptPatientSelectPK, 1)
            Me.rowptPatient("PatientLastName") = dsDefault.Db.GetString(ptPatientSelectPK, 2)
            Me.rowptPatient("PatientDOB") = dsDefault.Db.GetDateTime(ptPatientSelectPK, 3)
            Me.rowptPatient("PatientSex") = dsDefault.Db.GetString(ptPatientSelectPK, 4)
            Me.rowptPatient("PatientWeight") = dsDefault.Db.GetDecimal(ptPatientSelectPK, 5)
            Me.rowptPatient("PatientReferralDate") = dsDefault.Db.GetDateTime(ptPatientSelectPK, 6)
            Me.rowptPatient("PatientSleepStudyDate") = dsDefault.Db.GetDateTime(ptPatientSelectPK, 7)
            Me.rowptPatient("PatientBMI") = dsDefault.Db.GetDecimal(ptPatientSelectPK, 8)
            Me.rowptPatient("PatientESS") = dsDefault.Db.GetDecimal(ptPatientSelectPK, 9)
            Me.rowptPatient("PatientBerlinPos") = dsDefault.Db.GetDecimal(ptPatientSelectPK, 10)
            Me.rowptPatient("PatientAHI") = dsDefault.Db.GetDecimal(ptPatientSelectPK, 11)
            Me.rowptPatient("PatientCurrentStage") = dsDefault.Db.GetString(ptPatientSelectPK, 12)
            Me.rowptPatient("PatientCurrentStageOutcome") = dsDefault.Db.GetString(ptPatientSelectPK, 13)
            Me.rowptPatient("PatientNotes") = dsDefault.Db.GetString(ptPatientSelectPK, 14)
            Me.rowptPatient("PatientIsActive") = dsDefault.Db.GetBoolean(ptPatientSelectPK, 15)
            Me.rowptPatient("PatientTherapyInfoSymptoms") = dsDefault.Db.GetString(ptPatientSelectPK, 16)
            Me.rowptPatient("PatientTherapyInfoMachineName") = dsDefault.Db.GetString(ptPatientSelectPK, 17)
            Me.rowptPatient("PatientTherapyInfoMachineSerial") = dsDefault.Db.GetString(ptPatientSelectPK, 18)
            Me.rowptPatient("PatientTherapyInfoMaskIssued") = dsDefault.Db.GetString(ptPatientSelectPK, 19)
            Me.rowptPatient("PatientTherapyInfoChinstrap") = dsDefault.Db.GetString(ptPatientSelectPK, 20)
            Me.rowptPatient("PatientTherapyInfoGeneralComment") = dsDefault.Db.GetString(ptPatientSelectPK, 21)
            Me.rowptPatient("SiteID") = dsDefault.Db.GetInt64(ptPatientSelectPK, 22)
            ' Gx_mode is saved in sMode29, briefly set to Select and then restored, so the mode
            ' seen by the caller is unchanged on return.
            Me.sMode29 = Gx_mode
            Me.Gx_mode = StatementType.Select
            Me.Gx_mode = Me.sMode29

        Else
            Me.RcdFound29 = 0
        End If
        ptPatientSelectPK.Close()
        Me.dsDefault.CloseConnection(connGetByPrimaryKey)

    End Sub

#End Region 'Primary Key Retrieval
#Region "Optimistic Concurrency Control"
    Private Sub CheckOptimisticConcurrencyPtpatient()
        Dim cmCheckOptimisticConcurrency As ReadWriteCommand
        Dim ptPatientSelectLock As IDataReader
        ' An insert has no earlier database version to compare, so the check only runs for updates
        ' and deletes.
        If Me.Gx_mode <> StatementType.Insert Then


            ' Runs on connDefault inside the Update transaction. UPDLOCK holds the row against
            ' other writers until commit, so nothing can change it between this check and the
            ' UPDATE or DELETE that follows.
            cmCheckOptimisticConcurrency = Me.connDefault.GetCommand( _
                "SELECT [PatientID], [PatientFirstName], [PatientLastName], [PatientDOB], [PatientSex], [PatientWeight], [PatientReferralDate], [PatientSleepStudyDate], [PatientBMI], [PatientESS], [PatientBerlinPos], [PatientAHI], [PatientCurrentStage], [PatientCurrentStageOutcome], [PatientNotes], [PatientIsActive], [PatientTherapyInfoSymptoms], [PatientTherapyInfoMachineName], [PatientTherapyInfoMachineSerial], [PatientTherapyInfoMaskIssued], [PatientTherapyInfoChinstrap], [PatientTherapyInfoGeneralComment], [SiteID] FROM [ptPatient] WITH (UPDLOCK) WHERE [PatientID] = @PatientID ", False)

            If cmCheckOptimisticConcurrency.IDbCommand.Parameters.Count = 0 Then
                cmCheckOptimisticConcurrency.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
            End If
            cmCheckOptimisticConcurrency.SetParameter(0, Me.rowptPatient("PatientID"))
            ptPatientSelectLock = cmCheckOptimisticConcurrency.FetchData
            ' When the command reports the row as Locked, the reader is closed and
            ' ptPatientDataLockedException is raised without comparing any values.
            If cmCheckOptimisticConcurrency.Locked Then
                ptPatientSelectLock.Close()
                Throw New ptPatientDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), Me.resourceManagerTables.GetString("ptPatient")))
            End If
            _Condition = False
            ' The comparison is split over several If statements that carry _Condition forward.
            ' OrElse stops at the first difference. When no row came back, the column getters are
            ' never reached, and a row deleted by another user counts as changed.
            If (cmCheckOptimisticConcurrency.HasMoreRows = False) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientFirstNameOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 1))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientLastNameOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 2))) OrElse (Not Deklarit.Utils.DateTimeUtil.ObjectDateEquals(Me.m__PatientDOBOriginal, Me.dsDefault.Db.GetDateTime(ptPatientSelectLock, 3))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientSexOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 4))) OrElse (Me.m__PatientWeightOriginal.Equals(Me.dsDefault.Db.GetDecimal(ptPatientSelectLock, 5)) = False) Then
                _Condition = True
            End If
            ' Decimals are compared with Object.Equals on the boxed original. System.Decimal
            ' equality ignores scale, so an original of 80.5 and a stored 80.50 count as equal,
            ' while 80.5 against 81.0 sets _Condition.
            If _Condition OrElse (Not Deklarit.Utils.DateTimeUtil.ObjectDateEquals(Me.m__PatientReferralDateOriginal, Me.dsDefault.Db.GetDateTime(ptPatientSelectLock, 6))) OrElse (Not Deklarit.Utils.DateTimeUtil.ObjectDateEquals(Me.m__PatientSleepStudyDateOriginal, Me.dsDefault.Db.GetDateTime(ptPatientSelectLock, 7))) OrElse (Me.m__PatientBMIOriginal.Equals(Me.dsDefault.Db.GetDecimal(ptPatientSelectLock, 8)) = False) OrElse (Me.m__PatientESSOriginal.Equals(Me.dsDefault.Db.GetDecimal(ptPatientSelectLock, 9)) = False) OrElse (Me.m__PatientBerlinPosOriginal.Equals(Me.dsDefault.Db.GetDecimal(ptPatientSelectLock, 10)) = False) Then
                _Condition = True
            End If
            If _Condition OrElse (Me.m__PatientAHIOriginal.Equals(Me.dsDefault.Db.GetDecimal(ptPatientSelectLock, 11)) = False) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientCurrentStageOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 12))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientCurrentStageOutcomeOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 13))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientNotesOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 14))) OrElse (Me.m__PatientIsActiveOriginal.Equals(Me.dsDefault.Db.GetBoolean(ptPatientSelectLock, 15)) = False) Then
                _Condition = True
            End If
            If _Condition OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoSymptomsOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 16))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoMachineNameOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 17))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoMachineSerialOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 18))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoMaskIssuedOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 19))) OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoChinstrapOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 20))) Then
                _Condition = True
            End If
            ' Only this last test throws; a difference found earlier reaches it through
            ' _Condition. The message is the "waschg" resource formatted with the localized table
            ' name.
            If _Condition OrElse (Not Deklarit.Utils.StringUtil.ObjectStringEquals(Me.m__PatientTherapyInfoGeneralCommentOriginal, Me.dsDefault.Db.GetString(ptPatientSelectLock, 21))) OrElse (Me.m__SiteIDOriginal.Equals(Me.dsDefault.Db.GetInt64(ptPatientSelectLock, 22)) = False) Then
                ptPatientSelectLock.Close()
                Throw New ptPatientDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), Me.resourceManagerTables.GetString("ptPatient")))
            End If
            ptPatientSelectLock.Close()
        End If
    End Sub

#End Region 'Optimistic Concurrency Control


#Region "Insert Statement"
    Private Sub InsertPtpatient()
        Dim cmInsert As ReadWriteCommand
        Dim ptPatientInsert As IDataReader
        ' Gx_mode is Insert here, so this returns without querying.
        Me.CheckOptimisticConcurrencyPtpatient()
        ' Raises ptPatientUpdating before any parameter is read, so a handler's edits to the row
        ' are what gets inserted.
        Me.AfterConfirmPtpatient()


        ' PatientID is left out of the column list. The appended SELECT SCOPE_IDENTITY() returns,
        ' in the same batch, the identity value this insert generated.
        cmInsert = Me.connDefault.GetCommand("INSERT INTO [ptPatient] ([PatientFirstName], [PatientLastName], [PatientDOB], [PatientSex], [PatientWeight], [PatientReferralDate], [PatientSleepStudyDate], [PatientBMI], [PatientESS], [PatientBerlinPos], [PatientAHI], [PatientCurrentStage], [PatientCurrentStageOutcome], [PatientNotes], [PatientIsActive], [PatientTherapyInfoSymptoms], [PatientTherapyInfoMachineName], [PatientTherapyInfoMachineSerial], [PatientTherapyInfoMaskIssued], [PatientTherapyInfoChinstrap], [PatientTherapyInfoGeneralComment], [SiteID]) VALUES (@PatientFirstName, @PatientLastName, @PatientDOB, @PatientSex, @PatientWeight, @PatientReferralDate, @PatientSleepStudyDate, @PatientBMI, @PatientESS, @PatientBerlinPos, @PatientAHI, @PatientCurrentStage, @PatientCurrentStageOutcome, @PatientNotes, @PatientIsActive, @PatientTherapyInfoSymptoms, @PatientTherapyInfoMachineName, @PatientTherapyInfoMachineSerial, @PatientTherapyInfoMaskIssued, @PatientTherapyInfoChinstrap, @PatientTherapyInfoGeneralComment, @SiteID); SELECT SCOPE_IDENTITY()", False)


        If cmInsert.IDbCommand.Parameters.Count = 0 Then
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientFirstName", DbType.AnsiString, 50))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientLastName", DbType.AnsiString, 50))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientDOB", DbType.Date))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientSex", DbType.AnsiString, 50))
            ' PatientWeight, BMI, ESS, BerlinPos and AHI are sent as DbType.Currency and read back
            ' everywhere with GetDecimal.
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientWeight", DbType.Currency))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientReferralDate", DbType.Date))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientSleepStudyDate", DbType.Date))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientBMI", DbType.Currency))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientESS", DbType.Currency))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientBerlinPos", DbType.Currency))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientAHI", DbType.Currency))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientCurrentStage", DbType.AnsiString, 250))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientCurrentStageOutcome", DbType.AnsiString, 250))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientNotes", DbType.AnsiString, 500))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientIsActive", DbType.Boolean))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoSymptoms", DbType.AnsiString, 500))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoMachineName", DbType.AnsiString, 50))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoMachineSerial", DbType.AnsiString, 50))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoMaskIssued", DbType.AnsiString, 50))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoChinstrap", DbType.AnsiString, 50))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoGeneralComment", DbType.AnsiString, 500))
            cmInsert.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        ' Both flags are added to the mask before FetchData. Afterwards, DupKey and
        ' ForeignKeyError are read to decide which exception to raise.
        cmInsert.ErrorMask = cmInsert.ErrorMask Or ErrorMask.Violation
        cmInsert.ErrorMask = cmInsert.ErrorMask Or ErrorMask.DupKey
        ' Indexes 0 to 21 follow the order in which the parameters were added above, which in turn
        ' follows the VALUES list.
        cmInsert.SetParameter(0, rowptPatient("PatientFirstName"))
        cmInsert.SetParameter(1, rowptPatient("PatientLastName"))
        ' Date columns go through SetParameterDateObject, matching their DbType.Date parameters.
        cmInsert.SetParameterDateObject(2, rowptPatient("PatientDOB"))
        cmInsert.SetParameter(3, rowptPatient("PatientSex"))
        cmInsert.SetParameter(4, rowptPatient("PatientWeight"))
        cmInsert.SetParameterDateObject(5, rowptPatient("PatientReferralDate"))
        cmInsert.SetParameterDateObject(6, rowptPatient("PatientSleepStudyDate"))
        cmInsert.SetParameter(7, rowptPatient("PatientBMI"))
        cmInsert.SetParameter(8, rowptPatient("PatientESS"))
        cmInsert.SetParameter(9, rowptPatient("PatientBerlinPos"))
        cmInsert.SetParameter(10, rowptPatient("PatientAHI"))
        cmInsert.SetParameter(11, rowptPatient("PatientCurrentStage"))
        cmInsert.SetParameter(12, rowptPatient("PatientCurrentStageOutcome"))
        cmInsert.SetParameter(13, rowptPatient("PatientNotes"))
        cmInsert.SetParameter(14, rowptPatient("PatientIsActive"))
        cmInsert.SetParameter(15, rowptPatient("PatientTherapyInfoSymptoms"))
        cmInsert.SetParameter(16, rowptPatient("PatientTherapyInfoMachineName"))
        cmInsert.SetParameter(17, rowptPatient("PatientTherapyInfoMachineSerial"))
        cmInsert.SetParameter(18, rowptPatient("PatientTherapyInfoMaskIssued"))
        cmInsert.SetParameter(19, rowptPatient("PatientTherapyInfoChinstrap"))
        cmInsert.SetParameter(20, rowptPatient("PatientTherapyInfoGeneralComment"))
        cmInsert.SetParameter(21, rowptPatient("SiteID"))
        ptPatientInsert = cmInsert.FetchData
        ' The identity is read only when neither error was reported. SCOPE_IDENTITY() comes back
        ' as a SQL numeric, hence GetDecimal followed by CLng. Writing it into the row leaves the
        ' dataset holding the database key after AcceptChanges.
        If Not (cmInsert.ForeignKeyError OrElse cmInsert.DupKey) Then
            Me.rowptPatient.PatientID = CLng(ptPatientInsert.GetDecimal(0))
            ptPatientInsert.Close()
        End If
        ' The reader is tested for Nothing before being closed.
        If cmInsert.DupKey Then
            If ptPatientInsert IsNot Nothing Then ptPatientInsert.Close()
            Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
        End If

        ' CheckIntegrityErrorsPtpatient always throws, so on a foreign key error the Updated event
        ' below is never raised.
        If cmInsert.ForeignKeyError Then Me.CheckIntegrityErrorsPtpatient()

        ' Raised inside the open transaction, after the row has received its new PatientID.
        Me.OnptPatientUpdated(New ptPatientEventArgs(Me.rowptPatient, StatementType.Insert))
        Me.EndLevelPtpatient()
    End Sub
#End Region 'Insert Statement
#Region "Update Statement"
    Private Sub UpdatePtpatient()
        Dim cmUpdate As ReadWriteCommand
        ' The locked comparison runs before the Updating event, so a conflicting change is
        ' reported before any handler sees the row.
        Me.CheckOptimisticConcurrencyPtpatient()


        Me.AfterConfirmPtpatient()

        ' Every column is written, not only the changed ones, and the row is matched by PatientID
        ' alone. Detecting concurrent change is left to the earlier locked comparison.
        cmUpdate = Me.connDefault.GetCommand("UPDATE [ptPatient] SET [PatientFirstName]=@PatientFirstName, [PatientLastName]=@PatientLastName, [PatientDOB]=@PatientDOB, [PatientSex]=@PatientSex, [PatientWeight]=@PatientWeight, [PatientReferralDate]=@PatientReferralDate, [PatientSleepStudyDate]=@PatientSleepStudyDate, [PatientBMI]=@PatientBMI, [PatientESS]=@PatientESS, [PatientBerlinPos]=@PatientBerlinPos, [PatientAHI]=@PatientAHI, [PatientCurrentStage]=@PatientCurrentStage, [PatientCurrentStageOutcome]=@PatientCurrentStageOutcome, [PatientNotes]=@PatientNotes, [PatientIsActive]=@PatientIsActive, [PatientTherapyInfoSymptoms]=@PatientTherapyInfoSymptoms, [PatientTherapyInfoMachineName]=@PatientTherapyInfoMachineName, [PatientTherapyInfoMachineSerial]=@PatientTherapyInfoMachineSerial, [PatientTherapyInfoMaskIssued]=@PatientTherapyInfoMaskIssued, [PatientTherapyInfoChinstrap]=@PatientTherapyInfoChinstrap, [PatientTherapyInfoGeneralComment]=@PatientTherapyInfoGeneralComment, [SiteID]=@SiteID  WHERE [PatientID] = @PatientID", False)


        If cmUpdate.IDbCommand.Parameters.Count = 0 Then
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientFirstName", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientLastName", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientDOB", DbType.Date))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientSex", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientWeight", DbType.Currency))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientReferralDate", DbType.Date))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientSleepStudyDate", DbType.Date))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientBMI", DbType.Currency))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientESS", DbType.Currency))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientBerlinPos", DbType.Currency))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientAHI", DbType.Currency))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientCurrentStage", DbType.AnsiString, 250))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientCurrentStageOutcome", DbType.AnsiString, 250))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientNotes", DbType.AnsiString, 500))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientIsActive", DbType.Boolean))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoSymptoms", DbType.AnsiString, 500))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoMachineName", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoMachineSerial", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoMaskIssued", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoChinstrap", DbType.AnsiString, 50))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientTherapyInfoGeneralComment", DbType.AnsiString, 500))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@SiteID", DbType.Int64))
            cmUpdate.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmUpdate.ErrorMask = cmUpdate.ErrorMask Or ErrorMask.Violation
        cmUpdate.SetParameter(0, rowptPatient("PatientFirstName"))
        cmUpdate.SetParameter(1, rowptPatient("PatientLastName"))
        cmUpdate.SetParameterDateObject(2, rowptPatient("PatientDOB"))
        cmUpdate.SetParameter(3, rowptPatient("PatientSex"))
        cmUpdate.SetParameter(4, rowptPatient("PatientWeight"))
        cmUpdate.SetParameterDateObject(5, rowptPatient("PatientReferralDate"))
        cmUpdate.SetParameterDateObject(6, rowptPatient("PatientSleepStudyDate"))
        cmUpdate.SetParameter(7, rowptPatient("PatientBMI"))
        cmUpdate.SetParameter(8, rowptPatient("PatientESS"))
        cmUpdate.SetParameter(9, rowptPatient("PatientBerlinPos"))
        cmUpdate.SetParameter(10, rowptPatient("PatientAHI"))
        cmUpdate.SetParameter(11, rowptPatient("PatientCurrentStage"))
        cmUpdate.SetParameter(12, rowptPatient("PatientCurrentStageOutcome"))
        cmUpdate.SetParameter(13, rowptPatient("PatientNotes"))
        cmUpdate.SetParameter(14, rowptPatient("PatientIsActive"))
        cmUpdate.SetParameter(15, rowptPatient("PatientTherapyInfoSymptoms"))
        cmUpdate.SetParameter(16, rowptPatient("PatientTherapyInfoMachineName"))
        cmUpdate.SetParameter(17, rowptPatient("PatientTherapyInfoMachineSerial"))
        cmUpdate.SetParameter(18, rowptPatient("PatientTherapyInfoMaskIssued"))
        cmUpdate.SetParameter(19, rowptPatient("PatientTherapyInfoChinstrap"))
        cmUpdate.SetParameter(20, rowptPatient("PatientTherapyInfoGeneralComment"))
        cmUpdate.SetParameter(21, rowptPatient("SiteID"))
        ' PatientID is the last parameter, at index 22, matching the WHERE clause at the end of
        ' the statement. The add order above must stay in step with these indexes.
        cmUpdate.SetParameter(22, rowptPatient("PatientID"))

        cmUpdate.ExecuteStmt()
        ' A SiteID with no matching ptSite row ends in an exception from
        ' CheckIntegrityErrorsPtpatient, before the Updated event.
        If cmUpdate.ForeignKeyError Then Me.CheckIntegrityErrorsPtpatient()
        Me.OnptPatientUpdated(New ptPatientEventArgs(Me.rowptPatient, StatementType.Update))
        Me.EndLevelPtpatient()

    End Sub

#End Region 'Update Statement
#Region "Delete Statement"
    Private Sub Delete()
        Dim cmDelete As ReadWriteCommand
        ' Set explicitly, so both the concurrency check and the Updating event see a delete.
        Me.Gx_mode = StatementType.Delete
        Me.CheckOptimisticConcurrencyPtpatient()
        Me.AfterConfirmPtpatient()


        ' The key comes from rowptPatient, which after ReadRowPtpatient is the
        ' CloneOriginalDataRow result with readable values.
        cmDelete = Me.connDefault.GetCommand("DELETE FROM [ptPatient]  WHERE [PatientID] = @PatientID", False)

        If cmDelete.IDbCommand.Parameters.Count = 0 Then
            cmDelete.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If

        cmDelete.ErrorMask = cmDelete.ErrorMask Or ErrorMask.Violation
        cmDelete.SetParameter(0, Me.rowptPatient("PatientID"))

        cmDelete.ExecuteStmt()
        ' CheckDeleteErrorsPtpatient throws for the first child table that still has a row for
        ' this patient. If it finds none, execution continues to the event below.
        If cmDelete.ForeignKeyError Then Me.CheckDeleteErrorsPtpatient()

        Me.OnptPatientUpdated(New ptPatientEventArgs(Me.rowptPatient, StatementType.Delete))
        ' Deletes the working row obtained from CloneOriginalDataRow. The caller's dataset row is
        ' already Deleted and is removed by AcceptChanges after the commit.
        Me.rowptPatient.Delete()
        ' Gx_mode is held at Delete around EndLevelPtpatient and then restored from sMode29.
        Me.sMode29 = Gx_mode
        Me.Gx_mode = StatementType.Delete
        Me.EndLevelPtpatient()
        Me.Gx_mode = Me.sMode29
    End Sub

#End Region 'Delete Statement

#Region "Referential Integrity"
    ''' <summary>
    ''' Probes six child tables in a fixed order with SELECT TOP 1 on the patient's PatientID:
    ''' ptPatientTherapyInfo, ptPatientESS, ptPatientBerlinPos, ptPatientBMI, ptPatientAHI and
    ''' ptPatientStage. The first table with a match raises its own exception, built from the "del"
    ''' resource and the table name. Each probe closes its reader and connection before throwing or
    ''' moving on.
    ''' </summary>
    Private Sub CheckDeleteErrorsPtpatient()

        Dim connCheckDeleteErrors1 As ReadOnlyConnection
        Dim connCheckDeleteErrors2 As ReadOnlyConnection
        Dim connCheckDeleteErrors3 As ReadOnlyConnection
        Dim connCheckDeleteErrors4 As ReadOnlyConnection
        Dim connCheckDeleteErrors5 As ReadOnlyConnection
        Dim connCheckDeleteErrors6 As ReadOnlyConnection
        Dim cmCheckDeleteErrors1 As ReadOnlyCommand
        Dim cmCheckDeleteErrors2 As ReadOnlyCommand
        Dim cmCheckDeleteErrors3 As ReadOnlyCommand
        Dim cmCheckDeleteErrors4 As ReadOnlyCommand
        Dim cmCheckDeleteErrors5 As ReadOnlyCommand
        Dim cmCheckDeleteErrors6 As ReadOnlyCommand
        Dim ptPatientSelectChk1 As IDataReader
        Dim ptPatientSelectChk2 As IDataReader
        Dim ptPatientSelectChk3 As IDataReader
        Dim ptPatientSelectChk4 As IDataReader
        Dim ptPatientSelectChk5 As IDataReader
        Dim ptPatientSelectChk6 As IDataReader

        ' Each probe opens its own read-only connection, separate from connDefault. NOLOCK lets it
        ' see rows that are not yet committed.
        connCheckDeleteErrors5 = Me.dsDefault.GetReadOnlyConnection()
        cmCheckDeleteErrors5 = connCheckDeleteErrors5.GetCommand("SELECT TOP 1 [PatientTherapyInfoID] FROM [ptPatientTherapyInfo] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmCheckDeleteErrors5.IDbCommand.Parameters.Count = 0 Then
            cmCheckDeleteErrors5.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmCheckDeleteErrors5.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelectChk5 = cmCheckDeleteErrors5.FetchData()
        If cmCheckDeleteErrors5.HasMoreRows() Then
            ptPatientSelectChk5.Close()
            dsDefault.CloseConnection(connCheckDeleteErrors5)
            Throw New ptPatientTherapyInfoInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientTherapyInfo"))
        End If
        ptPatientSelectChk5.Close()
        dsDefault.CloseConnection(connCheckDeleteErrors5)

        connCheckDeleteErrors4 = Me.dsDefault.GetReadOnlyConnection()
        cmCheckDeleteErrors4 = connCheckDeleteErrors4.GetCommand("SELECT TOP 1 [PatientESSID] FROM [ptPatientESS] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmCheckDeleteErrors4.IDbCommand.Parameters.Count = 0 Then
            cmCheckDeleteErrors4.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmCheckDeleteErrors4.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelectChk4 = cmCheckDeleteErrors4.FetchData()
        If cmCheckDeleteErrors4.HasMoreRows() Then
            ptPatientSelectChk4.Close()
            dsDefault.CloseConnection(connCheckDeleteErrors4)
            Throw New ptPatientESSInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientESS"))
        End If
        ptPatientSelectChk4.Close()
        dsDefault.CloseConnection(connCheckDeleteErrors4)

        connCheckDeleteErrors3 = Me.dsDefault.GetReadOnlyConnection()
        cmCheckDeleteErrors3 = connCheckDeleteErrors3.GetCommand("SELECT TOP 1 [PatientBerlinPosID] FROM [ptPatientBerlinPos] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmCheckDeleteErrors3.IDbCommand.Parameters.Count = 0 Then
            cmCheckDeleteErrors3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmCheckDeleteErrors3.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelectChk3 = cmCheckDeleteErrors3.FetchData()
        If cmCheckDeleteErrors3.HasMoreRows() Then
            ptPatientSelectChk3.Close()
            dsDefault.CloseConnection(connCheckDeleteErrors3)
            Throw New ptPatientBerlinPosInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientBerlinPos"))
        End If
        ptPatientSelectChk3.Close()
        dsDefault.CloseConnection(connCheckDeleteErrors3)

        connCheckDeleteErrors2 = Me.dsDefault.GetReadOnlyConnection()
        cmCheckDeleteErrors2 = connCheckDeleteErrors2.GetCommand("SELECT TOP 1 [PatientBMIID] FROM [ptPatientBMI] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmCheckDeleteErrors2.IDbCommand.Parameters.Count = 0 Then
            cmCheckDeleteErrors2.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmCheckDeleteErrors2.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelectChk2 = cmCheckDeleteErrors2.FetchData()
        If cmCheckDeleteErrors2.HasMoreRows() Then
            ptPatientSelectChk2.Close()
            dsDefault.CloseConnection(connCheckDeleteErrors2)
            Throw New ptPatientBMIInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientBMI"))
        End If
        ptPatientSelectChk2.Close()
        dsDefault.CloseConnection(connCheckDeleteErrors2)

        connCheckDeleteErrors1 = Me.dsDefault.GetReadOnlyConnection()
        cmCheckDeleteErrors1 = connCheckDeleteErrors1.GetCommand("SELECT TOP 1 [PatientAHIID] FROM [ptPatientAHI] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmCheckDeleteErrors1.IDbCommand.Parameters.Count = 0 Then
            cmCheckDeleteErrors1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmCheckDeleteErrors1.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelectChk1 = cmCheckDeleteErrors1.FetchData()
        If cmCheckDeleteErrors1.HasMoreRows() Then
            ptPatientSelectChk1.Close()
            dsDefault.CloseConnection(connCheckDeleteErrors1)
            Throw New ptPatientAHIInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientAHI"))
        End If
        ptPatientSelectChk1.Close()
        dsDefault.CloseConnection(connCheckDeleteErrors1)

        connCheckDeleteErrors6 = Me.dsDefault.GetReadOnlyConnection()
        cmCheckDeleteErrors6 = connCheckDeleteErrors6.GetCommand("SELECT TOP 1 [PatientStageID] FROM [ptPatientStage] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)

        If cmCheckDeleteErrors6.IDbCommand.Parameters.Count = 0 Then
            cmCheckDeleteErrors6.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        cmCheckDeleteErrors6.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelectChk6 = cmCheckDeleteErrors6.FetchData()
        If cmCheckDeleteErrors6.HasMoreRows() Then
            ptPatientSelectChk6.Close()
            dsDefault.CloseConnection(connCheckDeleteErrors6)
            Throw New ptPatientStageInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientStage"))
        End If
        ptPatientSelectChk6.Close()
        dsDefault.CloseConnection(connCheckDeleteErrors6)

    End Sub

#End Region 'Referential Integrity
#Region "EndLevel Methods"
    Private Sub EndLevelPtpatient()
        ' Cleared after each written row. Delete runs this with Gx_mode held at Delete.
        Me.IsModified = 0
    End Sub

#End Region 'EndLevel Methods

#Region "Data Loading - Normal mode"
    ''' <summary>
    ''' Builds the select for one PatientID into scmdbuf and opens the select5 cursor. With maxRows
    ''' below 0 there is no TOP, and with startRow 0 the query uses TOP maxRows. Any other start
    ''' uses the nested NOT IN paging form explained in ScanStartPtpatient.
    ''' </summary>
    Private Sub ScanByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim records As Integer
        connptPatientSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[PatientID] = @PatientID"
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The page bound here comes from GetInternalRecordCount, which counts the whole
                ' table rather than only rows with this PatientID.
                records = GetInternalRecordCount()
                m_TopRowCount = CInt(IIf(records >= (startRow + maxRows), maxRows, IIf(records >= startRow, records - startRow, 0)))
                If m_TopRowCount = 0 Then Return
                scmdbuf = "SELECT " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientID]  FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[PatientID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientID]  FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientID]) ORDER BY TM1.[PatientID]) ORDER BY TM1.[PatientID]"
            End If
        Else
            scmdbuf = "SELECT " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientID] "
        End If
        cmptPatientSelect5 = connptPatientSelect5.GetCommand(scmdbuf, False)
        If cmptPatientSelect5.IDbCommand.Parameters.Count = 0 Then
            cmptPatientSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", DbType.Int64))
        End If
        ' The key comes from the detached row that FillByPatientID prepared.
        cmptPatientSelect5.SetParameter(0, rowptPatient("PatientID"))
        ptPatientSelect5 = cmptPatientSelect5.FetchData()
        ' RcdFound29 is cleared before ScanLoadPtpatient, which sets it to 1 only when
        ' HasMoreRows, as left by FetchData, shows a first record.
        Me.RcdFound29 = 0
        Me.ScanLoadPtpatient()
        Me.LoadDataPtpatient(maxRows)
    End Sub


    ''' <summary>
    ''' Same shape as ScanByPatientID, filtered on SiteID. Paging here is bounded by the site's own
    ''' row count, and the SiteID parameter comes from the detached row prepared by the caller.
    ''' </summary>
    Private Sub ScanBySiteID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim records As Integer
        connptPatientSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = " WHERE TM1.[SiteID] = @SiteID"
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Example: 12 patients at this site, startRow 10, maxRows 5. Because 12 is less
                ' than 15 but at least 10, m_TopRowCount is 2. With startRow 15 it would be 0, and
                ' the method would return before any query.
                records = GetInternalRecordCountBySiteID(rowptPatient.SiteID)
                m_TopRowCount = CInt(IIf(records >= (startRow + maxRows), maxRows, IIf(records >= startRow, records - startRow, 0)))
                ' Returning here skips LoadDataPtpatient, so the page adds no rows.
                If m_TopRowCount = 0 Then Return
                scmdbuf = "SELECT " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientID]  FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[PatientID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientID]  FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientID]) ORDER BY TM1.[PatientID]) ORDER BY TM1.[PatientID]"
            End If
        Else
            scmdbuf = "SELECT " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientID] "
        End If
        cmptPatientSelect5 = connptPatientSelect5.GetCommand(scmdbuf, False)
        If cmptPatientSelect5.IDbCommand.Parameters.Count = 0 Then
            cmptPatientSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SiteID", DbType.Int64))
        End If
        cmptPatientSelect5.SetParameter(0, rowptPatient("SiteID"))
        ptPatientSelect5 = cmptPatientSelect5.FetchData()
        Me.RcdFound29 = 0
        Me.ScanLoadPtpatient()
        Me.LoadDataPtpatient(maxRows)
    End Sub

    Private Sub ScanStartPtpatient(ByVal startRow As Integer, ByVal maxRows As Integer)

        connptPatientSelect5 = dsDefault.GetReadOnlyConnection()
        m_WhereString = ""
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim records As Integer
                records = GetInternalRecordCount()
                ' Clamps the page to the rows that exist. Example: 25 rows with startRow 20 and
                ' maxRows 10 give 5, and startRow 30 gives 0.
                m_TopRowCount = CInt(IIf(records >= (startRow + maxRows), maxRows, IIf(records >= startRow, records - startRow, 0)))
                If m_TopRowCount = 0 Then Return
                ' The innermost SELECT TOP startRow lists the PatientIDs to skip. The middle
                ' SELECT TOP maxRows takes the next IDs in PatientID order, and the outer select
                ' fetches their full columns. With startRow 20 and maxRows 10, that yields the
                ' 21st to 30th patient by PatientID.
                scmdbuf = "SELECT " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientID]  FROM [ptPatient] TM1 WITH (NOLOCK) WHERE TM1.[PatientID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientID]  FROM [ptPatient] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientID]) ORDER BY TM1.[PatientID]) ORDER BY TM1.[PatientID]"
            End If
        Else
            ' A maxRows below 0, as the unfiltered Fill passes, reads the whole table.
            scmdbuf = "SELECT " & Me.m_SelectString29 & " FROM [ptPatient] TM1 WITH (NOLOCK)" & Me.m_WhereString & " ORDER BY TM1.[PatientID] "
        End If
        cmptPatientSelect5 = connptPatientSelect5.GetCommand(scmdbuf, False)
        ' The whole-table scan has no filter, so no parameter is added.
        ptPatientSelect5 = cmptPatientSelect5.FetchData()
        Me.RcdFound29 = 0
        Me.ScanLoadPtpatient()
        Me.LoadDataPtpatient(maxRows)
    End Sub

    Private Sub ScanNextPtpatient()
        ' Read advances the reader, and its result becomes HasMoreRows, telling ScanLoadPtpatient
        ' whether a record is present.
        cmptPatientSelect5.HasMoreRows = ptPatientSelect5.Read()
        Me.RcdFound29 = 0
        Me.ScanLoadPtpatient()
    End Sub

    Private Sub ScanLoadPtpatient()

        Me.Gx_mode = StatementType.Select
        ' With no record, rowptPatient is left untouched and RcdFound29 stays at the 0 its caller
        ' set, which ends the read loop.
        If Me.cmptPatientSelect5.HasMoreRows Then
            Me.RcdFound29 = 1
            ' Ordinals 0 to 22 follow m_SelectString29 column for column.
            Me.rowptPatient("PatientID") = dsDefault.Db.GetInt64(ptPatientSelect5, 0)
            Me.rowptPatient("PatientFirstName") = dsDefault.Db.GetString(ptPatientSelect5, 1)
            Me.rowptPatient("PatientLastName") = dsDefault.Db.GetString(ptPatientSelect5, 2)
            Me.rowptPatient("PatientDOB") = dsDefault.Db.GetDateTime(ptPatientSelect5, 3)
            Me.rowptPatient("PatientSex") = dsDefault.Db.GetString(ptPatientSelect5, 4)
            Me.rowptPatient("PatientWeight") = dsDefault.Db.GetDecimal(ptPatientSelect5, 5)
            Me.rowptPatient("PatientReferralDate") = dsDefault.Db.GetDateTime(ptPatientSelect5, 6)
            Me.rowptPatient("PatientSleepStudyDate") = dsDefault.Db.GetDateTime(ptPatientSelect5, 7)
            Me.rowptPatient("PatientBMI") = dsDefault.Db.GetDecimal(ptPatientSelect5, 8)
            Me.rowptPatient("PatientESS") = dsDefault.Db.GetDecimal(ptPatientSelect5, 9)
            Me.rowptPatient("PatientBerlinPos") = dsDefault.Db.GetDecimal(ptPatientSelect5, 10)
            Me.rowptPatient("PatientAHI") = dsDefault.Db.GetDecimal(ptPatientSelect5, 11)
            Me.rowptPatient("PatientCurrentStage") = dsDefault.Db.GetString(ptPatientSelect5, 12)
            Me.rowptPatient("PatientCurrentStageOutcome") = dsDefault.Db.GetString(ptPatientSelect5, 13)
            Me.rowptPatient("PatientNotes") = dsDefault.Db.GetString(ptPatientSelect5, 14)
            Me.rowptPatient("PatientIsActive") = dsDefault.Db.GetBoolean(ptPatientSelect5, 15)
            Me.rowptPatient("PatientTherapyInfoSymptoms") = dsDefault.Db.GetString(ptPatientSelect5, 16)
            Me.rowptPatient("PatientTherapyInfoMachineName") = dsDefault.Db.GetString(ptPatientSelect5, 17)
            Me.rowptPatient("PatientTherapyInfoMachineSerial") = dsDefault.Db.GetString(ptPatientSelect5, 18)
            Me.rowptPatient("PatientTherapyInfoMaskIssued") = dsDefault.Db.GetString(ptPatientSelect5, 19)
            Me.rowptPatient("PatientTherapyInfoChinstrap") = dsDefault.Db.GetString(ptPatientSelect5, 20)
            Me.rowptPatient("PatientTherapyInfoGeneralComment") = dsDefault.Db.GetString(ptPatientSelect5, 21)
            Me.rowptPatient("SiteID") = dsDefault.Db.GetInt64(ptPatientSelect5, 22)
        End If
    End Sub


    Private Sub ScanEndPtpatient()

        ' Closes the select5 reader and hands its connection back to the DataStore.
        ' LoadDataPtpatient calls this after the loop whether or not anything was read.
        ptPatientSelect5.Close()
        Me.dsDefault.CloseConnection(Me.connptPatientSelect5)
    End Sub


    Private Sub AfterConfirmPtpatient()
        ' Gx_mode tells handlers whether the row is about to be inserted, updated or deleted.
        Me.OnptPatientUpdating(New ptPatientEventArgs(Me.rowptPatient, Me.Gx_mode))
    End Sub


#End Region 'Data Loading - Normal mode

    Private Sub CreateNewRowPtpatient()
        ' The new row stays detached until AddRowPtpatient adds it. The row created after the last
        ' record is never added.
        Me.rowptPatient = Me.ptPatientSet.ptPatient.NewptPatientRow()
    End Sub
    Private Sub LoadChildPtpatient(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraintOriginalValue As Boolean
        Me.CreateNewRowPtpatient()
        enforceConstraintOriginalValue = Me.ptPatientSet.EnforceConstraints
        ' BeginLoadData suspends notifications, index maintenance and constraint checks while rows
        ' are added. EndLoadData turns them back on and can throw ConstraintException if a loaded
        ' row breaks a table constraint.
        Me.ptPatientSet.ptPatient.BeginLoadData()
        Me.ScanStartPtpatient(startRow, maxRows)
        Me.ptPatientSet.ptPatient.EndLoadData()
        ' Restores EnforceConstraints to the value saved before loading.
        Me.ptPatientSet.EnforceConstraints = enforceConstraintOriginalValue
    End Sub

    Private Sub LoadDataPtpatient(ByVal maxRows As Integer)
        Dim rc As Integer
        rc = 0
        If Me.RcdFound29 <> 0 Then
            ' Reads the current record into rowptPatient again. The scan already loaded it once,
            ' and it is added only once.
            Me.ScanLoadPtpatient()
            ' rc counts rows added. With maxRows -1 it can never equal maxRows, so the loop runs
            ' until the reader ends. Example: maxRows 2 with 3 records adds records 1 and 2, and
            ' record 3 is read into a fresh detached row that is left out.
            While ((rc <> maxRows AndAlso Me.RcdFound29 <> 0))
                rc = rc + 1
                Me.LoadRowPtpatient()
                CreateNewRowPtpatient()
                Me.ScanNextPtpatient()
            End While
        End If
        ' The loop leaves RcdFound29 at 0 when the reader ran out. This puts it back to 1 whenever
        ' a row was added, which FillByPatientID reads as found.
        If rc > 0 Then
            Me.RcdFound29 = 1
        End If
        Me.ScanEndPtpatient()
        ' Leaves rowptPatient on the last row of the table, which may be a row that was there
        ' before this load.
        If ptPatientSet.ptPatient.Count > 0 Then
            rowptPatient = ptPatientSet.ptPatient(ptPatientSet.ptPatient.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same load bracket as LoadChildPtpatient, but no detached row is created here, because the
    ''' caller already made the one holding the key.
    ''' </summary>
    Private Sub LoadByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraintOriginalValue As Boolean
        enforceConstraintOriginalValue = ptPatientSet.EnforceConstraints
        ptPatientSet.ptPatient.BeginLoadData()
        ScanByPatientID(startRow, maxRows)
        ptPatientSet.ptPatient.EndLoadData()
        ptPatientSet.EnforceConstraints = enforceConstraintOriginalValue
        If ptPatientSet.ptPatient.Count > 0 Then
            rowptPatient = ptPatientSet.ptPatient(ptPatientSet.ptPatient.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same bracket again, for the SiteID scan. The caller's detached row supplies the site, and
    ''' paging limits are passed through unchanged.
    ''' </summary>
    Private Sub LoadBySiteID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraintOriginalValue As Boolean
        enforceConstraintOriginalValue = ptPatientSet.EnforceConstraints
        ptPatientSet.ptPatient.BeginLoadData()
        ScanBySiteID(startRow, maxRows)
        ptPatientSet.ptPatient.EndLoadData()
        ptPatientSet.EnforceConstraints = enforceConstraintOriginalValue
        If ptPatientSet.ptPatient.Count > 0 Then
            rowptPatient = ptPatientSet.ptPatient(ptPatientSet.ptPatient.Count - 1)
        End If

    End Sub


#Region "CRUD Support Methods"
    Private Sub AddRowPtpatient()

        ' Attaches the row to the table. While BeginLoadData is in effect, constraints are not
        ' checked until EndLoadData.
        Me.ptPatientSet.ptPatient.AddptPatientRow(Me.rowptPatient)
    End Sub


#End Region 'CRUD Support Methods
#End Region 'CRUD logic for ptPatient

#Region "Helper Methods"

    Private Sub OnptPatientUpdated(ByVal e As ptPatientEventArgs)
        ' RaiseEvent does nothing when no handler is attached.
        RaiseEvent ptPatientUpdated(Me, e)
    End Sub

    Private Sub OnptPatientUpdating(ByVal e As ptPatientEventArgs)
        RaiseEvent ptPatientUpdating(Me, e)
    End Sub

    Protected Sub Cleanup()
        ' Disposes the DataStore built by InitializeMembers. Each public entry point calls this
        ' when it finishes, so the store must be rebuilt before the next operation.
        dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        ' Message resources such as "inex", "lock", "waschg", "noupdate", "del" and "refinterror"
        ' are read from this manager. Table names for those messages come from the "Tables"
        ' resources of this assembly.
        Me.resourceManager = Deklarit.Utils.ResourceManager.Instance
        Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly)
        RcdFound29 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' Each original starts as a fresh Object until ReadRowPtpatient assigns it.
        m__PatientFirstNameOriginal = New Object
        m__PatientLastNameOriginal = New Object
        m__PatientDOBOriginal = New Object
        m__PatientSexOriginal = New Object
        m__PatientWeightOriginal = New Object
        m__PatientReferralDateOriginal = New Object
        m__PatientSleepStudyDateOriginal = New Object
        m__PatientBMIOriginal = New Object
        m__PatientESSOriginal = New Object
        m__PatientBerlinPosOriginal = New Object
        m__PatientAHIOriginal = New Object
        m__PatientCurrentStageOriginal = New Object
        m__PatientCurrentStageOutcomeOriginal = New Object
        m__PatientNotesOriginal = New Object
        m__PatientIsActiveOriginal = New Object
        m__PatientTherapyInfoSymptomsOriginal = New Object
        m__PatientTherapyInfoMachineNameOriginal = New Object
        m__PatientTherapyInfoMachineSerialOriginal = New Object
        m__PatientTherapyInfoMaskIssuedOriginal = New Object
        m__PatientTherapyInfoChinstrapOriginal = New Object
        m__PatientTherapyInfoGeneralCommentOriginal = New Object
        m__SiteIDOriginal = New Object
        _Condition = False
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' A transaction whose Connection is Nothing can no longer be used, as after a commit or
        ' rollback. It is replaced by whatever the thread's named data slot holds, which may
        ' itself be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = DirectCast(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


#End Region

#Region "Attributes"
    ''' <summary>
    ''' Built per operation by InitializeMembers and disposed by Cleanup. It hands out the read-only
    ''' and read-write connections and the parameter objects used throughout.
    ''' </summary>
    Private dsDefault As DataStore


    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ''' <summary>
    ''' Original column values of the row being saved, captured by ReadRowPtpatient and compared by
    ''' CheckOptimisticConcurrencyPtpatient. For added rows they hold the current values instead.
    ''' </summary>
    Private m__PatientFirstNameOriginal As Object
    Private m__PatientLastNameOriginal As Object
    Private m__PatientDOBOriginal As Object
    Private m__PatientSexOriginal As Object
    Private m__PatientWeightOriginal As Object
    Private m__PatientReferralDateOriginal As Object
    Private m__PatientSleepStudyDateOriginal As Object
    Private m__PatientBMIOriginal As Object
    Private m__PatientESSOriginal As Object
    Private m__PatientBerlinPosOriginal As Object
    Private m__PatientAHIOriginal As Object
    Private m__PatientCurrentStageOriginal As Object
    Private m__PatientCurrentStageOutcomeOriginal As Object
    Private m__PatientNotesOriginal As Object
    Private m__PatientIsActiveOriginal As Object
    Private m__PatientTherapyInfoSymptomsOriginal As Object
    Private m__PatientTherapyInfoMachineNameOriginal As Object
    Private m__PatientTherapyInfoMachineSerialOriginal As Object
    Private m__PatientTherapyInfoMaskIssuedOriginal As Object
    Private m__PatientTherapyInfoChinstrapOriginal As Object
    Private m__PatientTherapyInfoGeneralCommentOriginal As Object
    Private m__SiteIDOriginal As Object

    ''' <summary>
    ''' Carries a detected difference from one comparison If to the next in the concurrency check.
    ''' </summary>
    Private _Condition As Boolean

#Region "Cursor Related Variables"
    ''' <summary>
    ''' 0 or 1: whether the last scan step produced a record. After LoadDataPtpatient, it records
    ''' whether any row was added.
    ''' </summary>
    Private RcdFound29 As Short
    ''' <summary>
    ''' Set to 0 by Initialize and by EndLevelPtpatient after each written row.
    ''' </summary>
    Private IsModified As Short
    ''' <summary>
    ''' Rows the requested page can hold. At zero, the scan returns without querying.
    ''' </summary>
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' SQL text assembled by the Scan methods before GetCommand is called.
    ''' </summary>
    Private scmdbuf As String
    ''' <summary>
    ''' Filter clause of the current scan, beginning with WHERE, or blank for the whole table. It is
    ''' repeated inside the paging subqueries.
    ''' </summary>
    Private m_WhereString As String
    ''' <summary>
    ''' Joins the NOT IN clause onto the filter: WHERE when the filter is blank, AND otherwise.
    ''' </summary>
    Private sWhereSep As String
    ''' <summary>
    ''' Last value read by either GetInternal count method.
    ''' </summary>
    Private recordCount As Integer
#End Region 'Cursor Related Variables

#Region "Stream Variables"
    ''' <summary>
    ''' True while the row being processed in Update is a deletion.
    ''' </summary>
    Private _Gxremove As Boolean
#End Region 'Stream Variables

#Region "SQL Connection - Command Objects"

    ''' <summary>
    ''' Used only by GetInternalRecordCountBySiteID, which opens and closes it within the call.
    ''' </summary>
    Private connptPatientSelect1 As ReadOnlyConnection
    Private cmptPatientSelect1 As ReadOnlyCommand

    Private ptPatientSelect1 As IDataReader

#End Region 'SQL Connection - Command Objects

#Region "SQL Connection - Command Objects"

    ''' <summary>
    ''' Used only by GetInternalRecordCount, including its calls from the paging branches of the
    ''' scans.
    ''' </summary>
    Private connptPatientSelect2 As ReadOnlyConnection
    Private cmptPatientSelect2 As ReadOnlyCommand

    Private ptPatientSelect2 As IDataReader

#End Region 'SQL Connection - Command Objects


#Region "SQL Connection - Command Objects"


    ''' <summary>
    ''' Read-write connection opened in Update. It carries the transaction, the UPDLOCK select and
    ''' every insert, update and delete.
    ''' </summary>
    Private connDefault As ReadWriteConnection


#End Region 'SQL Connection - Command Objects


#Region "SQL Connection - Command Objects"

    ''' <summary>
    ''' The scan cursor: opened by a Scan method, advanced by ScanNextPtpatient and closed by
    ''' ScanEndPtpatient.
    ''' </summary>
    Private connptPatientSelect5 As ReadOnlyConnection
    Private cmptPatientSelect5 As ReadOnlyCommand

    Private ptPatientSelect5 As IDataReader

#End Region 'SQL Connection - Command Objects
    ''' <summary>
    ''' Holds Gx_mode while it is temporarily overridden.
    ''' </summary>
    Private sMode29 As StatementType
    ''' <summary>
    ''' Kind of statement for the row in hand. ReadRowPtpatient sets it from the row state,
    ''' ScanLoadPtpatient forces it to Select, and Delete forces it to Delete.
    ''' </summary>
    Private Gx_mode As StatementType
#End Region 'Attributes

    ''' <summary>
    ''' Represents the exception that is thrown when PatientID does not reference an existing row in the ptPatient table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientNotFoundException : Inherits Deklarit.DataNotFoundException

        ''' <summary>
        ''' Thrown by Fill with a patientID when FillByPatientID finds no matching row.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        ''' <summary>
        ''' Deserialization constructor that a Serializable exception needs. Every exception class
        ''' below repeats the same four constructors.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Represents the exception that is thrown when SiteID does not reference an existing row in the ptSite table.
    ''' </summary>
    <Serializable()> _
    Public Class ptSiteForeignKeyNotFoundException : Inherits Deklarit.ForeignKeyNotFoundException

        ''' <summary>
        ''' Thrown by CheckIntegrityErrorsPtpatient when no ptSite row has the SiteID being written.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when a referential integrity error occurs on the ptPatient table.
    ''' </summary>
    <Serializable()> _
    Public Class ForeignKeyNotFoundException : Inherits Deklarit.ForeignKeyNotFoundException

        ''' <summary>
        ''' Inside this adapter, the name ForeignKeyNotFoundException resolves to this nested class
        ''' rather than the Deklarit base. It is thrown when the database reports a foreign key
        ''' error even though the ptSite row exists.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row is accessed for change/delete with Optimistic Concurrency Control and has been locked by another transaction.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientDataLockedException : Inherits Deklarit.DataLockedException

        ''' <summary>
        ''' Thrown when the UPDLOCK select reports the row as locked.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row is accessed for change/delete with Optimistic Concurrency Control and has been modified by another transaction.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientDataChangedException : Inherits Deklarit.DataChangedException

        ''' <summary>
        ''' Thrown when the row no longer exists, or any column differs from the original captured
        ''' in ReadRowPtpatient.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row to delete is referenced as a foreign key to the ptPatientTherapyInfo table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientTherapyInfoInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        ''' <summary>
        ''' Thrown when ptPatientTherapyInfo still has a row for the patient; it is the first table
        ''' probed.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row to delete is referenced as a foreign key to the ptPatientESS table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientESSInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        ''' <summary>
        ''' Thrown when ptPatientESS still has a row for the patient; it is probed second.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row to delete is referenced as a foreign key to the ptPatientBerlinPos table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientBerlinPosInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        ''' <summary>
        ''' Thrown when ptPatientBerlinPos still has a row for the patient; it is probed third.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row to delete is referenced as a foreign key to the ptPatientBMI table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientBMIInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        ''' <summary>
        ''' Thrown when ptPatientBMI still has a row for the patient; it is probed fourth.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row to delete is referenced as a foreign key to the ptPatientAHI table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientAHIInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        ''' <summary>
        ''' Thrown when ptPatientAHI still has a row for the patient; it is probed fifth.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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
    ''' Represents the exception that is thrown when the row to delete is referenced as a foreign key to the ptPatientStage table.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientStageInvalidDeleteException : Inherits Deklarit.InvalidDeleteException

        ''' <summary>
        ''' Thrown when ptPatientStage still has a row for the patient; it is probed last.
        ''' </summary>
        Public Sub New()
            MyBase.New()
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

End Class
