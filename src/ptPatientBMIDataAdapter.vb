' Moves rows of the ptPatientBMI table between SQL Server and a typed ptPatientBMIDataSet. It
' reads the whole table, one reading by id, the readings of one patient, or a page of any of
' these, and it writes inserts, updates and deletes. Every public method first rebuilds its
' working state through InitializeMembers and ends with Cleanup, which disposes that call's
' DataStore; only Transaction and the cached fill parameters carry over between calls. Reads go
' through one detached buffer row, rowptPatientBMI: a scan fills it from the reader, adds it to
' the table, then swaps in a fresh buffer for the next record. Update writes all changed rows in
' one transaction, checks each updated or deleted row against its original values under an update
' lock, and raises Updating before and Updated after each statement.
Imports Deklarit.Utils
Imports Deklarit.Data
Imports System.Globalization

''' <summary>
''' Serves both the framework IDataAdapter contract and the project's IptPatientBMIDataAdapter.
''' Calls on one instance share the fields below, so overlapping calls on the same instance would
''' overwrite each other's state.
''' </summary>
Public Class ptPatientBMIDataAdapter
    Implements System.Data.IDataAdapter, IptPatientBMIDataAdapter

    ''' <summary>
    ''' The set that loads fill and that Update writes from. InitializeMembers replaces it with an
    ''' empty set, and each public method then points it at the caller's dataset.
    ''' </summary>
    Private ptPatientBMISet As ptPatientBMIDataSet
    ''' <summary>
    ''' Outer transaction handed to the read-write connection in Update. Initialize fills it from a
    ''' thread data slot when it is unset or no longer has a connection.
    ''' </summary>
    Dim daCurrentTransaction As System.Data.IDbTransaction

    ' loaded rows
    Private rowptPatientBMI As ptPatientBMIDataSet.ptPatientBMIRow

    ''' <summary>
    ''' Created on first use by GetFillParameters and kept for the adapter's lifetime. A Value set
    ''' on it changes what the parameterless Fill loads on every later call.
    ''' </summary>
    Private fillDataParameters() As System.Data.Common.DbParameter

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Column list shared by every scan query. Its order matches the ordinals 0 to 3 that
    ''' ScanLoadPtpatientbmi reads, so a reorder here needs the same reorder there.
    ''' </summary>
    Private ReadOnly m_SelectString34 As String = "TM1.[PatientBMIID], TM1.[BMI], TM1.[PatientBMIDate], TM1.[PatientID]"
    Public Event ptPatientBMIUpdated As ptPatientBMIUpdateEventHandler
    Public Event ptPatientBMIUpdating As ptPatientBMIUpdateEventHandler

    ' Online Variables
    Dim RcdFound34 As Short
    Dim IsModified As Short
    Dim recordCount As Integer
    ''' <summary>
    ''' Number of rows a requested page can still hold, worked out from the record count. It is only
    ''' compared with zero, to skip the page query.
    ''' </summary>
    Dim m_TopRowCount As Integer
    ''' <summary>
    ''' Working SQL text of the current scan; m_WhereString holds its filter, and sWhereSep is the
    ''' word that joins the paging condition to that filter.
    ''' </summary>
    Dim scmdbuf As String
    Dim m_WhereString As String
    Dim sWhereSep As String
    ''' <summary>
    ''' True while the row being written by Update is a deletion; set by ReadRowPtpatientbmi.
    ''' </summary>
    Dim _Gxremove As Boolean
    ''' <summary>
    ''' Created for each call in InitializeMembers and disposed in Cleanup, so it never outlives one
    ''' public method call.
    ''' </summary>
    Private dsDefault As Deklarit.Data.DataStore
    Private resourceManager As Resources.ResourceManager
    Private resourceManagerTables As Resources.ResourceManager
    ''' <summary>
    ''' The Select1 fields serve the per-patient count, the Select2 fields the whole-table count,
    ''' and the Select5 fields every row scan.
    ''' </summary>
    Private connptPatientBMISelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmptPatientBMISelect1 As Deklarit.Data.ReadOnlyCommand
    Private ptPatientBMISelect1 As System.Data.IDataReader
    Private connptPatientBMISelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmptPatientBMISelect2 As Deklarit.Data.ReadOnlyCommand
    Private ptPatientBMISelect2 As System.Data.IDataReader
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private connptPatientBMISelect5 As Deklarit.Data.ReadOnlyConnection
    Private cmptPatientBMISelect5 As Deklarit.Data.ReadOnlyCommand
    Private ptPatientBMISelect5 As System.Data.IDataReader
    ''' <summary>
    ''' Statement kind of the current row. It travels with the Updating event, and the concurrency
    ''' check uses it to skip inserts.
    ''' </summary>
    Private Gx_mode As System.Data.StatementType
    Private sMode34 As System.Data.StatementType


    ''' <summary>
    ''' Values the row held when it was loaded, compared with the database before an update or
    ''' delete. For added rows they are the current values.
    ''' </summary>
    Private m__BMIOriginal As Object
    Private m__PatientBMIDateOriginal As Object
    Private m__PatientIDOriginal As Object



    ''' <summary>
    ''' Initialize runs before the DataStore is built, so Transaction is already resolved from the
    ''' thread slot. The DataStore is given the same slot name and the configured connection string.
    ''' </summary>
    Private Sub InitializeMembers()
        ' Placeholder set; callers immediately replace it with their own dataset.
        ptPatientBMISet = New ptPatientBMIDataSet()
        Me.Initialize()
        Me.dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    '--- System.Data.IDataAdapter

    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' The getter always returns Passthrough, and the setter discards its value, so the
            ' action cannot be changed.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
            ' intentionally left blank
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            ' Fixed at Ignore in the same way; assignments are discarded.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
            ' intentionally left blank
        End Set
    End Property

    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new empty collection is built on each read, so mappings added to it are not kept
            ' and are never applied.
            Dim ITMC As System.Data.Common.DataTableMappingCollection = New System.Data.Common.DataTableMappingCollection()
            Return ITMC
        End Get
    End Property

	'<summary>
	' Return the tables of a DataSet.
	'</summary>
	'<returns>A DataTable array holding the DataSet's tables</returns>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        ' Returns the dataset's existing tables in order, with no database access; schemaType is
        ' not used. Example: a set with two tables gives an array with upper bound 1 and length 2.
        Dim tables(dataSet.Tables.Count - 1) As System.Data.DataTable
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

	'<summary>
	' Fill a ptPatientBMIDataSet with values from a DataRecord.
	'</summary>
	'<param name="dataRecord">the <c>IDataRecord</c> from wich values are read into the <c>ptPatientBMIDataSet</c></param>
	'<param name="dataSet"> The <c>ptPatientBMIDataSet</c> to fill with records</param>
    Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBMIDataSet, ByVal dataRecord As System.Data.IDataRecord) As Integer
        ' Only the PatientBMIID column of the record is used. The reading is reloaded from the
        ' database by that id, so other values in the record have no effect.
        Return Fill(dataSet, CLng(dataRecord("PatientBMIID")))
    End Function

	'<summary>
	' Fill a ptPatientBMIDataSet with values from a DataRow.
	'</summary>
	'<param name="dataRecord">the <c>DataRow</c> from wich values are read into the <c>ptPatientBMIDataSet</c></param>
	'<param name="dataSet"> The <c>ptPatientBMIDataSet</c> to fill with records</param>
    Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBMIDataSet, ByVal dataRecord As System.Data.DataRow) As Integer
        ' Same as the IDataRecord overload: the id is taken from the row with CLng, and the
        ' reading is fetched again from the database.
        Return Fill(dataSet, CLng(dataRecord("PatientBMIID")))
		
    End Function

	'<summary>
	' Fill a ptPatientBMIDataSet with values from the database.
	'</summary>
	'<param name="dataSet"> The <c>ptPatientBMIDataSet</c> to fill with records</param>
    Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBMIDataSet, ByVal patientBMIID As Long) As Integer Implements IptPatientBMIDataAdapter.Fill
        ' A missing reading throws here, unlike FillByPatientBMIID, which returns False. The
        ' return value is the number of rows added.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' The resource managers used to build the message are set by InitializeMembers inside
        ' FillByPatientBMIID, so the throw depends on that call having run first.
        If (FillByPatientBMIID(dataSet, patientBMIID) = False) Then
			Throw New ptPatientBMINotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatientBMI")))
        End If
        ' Example: the table held 3 rows and the reading was found, so 4 - 3 gives 1.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	'<summary>
	' Fill a ptPatientBMIDataSet with values from the database.
	'</summary>
	'<param name="dataSet"> The <c>ptPatientBMIDataSet</c> to fill with records</param>
    Public Overridable Overloads Function Fill(ByVal dataSet As ptPatientBMIDataSet) As Integer Implements IptPatientBMIDataAdapter.Fill
        ' Once GetFillParameters has been called, this loads only the reading whose id is in the
        ' first parameter's Value and throws if it is absent. A Value that is set must hold text that
        ' Long.Parse accepts. Without one every reading is loaded.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' A Value of Nothing counts as unset, so the branch below loads the whole table.
        If Not Me.fillDataParameters Is Nothing AndAlso Not Me.fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
        Else
            Try
                InitializeMembers()
                ptPatientBMISet = dataSet
                ' startRow 0 and maxRows -1 select every row with no TOP clause.
                LoadChildPtpatientbmi(0, -1)
                ' Marks the loaded rows Unchanged, so a later Update on the same set does not
                ' write them back.
                dataSet.AcceptChanges()
            Finally
                ' Runs even when the load throws, so the DataStore is always disposed.
                Cleanup()
            End Try
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	' Fill an ptPatientBMIDataSet with values from the database.
	'<returns>True if value found, False if not found </returns>
    Public Overridable Overloads Function FillByPatientBMIID(ByVal dataSet As ptPatientBMIDataSet, ByVal patientBMIID As Long) As Boolean Implements IptPatientBMIDataAdapter.FillByPatientBMIID

		' InitializeMembers replaces ptPatientBMISet, so the caller's dataset is assigned only
		' after it.
		InitializeMembers()
		ptPatientBMISet = dataSet

	    ' This buffer row is not added to the table. It only carries the id into the query
	    ' parameter that ScanByPatientBMIID reads from it.
	    rowptPatientBMI = ptPatientBMISet.ptPatientBMI.NewptPatientBMIRow()
        rowptPatientBMI.PatientBMIID = patientBMIID
        Try
            ' With maxRows -1 there is no TOP clause; at most one row can match a key.
            LoadByPatientBMIID(0, -1)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        ' LoadDataPtpatientbmi leaves RcdFound34 at 1 only when it added at least one row, so 0
        ' here means no reading has this id.
        If RcdFound34 = 0 Then
            Return False
        End If
        Return True
    End Function

	' Fill an ptPatientBMIDataSet with values from the database.
    Public Overridable Overloads Function FillByPatientID(ByVal dataSet As ptPatientBMIDataSet, ByVal patientID As Long) As Integer Implements IptPatientBMIDataAdapter.FillByPatientID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        ptPatientBMISet = dataSet

        rowptPatientBMI = ptPatientBMISet.ptPatientBMI.NewptPatientBMIRow()
        ' The buffer row carries the patient id into the parameter that ScanByPatientID reads.
        rowptPatientBMI.PatientID = patientID
        Try
            LoadByPatientID(0, -1)
            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try
        ' Number of readings added for the patient; 0 when the patient has none.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	' Fill an ptPatientBMIDataSet with values from the database.
    Public Overridable Overloads Function FillPageByPatientID(ByVal dataSet As ptPatientBMIDataSet, ByVal patientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientBMIDataAdapter.FillPageByPatientID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        ptPatientBMISet = dataSet
        rowptPatientBMI = ptPatientBMISet.ptPatientBMI.NewptPatientBMIRow()
        rowptPatientBMI.PatientID = patientID
        Try
            ' The paging branch in ScanByPatientID counts only this patient's readings to decide
            ' whether the page is empty.
            LoadByPatientID(startRow, maxRows)
            dataSet.AcceptChanges()

        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	' Get count from database.
    Public Overridable Overloads Function GetRecordCountByPatientID(ByVal patientID As Long) As Integer Implements IptPatientBMIDataAdapter.GetRecordCountByPatientID
        Try
            InitializeMembers()
            ' InitializeMembers must run first, because it creates the DataStore the count query
            ' uses.
            Return GetInternalRecordCountByPatientID(patientID)

        Finally
            Cleanup()
        End Try
    End Function

	' Get count from database.
    Private Function GetInternalRecordCountByPatientID(ByVal patientID As Long) As Integer

        Me.connptPatientBMISelect1 = dsDefault.GetReadOnlyConnection()
        ' NOLOCK reads without waiting on writers, so rows changed by open transactions may be
        ' counted.
        Me.cmptPatientBMISelect1 = connptPatientBMISelect1.GetCommand("SELECT COUNT(*) FROM [ptPatientBMI] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
        ' A parameter is added only when the command has none yet, so a command returned with its
        ' parameter already attached is reused as it is.
        If Me.cmptPatientBMISelect1.IDbCommand.Parameters.Count = 0 Then
			Me.cmptPatientBMISelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
        End If
        Me.cmptPatientBMISelect1.SetParameter(0, patientID)
        Me.ptPatientBMISelect1 = Me.cmptPatientBMISelect1.FetchData
        ' Reads a DBNull result as zero.
        If Me.ptPatientBMISelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = Me.ptPatientBMISelect1.GetInt32(0)
        End If
        Me.ptPatientBMISelect1.Close()
        ' Closes the reader before returning the connection to the DataStore.
        dsDefault.CloseConnection(connptPatientBMISelect1)
        Return recordCount
    End Function

    ' <summary>
    ' Fill a DataSet with values from the database.
    ' </summary>
    ' <param name="dataSet"> The <c>DataSet</c> to fill with records</param>
    Public Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As System.Int32 Implements System.Data.IDataAdapter.Fill, IptPatientBMIDataAdapter.Fill
        ' TryCast gives Nothing for a plain DataSet, which sends the call down the merge path
        ' below.
        ptPatientBMISet = TryCast(dataSet, ptPatientBMIDataSet)
        ' Is the parameter a ptPatientBMIDataSet?
        If Not ptPatientBMISet Is Nothing Then
            Return Fill(ptPatientBMISet)
        End If
        ' A fresh typed set is filled, either with every reading or with the one selected by the
        ' fill parameters, and then merged into the caller's set.
        ptPatientBMISet = New ptPatientBMIDataSet()
        Fill(ptPatientBMISet)
        dataSet.Merge(ptPatientBMISet)
        ' Counts the rows of the typed table, not the rows the merge changed in the caller's set.
        Return ptPatientBMISet.Tables(0).Rows.Count
    End Function

    '--- public methods

	' Fill a ptPatientBMIDataSet with a page of values from the database.
	'<param name="dataSet"> The <c>ptPatientBMIDataSet</c> to fill with records</param>
	'<param name="startRow">The first row to return from the recordset, 0 based starting from first row of result</param>
	'<param name="maxRows">The maximum rows of the recordset to return. If -1 all rows from startRow will be returned</param>
    Public Overridable Overloads Function FillPage(ByVal dataSet As ptPatientBMIDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptPatientBMIDataAdapter.FillPage
        ' Example: startRow 20 and maxRows 10 against 25 readings add the 5 readings ranked 21 to
        ' 25 by id.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        ptPatientBMISet = dataSet
        Try
            ' The page bounds go through to ScanStartPtpatientbmi, which builds a TOP / NOT IN
            ' query when startRow is above zero.
            LoadChildPtpatientbmi(startRow, maxRows)
            dataSet.AcceptChanges()
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

	' Get count from database.
    Public Overridable Overloads Function GetRecordCount() As Integer Implements IptPatientBMIDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()

        Finally
            Cleanup()
        End Try
    End Function

	' Get count from database.
    Private Function GetInternalRecordCount() As Integer

        Me.connptPatientBMISelect2 = dsDefault.GetReadOnlyConnection()
        ' Counts the whole table with NOLOCK, so rows in open transactions can be included.
        Me.cmptPatientBMISelect2 = connptPatientBMISelect2.GetCommand("SELECT COUNT(*) FROM [ptPatientBMI] WITH (NOLOCK) ", False)
        Me.ptPatientBMISelect2 = Me.cmptPatientBMISelect2.FetchData
        ' Reads a DBNull result as zero.
        If Me.ptPatientBMISelect2.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = Me.ptPatientBMISelect2.GetInt32(0)
        End If
        Me.ptPatientBMISelect2.Close()
        dsDefault.CloseConnection(connptPatientBMISelect2)
        Return recordCount
    End Function

    ' <summary>
    ' Get the Fill parameters used to overload the Fill method associated with the
    '		Fill User-defined method
    ' </summary>
    ' <returns>An array containing the parameters that must be used when invoking the Fill method associated with the Fill User-defined method.</returns>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        ' The parameter is built only once. Later calls return the same array, so callers can set
        ' its Value and then call Fill.
        If Me.fillDataParameters Is Nothing Then
            ' Gets the SqlClient provider factory, so the parameter's type matches the provider
            ' that DataStore uses.
            Dim factory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param As System.Data.Common.DbParameter
            param = factory.CreateParameter
            ' The parameter has no Value until the caller sets one, and the parameterless Fill
            ' treats it as unset until then.
            param.ParameterName = "PatientBMIID"
            param.DbType = System.Data.DbType.Int64
            Me.fillDataParameters = New System.Data.Common.DbParameter() {param}
        End If
        Return Me.fillDataParameters
    End Function

	' <summary>
	' 	Update a DataSet in the database.
	'</summary>	
	'<param name="dataSet"> The <c>DataSet</c> to be updated</param>
    Public Overridable Overloads Function Update(ByVal dataSet As System.Data.DataSet) As System.Int32 Implements System.Data.IDataAdapter.Update, IptPatientBMIDataAdapter.Update
        ' InitializeMembers comes before the connection request, because it creates the DataStore
        ' that hands out the connection.
        InitializeMembers()
        ptPatientBMISet = TryCast(dataSet, ptPatientBMIDataSet)
        ' The connection is tied to the outer transaction when one is set.
        Me.connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        If Not (ptPatientBMISet Is Nothing) Then
            Dim row As ptPatientBMIDataSet.ptPatientBMIRow
            Try
                ' Every row of this call is written inside this one transaction.
                connDefault.BeginTransaction()
                For Each row In ptPatientBMISet.ptPatientBMI
                    rowptPatientBMI = row
                    ' Unchanged rows are skipped.
                    If (Helpers.IsRowChanged(rowptPatientBMI)) Then
                        ' Must run before the branch. It sets Gx_mode, the original values and
                        ' _Gxremove, and for deletions it swaps the buffer for a clone.
                        ReadRowPtpatientbmi()
                        ' Added rows are inserted; other changed rows are deleted or updated
                        ' depending on _Gxremove.
                        If rowptPatientBMI.RowState = System.Data.DataRowState.Added Then
                            Call InsertPtpatientbmi()
                        Else
                            If (_Gxremove) Then
                                Call Delete()
                            Else
                                Call UpdatePtpatientbmi()
                            End If
                        End If
                    End If
                Next
                ' The commit comes before AcceptChanges, so the dataset marks rows Unchanged, and
                ' drops deleted ones, only once the database has kept them.
                connDefault.Commit()
                dataSet.AcceptChanges()
            Catch ex As Exception
                ' Undoes every row written in this call. The dataset keeps its pending changes
                ' because AcceptChanges was not reached, but inserted rows already written keep
                ' the ids assigned to them.
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            ' A set that is not a ptPatientBMIDataSet is rejected after the connection was taken,
            ' so Cleanup runs before the throw.
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If
        ' Returns 0 on every successful path, whatever the number of rows written.
        Return 0
    End Function

    ' Load rows from an DataRecord to a DataSet
    Private Sub LoadRowPtpatientbmi()
        ' The buffer row already holds the reader's values; adding it to the table is all that
        ' remains.
        AddRowPtpatientbmi()
    End Sub


    ' Read driver table ptPatientBMI 
    Private Sub ReadRowPtpatientbmi()
        ' Maps the row state to the statement kind used by the concurrency check and the events.
        Gx_mode = Deklarit.Utils.Mode.FromRowState(rowptPatientBMI.RowState)
        ' A deleted row's current values cannot be read, so the time-stripping only runs for other
        ' states.
        If rowptPatientBMI.RowState <> System.Data.DataRowState.Deleted Then
            ' Clears the time of day before the write, so the stored date and the concurrency
            ' comparison ignore the time.
            rowptPatientBMI.Item("PatientBMIDate") = Deklarit.Utils.DateTimeUtil.ResetTimeObject(rowptPatientBMI.Item("PatientBMIDate"))
        End If

        ' An added row has no Original version, so its current values stand in for the originals.
        If (rowptPatientBMI.RowState <> System.Data.DataRowState.Added) Then
            m__BMIOriginal = rowptPatientBMI("BMI", System.Data.DataRowVersion.Original)
            m__PatientBMIDateOriginal = rowptPatientBMI("PatientBMIDate", System.Data.DataRowVersion.Original)
            m__PatientIDOriginal = rowptPatientBMI("PatientID", System.Data.DataRowVersion.Original)
        Else
            m__BMIOriginal = rowptPatientBMI.Item("BMI")
            m__PatientBMIDateOriginal = rowptPatientBMI.Item("PatientBMIDate")
            m__PatientIDOriginal = rowptPatientBMI.Item("PatientID")
        End If
        _Gxremove = (rowptPatientBMI.RowState = System.Data.DataRowState.Deleted)
        If (_Gxremove) Then
            ' The delete and concurrency queries read key and values from the buffer, and a
            ' deleted row has no readable current values, so the buffer becomes a clone carrying
            ' the original values.
            rowptPatientBMI = CType(Deklarit.Utils.DataSetUtil.CloneOriginalDataRow(rowptPatientBMI), ptPatientBMIDataSet.ptPatientBMIRow)
        End If
    End Sub

    ' Check for child records in detail items by primary key 
    Private Sub CheckIntegrityErrorsPtpatientbmi()
        ' Runs only after a foreign key error, and checks whether the row's PatientID exists in
        ' ptPatient.
        Dim connCheck As Deklarit.Data.ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        Dim cmd34 As Deklarit.Data.ReadOnlyCommand = connCheck.GetCommand("SELECT [PatientID] FROM [ptPatient] WITH (NOLOCK) WHERE [PatientID] = @PatientID ", False)
        If cmd34.IDbCommand.Parameters.Count = 0 Then
            cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
        End If
        cmd34.SetParameter(0, rowptPatientBMI.Item("PatientID"))
        Dim cur34 As System.Data.IDataReader = cmd34.FetchData()
        ' No matching patient row gives the patient-specific exception. The connection is closed
        ' before the throw.
        If Not cmd34.HasMoreRows Then
            cur34.Close()
            dsDefault.CloseConnection(connCheck)
			Throw New ptPatientForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptPatient")))
        End If
        cur34.Close()
        dsDefault.CloseConnection(connCheck)
        ' Reached when the patient exists, so every call ends in an exception. The unqualified
        ' name resolves to the nested ForeignKeyNotFoundException declared below.
        Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
    End Sub


    ''' <summary>
    ''' Reloads the buffer row by its PatientBMIID and sets RcdFound34 to 1 or 0.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        Dim connGet As Deklarit.Data.ReadOnlyConnection = dsDefault.GetReadOnlyConnection
        Dim cmd34 As Deklarit.Data.ReadOnlyCommand
        cmd34 = connGet.GetCommand("SELECT [PatientBMIID], [BMI], [PatientBMIDate], [PatientID] FROM [ptPatientBMI] WITH (NOLOCK) WHERE [PatientBMIID] = @PatientBMIID ", False)
        If cmd34.IDbCommand.Parameters.Count = 0 Then
            cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIID", System.Data.DbType.Int64))
        End If
        cmd34.SetParameter(0, rowptPatientBMI.Item("PatientBMIID"))
        Dim cur34 As System.Data.IDataReader = cmd34.FetchData()
        If cmd34.HasMoreRows Then
            RcdFound34 = 1
            rowptPatientBMI.Item("PatientBMIID") = dsDefault.Db.GetInt64(cur34, 0)
            rowptPatientBMI.Item("BMI") = dsDefault.Db.GetDecimal(cur34, 1)
            rowptPatientBMI.Item("PatientBMIDate") = dsDefault.Db.GetDateTime(cur34, 2)
            rowptPatientBMI.Item("PatientID") = dsDefault.Db.GetInt64(cur34, 3)
            ' Gx_mode is saved, set to Select and restored, so its value is the same after the
            ' read.
            sMode34 = Gx_mode
            Gx_mode = System.Data.StatementType.Select
            Gx_mode = sMode34

        Else
            RcdFound34 = 0
        End If
        cur34.Close()
        dsDefault.CloseConnection(connGet)

    End Sub


    ' Check optimistic concurrency control
    Private Sub CheckOptimisticConcurrencyPtpatientbmi()
        ' An insert has no stored row to compare with, so the check is skipped.
        If (Gx_mode <> System.Data.StatementType.Insert) Then
            Dim cmd34 As Deklarit.Data.ReadWriteCommand
            ' UPDLOCK on the read-write connection, inside the Update transaction, holds the row
            ' until commit or rollback. Nobody else can change it between this check and the
            ' write.
            cmd34 = connDefault.GetCommand("SELECT [PatientBMIID], [BMI], [PatientBMIDate], [PatientID] FROM [ptPatientBMI] WITH (UPDLOCK) WHERE [PatientBMIID] = @PatientBMIID ", False)
            If cmd34.IDbCommand.Parameters.Count = 0 Then
                cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIID", System.Data.DbType.Int64))
            End If
            cmd34.SetParameter(0, rowptPatientBMI.Item("PatientBMIID"))
            Dim cur34 As System.Data.IDataReader = cmd34.FetchData()
            ' A row locked by another session raises the locked exception instead of being
            ' compared.
            If (cmd34.Locked) Then
                cur34.Close()
				Throw New ptPatientBMIDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptPatientBMI")))
            End If
            ' A missing row or any differing column raises DataChanged. Example: loaded with BMI
            ' 24.5, but another user saved 25.1, so Equals fails and the write is refused. Dates
            ' are compared with ObjectDateEquals.
            If (Not cmd34.HasMoreRows OrElse (Not (Me.m__BMIOriginal.Equals(dsDefault.Db.GetDecimal(cur34, 1)))) OrElse (Not (Deklarit.Utils.DateTimeUtil.ObjectDateEquals(Me.m__PatientBMIDateOriginal, dsDefault.Db.GetDateTime(cur34, 2))) OrElse (Not (Me.m__PatientIDOriginal.Equals(dsDefault.Db.GetInt64(cur34, 3)))))) Then
                cur34.Close()
				Throw New ptPatientBMIDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptPatientBMI")))
            End If
            cur34.Close()

        End If
    End Sub


    ' Insert into ptPatientBMI 
    Private Sub InsertPtpatientbmi()
        Dim cmd34 As Deklarit.Data.ReadWriteCommand

        ' For inserts Gx_mode is Insert, so the check returns at once.
        CheckOptimisticConcurrencyPtpatientbmi()
        ' Updating is raised before the parameters are read from the buffer, so values a handler
        ' puts on e.Row are the ones written.
        AfterConfirmPtpatientbmi()
        ' The database assigns PatientBMIID, so the insert leaves it out, and the same batch
        ' returns the new identity.
        cmd34 = connDefault.GetCommand("INSERT INTO [ptPatientBMI] ([BMI], [PatientBMIDate], [PatientID]) VALUES (@BMI, @PatientBMIDate, @PatientID); SELECT SCOPE_IDENTITY()", False)
        If (cmd34.IDbCommand.Parameters.Count = 0) Then
            cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@BMI", System.Data.DbType.Currency))
            cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIDate", System.Data.DbType.Date))
            cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
        End If
        ' After execution, the ForeignKeyError and DupKey flags below are checked.
        cmd34.ErrorMask = cmd34.ErrorMask Or ErrorMask.NoFKRetrieve
        cmd34.ErrorMask = cmd34.ErrorMask Or ErrorMask.NoDupRetrieve
        cmd34.SetParameter(0, rowptPatientBMI.Item("BMI"))
        cmd34.SetParameterDateObject(1, rowptPatientBMI.Item("PatientBMIDate"))
        cmd34.SetParameter(2, rowptPatientBMI.Item("PatientID"))
        Dim cur34 As System.Data.IDataReader = cmd34.FetchData()
        If Not (cmd34.ForeignKeyError OrElse cmd34.DupKey) Then
            ' SCOPE_IDENTITY comes back as a numeric value, so it is read as Decimal and
            ' converted. The buffer is the caller's row, so the caller sees the new id.
            rowptPatientBMI.PatientBMIID = Convert.ToInt64(cur34.GetDecimal(0))
            cur34.Close()
        End If
        If (cmd34.ForeignKeyError) Then
            ' CheckIntegrityErrorsPtpatientbmi always throws, so a foreign key failure never
            ' reaches the Updated event.
            Me.CheckIntegrityErrorsPtpatientbmi()
        End If
        If (cmd34.DupKey) Then
            cur34.Close()
            Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
        End If
        ' Updated is raised only after the insert succeeded without key errors.
        OnptPatientBMIUpdated(New ptPatientBMIEventArgs(rowptPatientBMI, System.Data.StatementType.Insert))
        EndLevelPtpatientbmi()
    End Sub

    ' Update 
    Private Sub UpdatePtpatientbmi()
        ' Checks concurrency, then raises Updating, then writes; the same order as the insert.
        CheckOptimisticConcurrencyPtpatientbmi()
        AfterConfirmPtpatientbmi()
        Dim Cmd34 As Deklarit.Data.ReadWriteCommand
        ' The key is only used to find the row and is never changed by the update.
        Cmd34 = connDefault.GetCommand("UPDATE [ptPatientBMI] SET [BMI]=@BMI, [PatientBMIDate]=@PatientBMIDate, [PatientID]=@PatientID  WHERE [PatientBMIID] = @PatientBMIID", False)
        If (Cmd34.IDbCommand.Parameters.Count = 0) Then
            Cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@BMI", System.Data.DbType.Currency))
            Cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIDate", System.Data.DbType.Date))
            Cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
            Cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIID", System.Data.DbType.Int64))
        End If
        Cmd34.ErrorMask = Cmd34.ErrorMask Or ErrorMask.NoFKRetrieve
        Cmd34.SetParameter(0, rowptPatientBMI.Item("BMI"))
        Cmd34.SetParameterDateObject(1, rowptPatientBMI.Item("PatientBMIDate"))
        Cmd34.SetParameter(2, rowptPatientBMI.Item("PatientID"))
        Cmd34.SetParameter(3, rowptPatientBMI.Item("PatientBMIID"))
        Cmd34.ExecuteStmt()
        ' A PatientID with no matching patient ends in an exception from
        ' CheckIntegrityErrorsPtpatientbmi.
        If (Cmd34.ForeignKeyError) Then
            CheckIntegrityErrorsPtpatientbmi()
        End If
        OnptPatientBMIUpdated(New ptPatientBMIEventArgs(rowptPatientBMI, System.Data.StatementType.[Update]))
        EndLevelPtpatientbmi()
    End Sub


    ' Delete from ptPatientBMI 
    Private Sub Delete()
        ' Set before the check, so the check runs and the Updating event reports Delete.
        Gx_mode = System.Data.StatementType.Delete
        Dim Cmd34 As Deklarit.Data.ReadWriteCommand
        CheckOptimisticConcurrencyPtpatientbmi()
        AfterConfirmPtpatientbmi()
        Cmd34 = connDefault.GetCommand("DELETE FROM [ptPatientBMI]  WHERE [PatientBMIID] = @PatientBMIID", False)
        If (Cmd34.IDbCommand.Parameters.Count = 0) Then
            Cmd34.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIID", System.Data.DbType.Int64))
        End If
        Cmd34.ErrorMask = Cmd34.ErrorMask Or ErrorMask.NoFKRetrieve
        Cmd34.SetParameter(0, rowptPatientBMI.Item("PatientBMIID"))
        Cmd34.ExecuteStmt()
        ' Updated is raised before the buffer row is marked deleted, so handlers still see its
        ' values.
        OnptPatientBMIUpdated(New ptPatientBMIEventArgs(rowptPatientBMI, System.Data.StatementType.Delete))
        rowptPatientBMI.Delete()
        ' The save and restore around EndLevelPtpatientbmi leave Gx_mode as Delete.
        sMode34 = Gx_mode
        Gx_mode = System.Data.StatementType.Delete
        EndLevelPtpatientbmi()
        Gx_mode = sMode34
    End Sub


    ' Close recordset 
    Private Sub EndLevelPtpatientbmi()
        ' Resets the modified flag after each write.
        IsModified = 0
    End Sub


    ' Scan by primary key
    Private Sub ScanByPatientBMIID(ByVal startRow As Integer, ByVal maxRows As Integer)

        ' Row scans all use the Select5 fields; ScanEndPtpatientbmi closes them.
        Me.connptPatientBMISelect5 = dsDefault.GetReadOnlyConnection()
        Me.m_WhereString = " WHERE TM1.[PatientBMIID] = @PatientBMIID"
        Dim count As Integer
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID]"
            Else
                ' An empty filter would join the paging condition with WHERE; this filter is not
                ' empty, so AND is used.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Counts the whole table, not only rows with this id, to decide whether the page
                ' can hold anything.
                count = Me.GetInternalRecordCount()
                ' Example: count 25, startRow 20, maxRows 10: 25 >= 30 fails and 25 >= 20 holds,
                ' so 5. With count 15 the result is 0 and the scan returns early.
                m_TopRowCount = CInt(IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0)))

                If m_TopRowCount = 0 Then ' no rows can be returned
                    ' Returns before any query runs, so no rows are added and RcdFound34 stays 0.
                    Return
                End If

                ' Takes the ids in the filter that are not among the first startRow ids, keeps the
                ' first maxRows of them, and selects those rows ordered by id. Example: startRow
                ' 20 and maxRows 10 give ranks 21 to 30.
                scmdbuf = "SELECT " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & " WHERE TM1.[PatientBMIID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBMIID] " & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[PatientBMIID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientBMIID] " & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID]) ORDER BY TM1.[PatientBMIID]) ORDER BY TM1.[PatientBMIID]"
            End If
        Else
            ' A negative maxRows loads every match and ignores startRow.
            scmdbuf = "SELECT " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID] "
        End If

        Me.cmptPatientBMISelect5 = connptPatientBMISelect5.GetCommand(scmdbuf, False)
        If Me.cmptPatientBMISelect5.IDbCommand.Parameters.Count = 0 Then
            Me.cmptPatientBMISelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientBMIID", System.Data.DbType.Int64))
        End If
        ' The key comes from the buffer row prepared by the caller.
        Me.cmptPatientBMISelect5.SetParameter(0, rowptPatientBMI.Item("PatientBMIID"))
        Me.ptPatientBMISelect5 = Me.cmptPatientBMISelect5.FetchData()
        ' RcdFound34 is cleared, then ScanLoadPtpatientbmi copies the first record if the command
        ' reports one. LoadDataPtpatientbmi loops from there.
        RcdFound34 = 0
        ScanLoadPtpatientbmi()
        LoadDataPtpatientbmi(maxRows)
    End Sub

    ' Scan by PatientID
    Private Sub ScanByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)

        Me.connptPatientBMISelect5 = dsDefault.GetReadOnlyConnection()
        ' Same paging scheme as the key scan, filtered on PatientID.
        Me.m_WhereString = " WHERE TM1.[PatientID] = @PatientID"
        Dim count As Integer
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID]"
            Else
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Only this patient's readings are counted, so the early return reflects the
                ' patient's own total.
                count = Me.GetInternalRecordCountByPatientID(rowptPatientBMI.PatientID)
                m_TopRowCount = CInt(IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0)))

                If m_TopRowCount = 0 Then ' no rows can be returned
                    Return
                End If

                scmdbuf = "SELECT " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & " WHERE TM1.[PatientBMIID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBMIID] " & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[PatientBMIID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientBMIID] " & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID]) ORDER BY TM1.[PatientBMIID]) ORDER BY TM1.[PatientBMIID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID] "
        End If

        Me.cmptPatientBMISelect5 = connptPatientBMISelect5.GetCommand(scmdbuf, False)
        If Me.cmptPatientBMISelect5.IDbCommand.Parameters.Count = 0 Then
            Me.cmptPatientBMISelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PatientID", System.Data.DbType.Int64))
        End If
        ' The patient id comes from the buffer row set up by FillByPatientID or
        ' FillPageByPatientID.
        Me.cmptPatientBMISelect5.SetParameter(0, rowptPatientBMI.Item("PatientID"))
        Me.ptPatientBMISelect5 = Me.cmptPatientBMISelect5.FetchData()
        RcdFound34 = 0
        ScanLoadPtpatientbmi()
        LoadDataPtpatientbmi(maxRows)
    End Sub

    ' Start a Scan from the beginning
    Private Sub ScanStartPtpatientbmi(ByVal startRow As Integer, ByVal maxRows As Integer)

        Me.connptPatientBMISelect5 = dsDefault.GetReadOnlyConnection()
        ' No filter: every reading is in scope.
        Me.m_WhereString = ""
        Dim count As Integer
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID]"
            Else
                ' The filter is empty, so sWhereSep becomes WHERE, and the paging query below
                ' writes WHERE directly.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Example: 8 readings in the table and startRow 10 give a count below startRow, so
                ' the page is 0 and nothing is queried.
                count = Me.GetInternalRecordCount()
                m_TopRowCount = CInt(IIf(count >= startRow + maxRows, maxRows, IIf(count >= startRow, count - startRow, 0)))

                If m_TopRowCount = 0 Then ' no rows can be returned
                    Return
                End If
                ' Same TOP / NOT IN scheme as the filtered scans, with no filter.
                scmdbuf = "SELECT " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & " WHERE TM1.[PatientBMIID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBMIID] " & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & " WHERE TM1.[PatientBMIID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientBMIID] " & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID]) ORDER BY TM1.[PatientBMIID]) ORDER BY TM1.[PatientBMIID]"
            End If
        Else
            scmdbuf = "SELECT " & m_SelectString34 & " FROM [ptPatientBMI] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[PatientBMIID] "
        End If

        ' The query has no parameters, so none are added.
        Me.cmptPatientBMISelect5 = connptPatientBMISelect5.GetCommand(scmdbuf, False)
        Me.ptPatientBMISelect5 = Me.cmptPatientBMISelect5.FetchData()
        RcdFound34 = 0
        ScanLoadPtpatientbmi()
        LoadDataPtpatientbmi(maxRows)
    End Sub

    ' Next record from Scan
    Private Sub ScanNextPtpatientbmi()
        ' Advances the reader and stores the result in HasMoreRows, which ScanLoadPtpatientbmi
        ' tests.
        Me.cmptPatientBMISelect5.HasMoreRows = Me.ptPatientBMISelect5.Read()
        ' Cleared first, so RcdFound34 stays 0 once the reader is exhausted.
        RcdFound34 = 0
        ScanLoadPtpatientbmi()
    End Sub

    ' Position record from Scan
    Private Sub ScanLoadPtpatientbmi()
        ' Marks the buffer as read, not written.
        Gx_mode = System.Data.StatementType.Select
        ' Copies the four columns by ordinal into the buffer row, in the order of
        ' m_SelectString34.
        If Me.cmptPatientBMISelect5.HasMoreRows Then
            RcdFound34 = 1
            rowptPatientBMI.Item("PatientBMIID") = dsDefault.Db.GetInt64(Me.ptPatientBMISelect5, 0)
            rowptPatientBMI.Item("BMI") = dsDefault.Db.GetDecimal(Me.ptPatientBMISelect5, 1)
            rowptPatientBMI.Item("PatientBMIDate") = dsDefault.Db.GetDateTime(Me.ptPatientBMISelect5, 2)
            rowptPatientBMI.Item("PatientID") = dsDefault.Db.GetInt64(Me.ptPatientBMISelect5, 3)
        End If
    End Sub

    ' End a Scan from the beginning
    Private Sub ScanEndPtpatientbmi()
        ' Closes the scan reader and returns its connection.
        Me.ptPatientBMISelect5.Close()
        dsDefault.CloseConnection(connptPatientBMISelect5)
    End Sub

    ' After conflicts are checked and before values are saved
    Private Sub AfterConfirmPtpatientbmi()
        ' Raised after the concurrency check and before the SQL runs, carrying the buffer row and
        ' Gx_mode.
        OnptPatientBMIUpdating(New ptPatientBMIEventArgs(rowptPatientBMI, Gx_mode))
    End Sub


    ''' <summary>
    ''' Creates a detached row from the target table to serve as the next scan buffer.
    ''' </summary>
    Private Sub CreateNewRowPtpatientbmi()
        ' create buffer row for new add
        rowptPatientBMI = ptPatientBMISet.ptPatientBMI.NewptPatientBMIRow()
    End Sub

    ' Load all rows from ptPatientBMI 
    Private Sub LoadChildPtpatientbmi(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' The buffer must exist before the scan starts, because the first record is copied into
        ' it.
        CreateNewRowPtpatientbmi()

        ' EnforceConstraints is saved here and restored after EndLoadData.
        Dim enforceConstraints As Boolean = ptPatientBMISet.EnforceConstraints
        ' BeginLoadData suspends notifications, index upkeep and constraints while rows are added.
        ptPatientBMISet.ptPatientBMI.BeginLoadData()

        ScanStartPtpatientbmi(startRow, maxRows)
        ptPatientBMISet.ptPatientBMI.EndLoadData()
        ptPatientBMISet.EnforceConstraints = enforceConstraints
    End Sub


    ' Load all table's rows from DataRecord 
    Private Sub LoadDataPtpatientbmi(ByVal maxRows As Integer)
        ' Example: maxRows -1 never equals count, so every record is loaded; maxRows 10 stops
        ' after 10; maxRows 0 stops at once.
        Dim count As Integer = 0
        If RcdFound34 <> 0 Then
            ' Copies the current record into the buffer again before the first add.
            ScanLoadPtpatientbmi()
            While (RcdFound34 <> 0) AndAlso (count <> maxRows)
                count = count + 1
                LoadRowPtpatientbmi()
                ' A fresh buffer row is created for each record, so rows already added are not
                ' overwritten.
                CreateNewRowPtpatientbmi()
                ScanNextPtpatientbmi()
            End While
        End If
        ' The loop always ends with RcdFound34 at 0 when records ran out, so it is set back to 1
        ' if any row was added.
        If (count > 0) Then
            RcdFound34 = 1
        End If
        ' Reached only when the scan did not return early, and closes the reader and its
        ' connection.
        ScanEndPtpatientbmi()
        ' Afterwards the buffer points at the last row of the table. With an empty table it stays
        ' the detached row.
        If (ptPatientBMISet.ptPatientBMI.Count > 0) Then
            rowptPatientBMI = ptPatientBMISet.ptPatientBMI.Item(ptPatientBMISet.ptPatientBMI.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Loads by key between BeginLoadData and EndLoadData and restores EnforceConstraints, as
    ''' LoadChildPtpatientbmi does.
    ''' </summary>
    Private Sub LoadByPatientBMIID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraints As Boolean = ptPatientBMISet.EnforceConstraints
        ptPatientBMISet.ptPatientBMI.BeginLoadData()

        ScanByPatientBMIID(startRow, maxRows)
        ptPatientBMISet.ptPatientBMI.EndLoadData()
        ptPatientBMISet.EnforceConstraints = enforceConstraints
        ' Also covers the early-return path, where LoadDataPtpatientbmi never ran.
        If (ptPatientBMISet.ptPatientBMI.Count > 0) Then
            rowptPatientBMI = ptPatientBMISet.ptPatientBMI.Item(ptPatientBMISet.ptPatientBMI.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same as LoadByPatientBMIID but scans by PatientID.
    ''' </summary>
    Private Sub LoadByPatientID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim enforceConstraints As Boolean = ptPatientBMISet.EnforceConstraints
        ptPatientBMISet.ptPatientBMI.BeginLoadData()

        ScanByPatientID(startRow, maxRows)
        ptPatientBMISet.ptPatientBMI.EndLoadData()
        ptPatientBMISet.EnforceConstraints = enforceConstraints
        If (ptPatientBMISet.ptPatientBMI.Count > 0) Then
            rowptPatientBMI = ptPatientBMISet.ptPatientBMI.Item(ptPatientBMISet.ptPatientBMI.Count - 1)
        End If
    End Sub


    ' Add row
    Private Sub AddRowPtpatientbmi()
        ' Attaches the filled buffer to the table; the caller then creates a new buffer.
        ptPatientBMISet.ptPatientBMI.AddptPatientBMIRow(rowptPatientBMI)
    End Sub


    ' Event Raiser
    Private Sub OnptPatientBMIUpdated(ByVal e As ptPatientBMIEventArgs)
        ' ptPatientBMIUpdatedEvent is the hidden delegate field VB declares for the event, and it
        ' is Nothing while no handler is attached.
        If Not (ptPatientBMIUpdatedEvent Is Nothing) Then
            RaiseEvent ptPatientBMIUpdated(Me, e)
        End If
    End Sub


    ' Event Raiser
    Private Sub OnptPatientBMIUpdating(ByVal e As ptPatientBMIEventArgs)
        ' Same guard for the Updating event's hidden delegate field.
        If Not (ptPatientBMIUpdatingEvent Is Nothing) Then
            RaiseEvent ptPatientBMIUpdating(Me, e)
        End If
    End Sub

    ' common cleanup at the end of every public method
    ' close connections used to read tables
    Protected Sub Cleanup()
        ' Disposes the DataStore created by InitializeMembers. Each public method creates a new
        ' one before it uses the database.
        Me.dsDefault.Dispose()
    End Sub

    ' Initialize Member Variables
    Private Sub Initialize()
        Me.resourceManager = Deklarit.Utils.ResourceManager.Instance
		' Table display names used in exception messages come from the "Tables" resources of this
		' assembly.
		Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        RcdFound34 = 0
        scmdbuf = ""
        recordCount = 0
        _Gxremove = False
        ' Placeholders until ReadRowPtpatientbmi stores the real original values.
        m__BMIOriginal = New Object()
        m__PatientBMIDateOriginal = New Object()
        m__PatientIDOriginal = New Object()
        IsModified = 0
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
        ' A transaction with no connection has already been committed or rolled back, so it is
        ' replaced by the one stored in the thread's named slot. An empty slot leaves it Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub


    ' Event argument class
    Public Class ptPatientBMIEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Statement kind the event refers to: Insert, Update or Delete, or the current mode for
        ''' Updating.
        ''' </summary>
        Private m_statementType As System.Data.StatementType
        Private m_dataRow As ptPatientBMIDataSet.ptPatientBMIRow

        Public Sub New(ByVal row As ptPatientBMIDataSet.ptPatientBMIRow, ByVal statementType As System.Data.StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As System.Data.StatementType
            Get
                Return Me.m_statementType
            End Get
        End Property

        ''' <summary>
        ''' Settable, so a handler can swap the row object held by the arguments.
        ''' </summary>
        Public Property Row() As ptPatientBMIDataSet.ptPatientBMIRow
            Get
                Return Me.m_dataRow
            End Get
            Set(ByVal Value As ptPatientBMIDataSet.ptPatientBMIRow)
                Me.m_dataRow = Value
            End Set
        End Property

    End Class

    ' Exceptions
    <Serializable()> _
    Public Class ptPatientBMINotFoundException
        Inherits Deklarit.DataNotFoundException

        ''' <summary>
        ''' Raised by Fill when no reading has the requested id.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub 'New

        ''' <summary>
        ''' Serialization constructor, so the exception can be rebuilt when deserialized.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub 'New
    End Class

    ''' <summary>
    ''' Raised when a written PatientID has no row in ptPatient.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientForeignKeyNotFoundException
        Inherits Deklarit.ForeignKeyNotFoundException

        Public Sub New()
            MyBase.New()
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub 'New

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub 'New
    End Class

    ''' <summary>
    ''' Shares its name with the Deklarit base class, so the unqualified name inside the adapter
    ''' refers to this nested class.
    ''' </summary>
    <Serializable()> _
    Public Class ForeignKeyNotFoundException
        Inherits Deklarit.ForeignKeyNotFoundException

        Public Sub New()
            MyBase.New()
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub 'New

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub 'New
    End Class

    ''' <summary>
    ''' Raised when the concurrency read finds the row locked.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientBMIDataLockedException
        Inherits Deklarit.DataLockedException


        Public Sub New()
            MyBase.New()
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub 'New

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub 'New
    End Class

    ''' <summary>
    ''' Raised when the stored row is missing or differs from the originals.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientBMIDataChangedException
        Inherits Deklarit.DataChangedException


        Public Sub New()
            MyBase.New()
        End Sub 'New

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub 'New

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub 'New

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub 'New
    End Class

    ''' <summary>
    ''' Signature shared by the Updating and Updated events; the sender is the adapter.
    ''' </summary>
    Public Delegate Sub ptPatientBMIUpdateEventHandler(ByVal sender As Object, ByVal e As ptPatientBMIEventArgs)

End Class
