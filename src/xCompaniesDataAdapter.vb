' Loads rows of the xCompanies SQL Server table into a typed xCompaniesDataSet and writes that
' table's changed rows back. Rows can be loaded all at once, by CompanyID, by CompanyTypeID, or as
' a page ordered by CompanyID. Each public call first runs InitializeMembers to reset the shared
' per-call fields and build a fresh DataStore, and ends with Cleanup disposing that store. Loading
' builds SQL in a Scan method, and LoadDataXcompanies copies each record into a new row through
' the shared field rowxCompanies. Update walks the changed rows in one transaction, checking
' optimistic concurrency under an update lock and raising the Updating and Updated events around
' each INSERT, UPDATE or DELETE.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Diagnostics
Imports System.Globalization
Imports System.Resources
Imports System.Runtime.Serialization

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' The state of the current operation lives in instance fields that every public call resets, so
''' calls on one instance rely on running one after another rather than overlapping.
''' </summary>
Public Class xCompaniesDataAdapter
    Implements IDataAdapter
    Implements IxCompaniesDataAdapter

    ''' <summary>
    ''' The dataset being filled or updated. Each public call replaces it with the caller's set
    ''' right after InitializeMembers, so the instance created there is only a placeholder.
    ''' </summary>
    Private xCompaniesSet As xCompaniesDataSet
    ''' <summary>
    ''' Handed to GetReadWriteConnection by Update. Initialize refills it from the thread data slot
    ''' when it is Nothing or has no Connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' The current row. During a load it is the detached row being filled before LoadRowXcompanies
    ''' adds it. During Update it is the row being written, or for a deleted row the clone of its
    ''' original values. Its CompanyID or CompanyTypeID supplies the parameter of every keyed query.
    ''' </summary>
    Private rowxCompanies As xCompaniesDataSet.xCompaniesRow
    ''' <summary>
    ''' Created on first use by GetFillParameters. Fill(dataSet) checks element 0 to decide between
    ''' a keyed load and a full load.
    ''' </summary>
    Private fillDataParameters As System.Data.Common.DbParameter()

    ''' <summary>
    ''' Nothing else is set up here, because InitializeMembers builds the DataStore and resource
    ''' managers at the start of every call.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initialize runs before the DataStore is built, so the transaction is taken from the thread
    ''' data slot before any connection exists. Each call gets its own DataStore, which Cleanup
    ''' disposes when the call ends.
    ''' </summary>
    Private Sub InitializeMembers()
        Me.xCompaniesSet = New xCompaniesDataSet
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    End Sub

    ''' <summary>
    ''' Setting this before Update makes the value reach GetReadWriteConnection. Initialize
    ''' overwrites it only when it is Nothing or its Connection is Nothing.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal value As IDbTransaction)
            Me.daCurrentTransaction = value
        End Set
    End Property

#Region " Public Properties "

    ''' <summary>
    ''' The getter always reports Passthrough and the setter discards the value, so this adapter
    ''' ignores mapping settings.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The getter always reports Ignore and the setter discards the value.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' A new, empty collection is built on each read, so any mapping a caller adds to it is not
    ''' kept and is never used by Fill.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New System.Data.Common.DataTableMappingCollection
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns the tables already present in dataSet, and schemaType plays no part. No query runs.
    ''' A dataset with no tables yields Dim schema(-1), which is an empty array.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As System.Data.SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim schema(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(schema, 0)
        Return schema
    End Function

    ''' <summary>
    ''' Fill the xCompanies table of an xCompaniesDataSet based on the values of a dataRecord.
    ''' </summary>
    ''' <param name="dataRecord">A data record containing the key values for the xCompaniesDataSet.xCompanies table</param>
    ''' <returns>The number of rows added</returns>
    ''' <remarks>All the key fields must be present on the data record.</remarks>
    Public Overridable Function Fill(ByVal dataSet As xCompaniesDataSet, ByVal dataRecord As IDataRecord) As Integer
        ' CLng converts whatever the record holds in CompanyID. A DBNull there makes the
        ' conversion throw before any query runs.
        Return Fill(dataSet, CLng(dataRecord("CompanyID")))

    End Function

    ''' <summary>
    ''' Fill the xCompanies table of an xCompaniesDataSet based on the values of a data row.
    ''' </summary>
    ''' <param name="dataRecord">A data row containing the key values for the xCompaniesDataSet.xCompanies table</param>
    ''' <returns>The number of rows added</returns>
    ''' <remarks>All the key fields must be present on the data row.</remarks>
    Public Overridable Function Fill(ByVal dataSet As xCompaniesDataSet, ByVal dataRecord As DataRow) As Integer
        ' Same key extraction as the IDataRecord overload. A row without a CompanyID column throws
        ' from the DataRow indexer.
        Return Fill(dataSet, CLng(dataRecord("CompanyID")))

    End Function

    ''' <summary>
    ''' Fill the xCompanies table of an xCompaniesDataSet based on the values of its primary key.
    ''' </summary>
    ''' <param name="companyID">Value for the CompanyID column to be filled in</param>
    ''' <returns>The number of rows added</returns>
    Public Overridable Function Fill(ByVal dataSet As xCompaniesDataSet, ByVal companyID As Int64) As Integer Implements IxCompaniesDataAdapter.Fill
        ' Rows already in the table are subtracted from the result, so the return value counts
        ' only the rows this call added. For example, 3 rows before and 1 loaded returns 4 - 3 =
        ' 1.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' FillByCompanyID returns False when RcdFound7 stayed 0. That result becomes an exception
        ' whose text is the "inex" resource formatted with the table's display name.
        If (Not FillByCompanyID(dataSet, companyID)) Then
            Throw New xCompaniesNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCompanies")))
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fill the xCompanies table of an xCompaniesDataSet based on a hierarchy of foreign keys.
    ''' </summary>
    ''' <returns>The number of rows added</returns>
    ''' <remarks>All rows of the xCompaniesDataSet.xCompanies table will be selected.</remarks>
    Public Overridable Function Fill(ByVal dataSet As xCompaniesDataSet) As Integer Implements IxCompaniesDataAdapter.Fill

        ' Set once GetFillParameters has been called. When parameter 0 holds a value, Fill
        ' loads only the company with that ID, and throws xCompaniesNotFoundException if there is none.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Once a caller has set a value on the parameter returned by GetFillParameters, the load
        ' becomes a keyed one. The value is parsed from its ToString form, so Int64 42 becomes
        ' "42" and then 42L. The keyed Fill throws when no company has that ID.
        If (Me.fillDataParameters IsNot Nothing AndAlso Me.fillDataParameters(0).Value IsNot Nothing) Then
            Return Fill(dataSet, Long.Parse(Me.fillDataParameters(0).Value.ToString()))
        End If

        ' InitializeMembers sits inside the Try, so Cleanup disposes the DataStore even when
        ' initialization or the load throws.
        Try
            ' Initialize general members
            Me.InitializeMembers()

            ' Initialize dataset...
            Me.xCompaniesSet = dataSet

            ' ...and load new rows into the dataset
            Me.LoadChildXcompanies(0, -1)


            ' Marks the loaded rows Unchanged so a later Update does not see them as inserts. The
            ' call covers the whole dataset, so edits already pending in it are accepted too.
            dataSet.AcceptChanges()
        Finally
            ' Do some cleanup
            Me.Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fill the xCompanies table of an xCompaniesDataSet based on the values of its primary key.
    ''' </summary>
    ''' <param name="companyID">The CompanyID column to be filled in</param>
    ''' <param name="dataSet">An xCompaniesDataSet instance.</param>
    ''' <returns>True if a row existed in the table, false if no rows exist with the specified key values</returns>
    Public Overridable Function FillByCompanyID(ByVal dataSet As xCompaniesDataSet, ByVal companyID As Int64) As Boolean Implements IxCompaniesDataAdapter.FillByCompanyID
        ' The DataStore is created before the Try here, so an exception in these setup lines is
        ' not followed by Cleanup.
        Me.InitializeMembers()
        Me.xCompaniesSet = dataSet
        ' A detached row that only carries the key into ScanByCompanyID. ScanLoadXcompanies then
        ' overwrites its columns, and LoadRowXcompanies adds it to the table.
        Me.rowxCompanies = Me.xCompaniesSet.xCompanies.NewxCompaniesRow

        ' Fill all kind of keys so that xCompanies row can be copied into xCompanies
        Me.rowxCompanies.CompanyID = companyID

        Try
            ' Start row 0 and maxRows -1 select the unpaged query, so every record with this
            ' CompanyID is read.
            Me.LoadByCompanyID(0, -1)


            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try

        ' LoadDataXcompanies sets RcdFound7 back to 1 after reading at least one row, even though
        ' the final ScanNextXcompanies reset it to 0. The flag therefore reports whether the key
        ' was found.
        If (Me.RcdFound7 = 0) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fill the xCompanies table of an xCompaniesDataSet based on the values of a foreign key.
    ''' </summary>
    ''' <param name="companyTypeID">The CompanyTypeID column to be filled in</param>
    ''' <param name="dataSet">An xCompaniesDataSet instance.</param>
    ''' <returns>The number of rows added</returns>
    Public Overridable Function FillByCompanyTypeID(ByVal dataSet As xCompaniesDataSet, ByVal companyTypeID As Int64) As Integer Implements IxCompaniesDataAdapter.FillByCompanyTypeID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()
        Me.xCompaniesSet = dataSet
        ' The carrier row's CompanyTypeID feeds both the scan's parameter and, when paging, the
        ' row count used to size the page.
        Me.rowxCompanies = Me.xCompaniesSet.xCompanies.NewxCompaniesRow

        ' Fill all kind of keys so that xCompanies row can be copied into xCompanies
        Me.rowxCompanies.CompanyTypeID = companyTypeID

        Try
            Me.LoadByCompanyTypeID(0, -1)


            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try

        ' Counts only rows added by this call, even though AcceptChanges above touched the whole
        ' dataset.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fill a range of xCompanies rows of an xCompaniesDataSet based on the values of a foreign key.
    ''' </summary>
    ''' <param name="startRow">First row to be retrieved (0 = first row).</param>
    ''' <param name="maxRows">Number of rows to be retrieved. if greater than the number of available rows everything
    '''from startRow to the end is retrieved. Pass -1 to retrieve all rows.</param>
    ''' <param name="companyTypeID">The CompanyTypeID column to be filled in</param>
    ''' <param name="dataSet">An xCompaniesDataSet instance.</param>
    ''' <returns>The number of rows added</returns>
    Public Overridable Function FillPageByCompanyTypeID(ByVal dataSet As xCompaniesDataSet, ByVal companyTypeID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxCompaniesDataAdapter.FillPageByCompanyTypeID
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.InitializeMembers()
        Me.xCompaniesSet = dataSet
        ' Same carrier-row setup as FillByCompanyTypeID. Only the paging arguments passed below
        ' differ.
        Me.rowxCompanies = Me.xCompaniesSet.xCompanies.NewxCompaniesRow

        ' Fill all kind of keys so that xCompanies row can be copied into xCompanies
        Me.rowxCompanies.CompanyTypeID = companyTypeID

        Try
            ' Example: startRow 10 and maxRows 5 skip the first ten matching CompanyIDs in
            ' ascending order and load at most the next five.
            Me.LoadByCompanyTypeID(startRow, maxRows)


            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCountByCompanyTypeID(ByVal companyTypeID As Int64) As Integer Implements IxCompaniesDataAdapter.GetRecordCountByCompanyTypeID
        ' Even a count query gets a fresh DataStore and disposes it afterwards through Cleanup.
        Try
            Me.InitializeMembers()
            Return Me.GetInternalRecordCountByCompanyTypeID(companyTypeID)
        Finally
            Me.Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Uses its own Select1 connection, command and reader fields. ScanByCompanyTypeID calls it
    ''' while building a paged query, before the scan's Select5 reader is opened, and the separate
    ''' fields keep the two from overwriting each other.
    ''' </summary>
    Private Function GetInternalRecordCountByCompanyTypeID(ByVal companyTypeID As Int64) As Integer
        Me.connxCompaniesSelect1 = Me.dsDefault.GetReadOnlyConnection
        ' NOLOCK reads without shared locks, so the count can include rows that other transactions
        ' have not committed.
        Me.cmxCompaniesSelect1 = Me.connxCompaniesSelect1.GetCommand("SELECT COUNT(*) FROM [xCompanies] WITH (NOLOCK) WHERE [CompanyTypeID] = @CompanyTypeID ", False)

        ' Parameters are added only when the command has none, so a command that already carries
        ' them does not get a second set.
        If (Me.cmxCompaniesSelect1.IDbCommand.Parameters.Count = 0) Then
            Me.cmxCompaniesSelect1.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
        End If

        Me.cmxCompaniesSelect1.SetParameter(0, companyTypeID)
        Me.xCompaniesSelect1 = Me.cmxCompaniesSelect1.FetchData
        ' A DBNull result maps to 0 instead of failing in GetInt32.
        If (Me.xCompaniesSelect1.IsDBNull(0)) Then
            Me.recordCount = 0
        Else
            Me.recordCount = Me.xCompaniesSelect1.GetInt32(0)
        End If

        ' The reader is closed before its connection is handed back to the DataStore.
        Me.xCompaniesSelect1.Close()
        Me.dsDefault.CloseConnection(Me.connxCompaniesSelect1)
        Return Me.recordCount
    End Function

    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxCompaniesDataAdapter.Fill
        ' A typed set is filled in place. Any other DataSet is filled through a temporary typed
        ' set and then merged.
        Me.xCompaniesSet = TryCast(dataSet, xCompaniesDataSet)
        If (Not Me.xCompaniesSet Is Nothing) Then
            Return Me.Fill(Me.xCompaniesSet)
        Else
            Me.xCompaniesSet = New xCompaniesDataSet
            Me.Fill(Me.xCompaniesSet)

            ' Merge copies the temporary rows into the caller's set. The count returned is every
            ' row in the temporary set, which started empty and so holds exactly what was loaded.
            dataSet.Merge(Me.xCompaniesSet)
            Return xCompaniesSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Fill a range of xCompanies rows of an xCompaniesDataSet based on a hierarchy of foreign keys.
    ''' </summary>
    ''' <param name="startRow"> First row to be retrieved (0 = first row).</param>
    ''' <param name="maxRows">Number of rows to be retrieved. if greater than the number of available rows everything
    '''from startRow to the end is retrieved. Pass -1 to retrieve all rows.</param>
    ''' <returns>The number of rows added</returns>
    ''' <remarks>All rows starting from key values set up in the current xCompaniesDataSet.xCompanies will be selected.</remarks>
    Public Overridable Function FillPage(ByVal dataSet As xCompaniesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxCompaniesDataAdapter.FillPage
        ' Unlike Fill(dataSet), this path ignores fill parameters and always scans the whole
        ' table, using the page limits.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Me.InitializeMembers()

        Me.xCompaniesSet = dataSet

        Try
            ' startRow and maxRows reach ScanStartXcompanies unchanged. For example, startRow 0
            ' and maxRows 20 produce a plain SELECT TOP 20.
            Me.LoadChildXcompanies(startRow, maxRows)


            dataSet.AcceptChanges()
        Finally
            Me.Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts every row of the table with no filter, using the Select2 field set.
    ''' </summary>
    Public Overridable Function GetRecordCount() As Integer Implements IxCompaniesDataAdapter.GetRecordCount
        Try
            Me.InitializeMembers()
            Return Me.GetInternalRecordCount
        Finally
            Me.Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' ScanStartXcompanies and ScanByCompanyID call this while paging to find how many rows remain
    ''' after startRow.
    ''' </summary>
    Private Function GetInternalRecordCount() As Integer
        Me.connxCompaniesSelect2 = Me.dsDefault.GetReadOnlyConnection
        Me.cmxCompaniesSelect2 = Me.connxCompaniesSelect2.GetCommand("SELECT COUNT(*) FROM [xCompanies] WITH (NOLOCK) ", False)

        Me.xCompaniesSelect2 = Me.cmxCompaniesSelect2.FetchData
        If (Me.xCompaniesSelect2.IsDBNull(0)) Then
            Me.recordCount = 0
        Else
            Me.recordCount = Me.xCompaniesSelect2.GetInt32(0)
        End If

        Me.xCompaniesSelect2.Close()
        Me.dsDefault.CloseConnection(Me.connxCompaniesSelect2)
        Return Me.recordCount
    End Function

    ''' <summary>
    ''' Builds a single Int64 parameter named CompanyID through the SqlClient provider factory, and
    ''' only on the first call.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim pf As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim CompanyID As System.Data.Common.DbParameter = pf.CreateParameter
            CompanyID.ParameterName = "CompanyID"
            CompanyID.DbType = DbType.Int64


            ' The same array is returned on every later call, so a Value the caller sets on
            ' element 0 is what Fill(dataSet) reads.
            Me.fillDataParameters = New System.Data.Common.DbParameter() {CompanyID}


        End If

        Return Me.fillDataParameters
    End Function

    ''' <summary>
    ''' Update the data source from an xCompaniesDataSet instance.
    ''' </summary>
    ''' <param name="dataSet">The data set to be used for the update.</param>
    ''' <returns>The number of rows added</returns>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IxCompaniesDataAdapter.Update
        ' Initialize general members
        Me.InitializeMembers()


        ' Initialize the dataset
        Me.xCompaniesSet = TryCast(dataSet, xCompaniesDataSet)

        ' The read-write connection is taken before the dataset type is checked, and it is tied to
        ' daCurrentTransaction.
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(daCurrentTransaction)
        If (Not Me.xCompaniesSet Is Nothing) Then
            Try
                ' All writes for the table share one transaction. An exception from any row rolls
                ' back every row already written in this call.
                Me.connDefault.BeginTransaction()

                ' Process all the rows in the xCompanies table
                Dim rowxCompanies As xCompaniesDataSet.xCompaniesRow
                ' Every row is visited, but IsRowChanged leaves only added, modified and deleted
                ' rows for the steps below.
                For Each rowxCompanies In Me.xCompaniesSet.xCompanies
                    ' Process only those rows that have changed
                    Me.rowxCompanies = rowxCompanies
                    If (Deklarit.Data.Helpers.IsRowChanged(Me.rowxCompanies)) Then
                        ' ReadRowXcompanies must run first. It sets Gx_mode, captures the original
                        ' column values that the concurrency check compares against, sets
                        ' _Gxremove, and swaps in a clone for deleted rows.
                        Me.ReadRowXcompanies()
                        ' Added rows are inserted, rows flagged by _Gxremove are deleted, and all
                        ' other changed rows are updated.
                        If (Me.rowxCompanies.RowState = DataRowState.Added) Then
                            Me.InsertXcompanies()
                        ElseIf (Me._Gxremove) Then
                            Me.Delete()
                        Else
                            Me.UpdateXcompanies()
                        End If
                    End If
                Next

                ' This code will set the RowState to DataRowState.Unchanged
                Me.connDefault.Commit()

                ' Runs only after a successful commit. It marks rows Unchanged and removes the
                ' rows marked Deleted from the table.
                dataSet.AcceptChanges()
            Catch ex As Exception
                ' Rollback undoes the database writes. AcceptChanges was not reached, so the
                ' dataset keeps its pending changes for a retry.
                Me.connDefault.Rollback()
                Throw ex
            Finally
                ' Do some cleanup
                Me.Cleanup()
            End Try

        Else
            ' This branch is outside the Try, so Cleanup is called here before throwing to dispose
            ' the DataStore.
            Cleanup()
            Throw New ArgumentException(Me.resourceManager.GetString("nulldset"))
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Adds the filled current row to the table. LoadDataXcompanies calls it once per record read.
    ''' </summary>
    Private Sub LoadRowXcompanies()

        ' Load relation data into parent row
        Me.AddRowXcompanies()

    End Sub

#End Region

#Region " Helper Functions"

    ''' <summary>
    ''' Prepares the current row for writing and sets the mode, original values and deletion flag
    ''' that the write methods rely on.
    ''' </summary>
    Private Sub ReadRowXcompanies()
        ' Reading row <xCompanies>
        Me.Gx_mode = Utils.Mode.FromRowState(Me.rowxCompanies.RowState)

        ' A Deleted row's current values cannot be written, so only other rows have CompanyDate
        ' passed through DateTimeUtil.ResetTimeObject.
        If (Not Me.rowxCompanies.RowState = DataRowState.Deleted) Then
            Me.rowxCompanies.Item("CompanyDate") = Utils.DateTimeUtil.ResetTimeObject(Me.rowxCompanies.Item("CompanyDate"))
        End If

        ' Only rows that are not Added have an Original version to read. These values later feed
        ' the comparison in CheckOptimisticConcurrencyXcompanies.
        If (Not Me.rowxCompanies.RowState = DataRowState.Added) Then
            ' Save original values before update
            Me.m__CompanyCodeOriginal = Me.rowxCompanies("CompanyCode", DataRowVersion.Original)
            Me.m__CompanyNameOriginal = Me.rowxCompanies("CompanyName", DataRowVersion.Original)
            Me.m__CompanyABNOriginal = Me.rowxCompanies("CompanyABN", DataRowVersion.Original)
            Me.m__CompanyDateOriginal = Me.rowxCompanies("CompanyDate", DataRowVersion.Original)
            Me.m__CompanyIsActiveOriginal = Me.rowxCompanies("CompanyIsActive", DataRowVersion.Original)
            Me.m__CompanyNoteOriginal = Me.rowxCompanies("CompanyNote", DataRowVersion.Original)
            Me.m__CompanyWebsiteOriginal = Me.rowxCompanies("CompanyWebsite", DataRowVersion.Original)
            Me.m__CompanyTypeIDOriginal = Me.rowxCompanies("CompanyTypeID", DataRowVersion.Original)


        Else
            ' Save original values before update
            Me.m__CompanyCodeOriginal = Me.rowxCompanies("CompanyCode")
            Me.m__CompanyNameOriginal = Me.rowxCompanies("CompanyName")
            Me.m__CompanyABNOriginal = Me.rowxCompanies("CompanyABN")
            Me.m__CompanyDateOriginal = Me.rowxCompanies("CompanyDate")
            Me.m__CompanyIsActiveOriginal = Me.rowxCompanies("CompanyIsActive")
            Me.m__CompanyNoteOriginal = Me.rowxCompanies("CompanyNote")
            Me.m__CompanyWebsiteOriginal = Me.rowxCompanies("CompanyWebsite")
            Me.m__CompanyTypeIDOriginal = Me.rowxCompanies("CompanyTypeID")

        End If


        ' Decides between Delete and UpdateXcompanies in the Update loop.
        Me._Gxremove = (Me.rowxCompanies.RowState = DataRowState.Deleted)

        If (Me._Gxremove) Then
            ' The current values of a deleted row cannot be read. The clone gives Delete and the
            ' event arguments a row whose CompanyID and other columns are readable.
            Me.rowxCompanies = DirectCast(DataSetUtil.CloneOriginalDataRow(Me.rowxCompanies), xCompaniesDataSet.xCompaniesRow)
        End If
    End Sub

    ''' <summary>
    ''' Runs after a write reports a foreign key error and looks up the row's CompanyTypeID in
    ''' xCompanyTypes. A missing type raises xCompanyTypesForeignKeyNotFoundException, and a present
    ''' one raises the general ForeignKeyNotFoundException, so the method ends by throwing on both
    ''' paths.
    ''' </summary>
    Private Sub CheckIntegrityErrorsXcompanies()
        Dim CompaniesForCompanyType As ReadOnlyCommand
        Dim connCompaniesForCompanyType As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection
        CompaniesForCompanyType = connCompaniesForCompanyType.GetCommand("SELECT [CompanyTypeID] FROM [xCompanyTypes] WITH (NOLOCK) WHERE [CompanyTypeID] = @CompanyTypeID ", False)
        If (CompaniesForCompanyType.IDbCommand.Parameters.Count = 0) Then
            CompaniesForCompanyType.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
        End If
        ' The value is read from rowxCompanies, which is the row that failed to write.
        CompaniesForCompanyType.SetParameter(0, rowxCompanies("CompanyTypeID"))

        Dim readerCompaniesForCompanyType As IDataReader = CompaniesForCompanyType.FetchData
        If (Not CompaniesForCompanyType.HasMoreRows) Then
            readerCompaniesForCompanyType.Close()
            Me.dsDefault.CloseConnection(connCompaniesForCompanyType)
            Throw New xCompaniesDataAdapter.xCompanyTypesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCompanyTypes")))
        End If

        readerCompaniesForCompanyType.Close()
        Me.dsDefault.CloseConnection(connCompaniesForCompanyType)

        Throw New xCompaniesDataAdapter.ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
    End Sub

    ''' <summary>
    ''' Reads one record by the CompanyID of rowxCompanies and copies its columns into that same
    ''' row. It sets RcdFound7 to 1 when found and to 0 when not.
    ''' </summary>
    Private Sub GetByPrimaryKey()
        ' Code for Get
        Dim GetByPrimaryKeyxCompanies As ReadOnlyCommand
        Dim Get_xCompanies As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection

        GetByPrimaryKeyxCompanies = Get_xCompanies.GetCommand("SELECT [CompanyID], [CompanyCode], [CompanyName], [CompanyABN], [CompanyDate], [CompanyIsActive], [CompanyNote], [CompanyWebsite], [CompanyTypeID] FROM [xCompanies] WITH (NOLOCK) WHERE [CompanyID] = @CompanyID ", False)

        If (GetByPrimaryKeyxCompanies.IDbCommand.Parameters.Count = 0) Then
            GetByPrimaryKeyxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        End If

        GetByPrimaryKeyxCompanies.SetParameter(0, rowxCompanies("CompanyID"))

        Dim reader0057 As IDataReader = GetByPrimaryKeyxCompanies.FetchData
        If (GetByPrimaryKeyxCompanies.HasMoreRows) Then
            Me.RcdFound7 = 1
            ' The reader ordinals 0 to 8 follow the column order of the SELECT above.
            Me.rowxCompanies("CompanyID") = Me.dsDefault.Db.GetInt64(reader0057, 0)
            Me.rowxCompanies("CompanyCode") = Me.dsDefault.Db.GetString(reader0057, 1)
            Me.rowxCompanies("CompanyName") = Me.dsDefault.Db.GetString(reader0057, 2)
            Me.rowxCompanies("CompanyABN") = Me.dsDefault.Db.GetString(reader0057, 3)
            Me.rowxCompanies("CompanyDate") = Me.dsDefault.Db.GetDateTime(reader0057, 4)
            Me.rowxCompanies("CompanyIsActive") = Me.dsDefault.Db.GetBoolean(reader0057, 5)
            Me.rowxCompanies("CompanyNote") = Me.dsDefault.Db.GetString(reader0057, 6)
            Me.rowxCompanies("CompanyWebsite") = Me.dsDefault.Db.GetString(reader0057, 7)
            Me.rowxCompanies("CompanyTypeID") = Me.dsDefault.Db.GetInt64(reader0057, 8)


            ' Gx_mode is saved, set to Select and then restored, so it ends this block with the
            ' value it had before.
            Me.sMode7 = Me.Gx_mode
            Me.Gx_mode = StatementType.Select
            Me.Gx_mode = Me.sMode7
        Else
            Me.RcdFound7 = 0
        End If

        reader0057.Close()
        Me.dsDefault.CloseConnection(Get_xCompanies)
    End Sub

    ''' <summary>
    ''' Makes sure the stored record still matches the values the row was read with, before it is
    ''' updated or deleted.
    ''' </summary>
    Private Sub CheckOptimisticConcurrencyXcompanies()
        ' Skipped only when Gx_mode is Insert, because a new row has nothing stored to compare
        ' against.
        If (Not (Me.Gx_mode = StatementType.Insert)) Then
            ' Making sure that the Record was not Changed or Deleted by another user
            Dim CheckOptimisticConcurrencyxCompanies As ReadWriteCommand
            ' UPDLOCK on the read-write connection, inside Update's transaction, holds the row
            ' until commit. No other writer can change it between this check and the write that
            ' follows.
            CheckOptimisticConcurrencyxCompanies = Me.connDefault.GetCommand("SELECT [CompanyID], [CompanyCode], [CompanyName], [CompanyABN], [CompanyDate], [CompanyIsActive], [CompanyNote], [CompanyWebsite], [CompanyTypeID] FROM [xCompanies] WITH (UPDLOCK) WHERE [CompanyID] = @CompanyID ", False)

            If (CheckOptimisticConcurrencyxCompanies.IDbCommand.Parameters.Count = 0) Then
                CheckOptimisticConcurrencyxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
            End If

            CheckOptimisticConcurrencyxCompanies.SetParameter(0, rowxCompanies("CompanyID"))

            Dim reader0056 As IDataReader = CheckOptimisticConcurrencyxCompanies.FetchData
            ' A locked row raises xCompaniesDataLockedException after its reader is closed, and
            ' nothing is written.
            If (CheckOptimisticConcurrencyxCompanies.Locked) Then
                reader0056.Close()
                Throw New xCompaniesDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xCompanies")))
            Else
                ' _Condition splits one long test into two parts. The first six columns, or a
                ' missing record, set it here.
                Me._Condition = False
                ' A missing record means another user deleted it. OrElse stops at that first test,
                ' so no column is read from an empty reader.
                If ((Not CheckOptimisticConcurrencyxCompanies.HasMoreRows) OrElse (Not StringUtil.ObjectStringEquals(Me.m__CompanyCodeOriginal, Me.dsDefault.Db.GetString(reader0056, 1))) OrElse (Not StringUtil.ObjectStringEquals(Me.m__CompanyNameOriginal, Me.dsDefault.Db.GetString(reader0056, 2))) OrElse (Not StringUtil.ObjectStringEquals(Me.m__CompanyABNOriginal, Me.dsDefault.Db.GetString(reader0056, 3))) OrElse (Not DateTimeUtil.ObjectDateEquals(Me.m__CompanyDateOriginal, Me.dsDefault.Db.GetDateTime(reader0056, 4))) OrElse (Not Me.m__CompanyIsActiveOriginal.Equals(Me.dsDefault.Db.GetBoolean(reader0056, 5)))) Then
                    Me._Condition = True
                End If
                ' The remaining three columns are compared here. For example, an original
                ' CompanyName of "A" against a stored "B" fails the first test and raises
                ' xCompaniesDataChangedException.
                If (Me._Condition OrElse (Not StringUtil.ObjectStringEquals(Me.m__CompanyNoteOriginal, Me.dsDefault.Db.GetString(reader0056, 6))) OrElse (Not StringUtil.ObjectStringEquals(Me.m__CompanyWebsiteOriginal, Me.dsDefault.Db.GetString(reader0056, 7))) OrElse (Not Me.m__CompanyTypeIDOriginal.Equals(Me.dsDefault.Db.GetInt64(reader0056, 8)))) Then
                    reader0056.Close()
                    Throw New xCompaniesDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xCompanies")))
                End If
            End If
            reader0056.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs its steps in order: concurrency check, Updating event, INSERT, foreign key and
    ''' duplicate checks, Updated event, end of level.
    ''' </summary>
    Private Sub InsertXcompanies()
        ' Check Optimistic Concurrency
        Me.CheckOptimisticConcurrencyXcompanies()

        ' After Confirm
        Me.AfterConfirmXcompanies()

        ' Insert Record
        Dim InsertxCompanies As ReadWriteCommand
        ' The batch returns SCOPE_IDENTITY(), the identity value generated by this INSERT, so the
        ' database-assigned CompanyID can be read back.
        InsertxCompanies = Me.connDefault.GetCommand("INSERT INTO [xCompanies] ([CompanyCode], [CompanyName], [CompanyABN], [CompanyDate], [CompanyIsActive], [CompanyNote], [CompanyWebsite], [CompanyTypeID]) VALUES (@CompanyCode, @CompanyName, @CompanyABN, @CompanyDate, @CompanyIsActive, @CompanyNote, @CompanyWebsite, @CompanyTypeID); SELECT SCOPE_IDENTITY()", False)

        If (InsertxCompanies.IDbCommand.Parameters.Count = 0) Then
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyCode", DbType.AnsiString, 50))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyName", DbType.AnsiString, 50))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyABN", DbType.AnsiString, 50))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyDate", DbType.Date))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyIsActive", DbType.Boolean))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyNote", DbType.AnsiString, 50))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyWebsite", DbType.AnsiString, 250))
            InsertxCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
        End If

        ' These ErrorMask bits correspond to the ForeignKeyError and DupKey flags that are checked
        ' after the statement runs.
        InsertxCompanies.ErrorMask = InsertxCompanies.ErrorMask Or ErrorMask.FkNotFound
        InsertxCompanies.ErrorMask = InsertxCompanies.ErrorMask Or ErrorMask.DuplicateKey

        ' The parameter indexes follow the order in which the parameters were added above.
        ' CompanyDate goes through SetParameterDateObject rather than SetParameter.
        InsertxCompanies.SetParameter(0, rowxCompanies("CompanyCode"))
        InsertxCompanies.SetParameter(1, rowxCompanies("CompanyName"))
        InsertxCompanies.SetParameter(2, rowxCompanies("CompanyABN"))
        InsertxCompanies.SetParameterDateObject(3, rowxCompanies("CompanyDate"))
        InsertxCompanies.SetParameter(4, rowxCompanies("CompanyIsActive"))
        InsertxCompanies.SetParameter(5, rowxCompanies("CompanyNote"))
        InsertxCompanies.SetParameter(6, rowxCompanies("CompanyWebsite"))
        InsertxCompanies.SetParameter(7, rowxCompanies("CompanyTypeID"))

        Dim readerxCompanies As IDataReader = InsertxCompanies.FetchData

        ' The generated key is read only when neither error flag is set.
        If ((Not InsertxCompanies.ForeignKeyError) AndAlso (Not InsertxCompanies.DupKey)) Then

            ' SCOPE_IDENTITY comes back as a decimal. For example, 42D converts to 42L and becomes
            ' the row's CompanyID.
            rowxCompanies.CompanyID = Convert.ToInt64(readerxCompanies.GetDecimal(0))

            readerxCompanies.Close()
        End If


        ' Check Foreign Key Errors
        If (InsertxCompanies.ForeignKeyError) Then
            ' CheckIntegrityErrorsXcompanies throws on both of its paths, so an insert that
            ' reports a foreign key error stops here.
            Me.CheckIntegrityErrorsXcompanies()
        End If

        ' Check Duplicate Key Errors
        If (InsertxCompanies.DupKey) Then
            ' Duplicate keys raise the library's DuplicateKeyException with the "noupdate"
            ' resource text.
            Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
        End If

        ' Handlers of the Updated event receive the row with its new CompanyID already filled in.
        Me.OnxCompaniesUpdated(New xCompaniesEventArgs(Me.rowxCompanies, StatementType.Insert))

        ' End Of Level
        Me.EndLevelXcompanies()
    End Sub

    ''' <summary>
    ''' Runs the same sequence as InsertXcompanies, but sends an UPDATE keyed by CompanyID and does
    ''' not read back a key.
    ''' </summary>
    Private Sub UpdateXcompanies()
        ' Check Optimistic Concurrency
        Me.CheckOptimisticConcurrencyXcompanies()

        ' After Confirm
        Me.AfterConfirmXcompanies()

        ' Update Record
        Dim UpdatexCompanies As ReadWriteCommand
        UpdatexCompanies = Me.connDefault.GetCommand("UPDATE [xCompanies] SET [CompanyCode]=@CompanyCode, [CompanyName]=@CompanyName, [CompanyABN]=@CompanyABN, [CompanyDate]=@CompanyDate, [CompanyIsActive]=@CompanyIsActive, [CompanyNote]=@CompanyNote, [CompanyWebsite]=@CompanyWebsite, [CompanyTypeID]=@CompanyTypeID  WHERE [CompanyID] = @CompanyID", False)

        If (UpdatexCompanies.IDbCommand.Parameters.Count = 0) Then
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyCode", DbType.AnsiString, 50))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyName", DbType.AnsiString, 50))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyABN", DbType.AnsiString, 50))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyDate", DbType.Date))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyIsActive", DbType.Boolean))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyNote", DbType.AnsiString, 50))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyWebsite", DbType.AnsiString, 250))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
            UpdatexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        End If

        ' Only FkNotFound is added to the mask, so this statement has no DupKey check.
        UpdatexCompanies.ErrorMask = UpdatexCompanies.ErrorMask Or ErrorMask.FkNotFound

        UpdatexCompanies.SetParameter(0, rowxCompanies("CompanyCode"))
        UpdatexCompanies.SetParameter(1, rowxCompanies("CompanyName"))
        UpdatexCompanies.SetParameter(2, rowxCompanies("CompanyABN"))
        UpdatexCompanies.SetParameterDateObject(3, rowxCompanies("CompanyDate"))
        UpdatexCompanies.SetParameter(4, rowxCompanies("CompanyIsActive"))
        UpdatexCompanies.SetParameter(5, rowxCompanies("CompanyNote"))
        UpdatexCompanies.SetParameter(6, rowxCompanies("CompanyWebsite"))
        UpdatexCompanies.SetParameter(7, rowxCompanies("CompanyTypeID"))
        ' CompanyID is the ninth parameter because it appears last in the SQL, in the WHERE
        ' clause.
        UpdatexCompanies.SetParameter(8, rowxCompanies("CompanyID"))


        UpdatexCompanies.ExecuteStmt()

        ' Check Foreign Key Errors
        If (UpdatexCompanies.ForeignKeyError) Then
            Me.CheckIntegrityErrorsXcompanies()
        End If


        Me.OnxCompaniesUpdated(New xCompaniesEventArgs(Me.rowxCompanies, StatementType.Update))

        ' End Of Level
        Me.EndLevelXcompanies()
    End Sub

    ''' <summary>
    ''' Gx_mode is set to Delete before the concurrency check, so the check runs and the Updating
    ''' event reports Delete.
    ''' </summary>
    Private Sub Delete()
        ' Code for Delete
        Me.Gx_mode = StatementType.Delete

        ' Check Optimistic Concurrency
        Me.CheckOptimisticConcurrencyXcompanies()
        ' After Confirm
        Me.AfterConfirmXcompanies()
        ' DeleteDependent
        Dim DeletexCompanies As ReadWriteCommand
        DeletexCompanies = Me.connDefault.GetCommand("DELETE FROM [xCompanies]  WHERE [CompanyID] = @CompanyID", False)

        If (DeletexCompanies.IDbCommand.Parameters.Count = 0) Then
            DeletexCompanies.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        End If

        ' Under this mask, a DELETE blocked by rows that still reference the company shows up
        ' through ForeignKeyError.
        DeletexCompanies.ErrorMask = DeletexCompanies.ErrorMask Or ErrorMask.FkNotFound

        DeletexCompanies.SetParameter(0, rowxCompanies("CompanyID"))

        DeletexCompanies.ExecuteStmt()

        ' Check Foreign Key Errors
        If (DeletexCompanies.ForeignKeyError) Then
            ' Finds out which referencing table blocked the delete, so the exception can name it.
            Me.CheckDeleteErrorsXcompanies()
        End If

        ' Delete
        Me.OnxCompaniesUpdated(New xCompaniesEventArgs(Me.rowxCompanies, StatementType.Delete))

        ' Marks rowxCompanies as deleted. For a row coming through Update, this is the object made
        ' by CloneOriginalDataRow, and the caller's own row is removed later by AcceptChanges.
        Me.rowxCompanies.Delete()

        ' The mode is saved and restored around EndLevelXcompanies, so Gx_mode ends this method as
        ' Delete, the value set at the top.
        Me.sMode7 = Me.Gx_mode
        Me.Gx_mode = StatementType.Delete
        ' EndLevel
        Me.EndLevelXcompanies()

        Me.Gx_mode = Me.sMode7

    End Sub

    ''' <summary>
    ''' Checks xContacts first and then xAddresses, throwing for the first that still has a row for
    ''' this CompanyID. If neither has one, it returns without throwing and Delete continues.
    ''' </summary>
    Private Sub CheckDeleteErrorsXcompanies()
        Dim CompaniesInXContacts As ReadOnlyCommand
        Dim connCompaniesInXContacts As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection
        CompaniesInXContacts = connCompaniesInXContacts.GetCommand("SELECT TOP 1 [ContactID] FROM [xContacts] WITH (NOLOCK) WHERE [CompanyID] = @CompanyID ", False)
        If (CompaniesInXContacts.IDbCommand.Parameters.Count = 0) Then
            CompaniesInXContacts.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        End If
        CompaniesInXContacts.SetParameter(0, rowxCompanies("CompanyID"))

        Dim readerCompaniesInXContacts As IDataReader = CompaniesInXContacts.FetchData
        If (CompaniesInXContacts.HasMoreRows) Then
            readerCompaniesInXContacts.Close()
            Me.dsDefault.CloseConnection(connCompaniesInXContacts)
            ' The "del" resource text is formatted with the child table's name.
            Throw New xCompaniesDataAdapter.xContactsInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xContacts"))
        End If
        readerCompaniesInXContacts.Close()
        Me.dsDefault.CloseConnection(connCompaniesInXContacts)
        Dim CompaniesInXAddresses As ReadOnlyCommand
        Dim connCompaniesInXAddresses As ReadOnlyConnection = Me.dsDefault.GetReadOnlyConnection
        CompaniesInXAddresses = connCompaniesInXAddresses.GetCommand("SELECT TOP 1 [AddressID] FROM [xAddresses] WITH (NOLOCK) WHERE [CompanyID] = @CompanyID ", False)
        If (CompaniesInXAddresses.IDbCommand.Parameters.Count = 0) Then
            CompaniesInXAddresses.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        End If
        CompaniesInXAddresses.SetParameter(0, rowxCompanies("CompanyID"))

        Dim readerCompaniesInXAddresses As IDataReader = CompaniesInXAddresses.FetchData
        If (CompaniesInXAddresses.HasMoreRows) Then
            readerCompaniesInXAddresses.Close()
            Me.dsDefault.CloseConnection(connCompaniesInXAddresses)
            Throw New xCompaniesDataAdapter.xAddressesInvalidDeleteException(String.Format(resourceManager.GetString("del"), "xAddresses"))
        End If
        readerCompaniesInXAddresses.Close()
        Me.dsDefault.CloseConnection(connCompaniesInXAddresses)
    End Sub

    ''' <summary>
    ''' Clears IsModified at the end of each row's write.
    ''' </summary>
    Private Sub EndLevelXcompanies()
        Me.IsModified = 0
    End Sub

    ''' <summary>
    ''' Loads the records whose CompanyID matches the carrier row, using the same paging scheme as
    ''' ScanStartXcompanies.
    ''' </summary>
    Private Sub ScanByCompanyID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Me.connxCompaniesSelect5 = Me.dsDefault.GetReadOnlyConnection
        m_WhereString = " WHERE TM1.[CompanyID] = @CompanyID"

        ' Three query shapes are possible. A negative maxRows reads every match, startRow 0 uses
        ' TOP maxRows, and anything else uses a nested NOT IN query.
        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If

                Dim recordCountScan As Integer
                recordCountScan = Me.GetInternalRecordCount
                ' Sizes the page from the count. Example: startRow 10, maxRows 5 and a count of 12
                ' give 12 >= 15 false, then 12 >= 10 true, so 12 - 10 = 2. A count of 8 gives 0.
                Me.m_TopRowCount = CInt(IIf(recordCountScan >= startRow + maxRows, maxRows, IIf(recordCountScan >= startRow, recordCountScan - startRow, 0)))
                ' With no rows left past startRow, the method returns before any query runs and
                ' nothing is added.
                If (Me.m_TopRowCount = 0) Then
                    Return
                End If

                ' The inner query takes the first startRow CompanyIDs, the middle query takes TOP
                ' maxRows of the IDs not among them, and the outer query fetches full rows for
                ' those IDs in CompanyID order.
                Me.scmdbuf = "SELECT " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[CompanyID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID]) ORDER BY TM1.[CompanyID]) ORDER BY TM1.[CompanyID]"
            End If
        Else
            Me.scmdbuf = "SELECT " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID] "
        End If

        Me.cmxCompaniesSelect5 = Me.connxCompaniesSelect5.GetCommand(Me.scmdbuf, False)

        If (Me.cmxCompaniesSelect5.IDbCommand.Parameters.Count = 0) Then
            Me.cmxCompaniesSelect5.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
        End If

        ' The parameter value comes from the carrier row that FillByCompanyID set up.
        Me.cmxCompaniesSelect5.SetParameter(0, rowxCompanies("CompanyID"))


        Me.xCompaniesSelect5 = Me.cmxCompaniesSelect5.FetchData
        ' RcdFound7 is cleared first, so it stays 0 when the reader has no first record.
        Me.RcdFound7 = 0
        Me.ScanLoadXcompanies()

        ' Load data into the dataset 
        LoadDataXcompanies(maxRows)

    End Sub

    ''' <summary>
    ''' Same paging scheme as ScanByCompanyID, filtered on the CompanyTypeID of the carrier row.
    ''' </summary>
    Private Sub ScanByCompanyTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Me.connxCompaniesSelect5 = Me.dsDefault.GetReadOnlyConnection
        m_WhereString = " WHERE TM1.[CompanyTypeID] = @CompanyTypeID"

        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If

                Dim recordCountScan As Integer
                ' The count is restricted to this CompanyTypeID, so the page size reflects only
                ' matching rows.
                recordCountScan = Me.GetInternalRecordCountByCompanyTypeID(rowxCompanies.CompanyTypeID)
                Me.m_TopRowCount = CInt(IIf(recordCountScan >= startRow + maxRows, maxRows, IIf(recordCountScan >= startRow, recordCountScan - startRow, 0)))
                If (Me.m_TopRowCount = 0) Then
                    Return
                End If

                ' m_WhereString is never empty here, so sWhereSep is " AND " and the NOT IN test
                ' joins the type filter.
                Me.scmdbuf = "SELECT " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[CompanyID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID]) ORDER BY TM1.[CompanyID]) ORDER BY TM1.[CompanyID]"
            End If
        Else
            Me.scmdbuf = "SELECT " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID] "
        End If

        Me.cmxCompaniesSelect5 = Me.connxCompaniesSelect5.GetCommand(Me.scmdbuf, False)

        If (Me.cmxCompaniesSelect5.IDbCommand.Parameters.Count = 0) Then
            Me.cmxCompaniesSelect5.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@CompanyTypeID", DbType.Int64))
        End If

        Me.cmxCompaniesSelect5.SetParameter(0, rowxCompanies("CompanyTypeID"))


        Me.xCompaniesSelect5 = Me.cmxCompaniesSelect5.FetchData
        Me.RcdFound7 = 0
        Me.ScanLoadXcompanies()

        ' Load data into the dataset 
        LoadDataXcompanies(maxRows)

    End Sub

    ''' <summary>
    ''' Unfiltered scan of the whole table, paged the same way as the keyed scans.
    ''' </summary>
    Private Sub ScanStartXcompanies(ByVal startRow As Integer, ByVal maxRows As Integer)
        Me.connxCompaniesSelect5 = Me.dsDefault.GetReadOnlyConnection
        m_WhereString = ""

        If (Not (maxRows < 0)) Then
            If (startRow = 0) Then
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString + "  " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID]"
            Else
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, CultureInfo.CurrentCulture) = 0) Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If

                Dim recordCountScan As Integer
                recordCountScan = Me.GetInternalRecordCount
                Me.m_TopRowCount = CInt(IIf(recordCountScan >= startRow + maxRows, maxRows, IIf(recordCountScan >= startRow, recordCountScan - startRow, 0)))
                If (Me.m_TopRowCount = 0) Then
                    Return
                End If

                ' With no filter, the middle query supplies its own WHERE before the NOT IN test.
                Me.scmdbuf = "SELECT " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1 WITH (NOLOCK) WHERE TM1.[CompanyID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[CompanyID]  FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID]) ORDER BY TM1.[CompanyID]) ORDER BY TM1.[CompanyID]"
            End If
        Else
            Me.scmdbuf = "SELECT " + Me.m_SelectString7 + " FROM [xCompanies] TM1 WITH (NOLOCK)" + Me.m_WhereString + " ORDER BY TM1.[CompanyID] "
        End If

        Me.cmxCompaniesSelect5 = Me.connxCompaniesSelect5.GetCommand(Me.scmdbuf, False)


        ' No parameters are needed because the query has no filter.
        Me.xCompaniesSelect5 = Me.cmxCompaniesSelect5.FetchData
        Me.RcdFound7 = 0
        Me.ScanLoadXcompanies()

        ' Load data into the dataset 
        LoadDataXcompanies(maxRows)

    End Sub

    ''' <summary>
    ''' Stores the result of Read in HasMoreRows so ScanLoadXcompanies sees the end of the reader.
    ''' RcdFound7 is reset so it stays 0 once the records run out.
    ''' </summary>
    Private Sub ScanNextXcompanies()
        Me.cmxCompaniesSelect5.HasMoreRows = Me.xCompaniesSelect5.Read
        Me.RcdFound7 = 0
        Me.ScanLoadXcompanies()
    End Sub


    ''' <summary>
    ''' Copies the reader's current record into rowxCompanies, but only when HasMoreRows is set.
    ''' </summary>
    Private Sub ScanLoadXcompanies()
        ' Load primary keys
        Me.Gx_mode = StatementType.Select
        If (Me.cmxCompaniesSelect5.HasMoreRows) Then
            Me.RcdFound7 = 1
            ' The ordinals follow the column order of m_SelectString7.
            Me.rowxCompanies("CompanyID") = Me.dsDefault.Db.GetInt64(Me.xCompaniesSelect5, 0)
            Me.rowxCompanies("CompanyCode") = Me.dsDefault.Db.GetString(Me.xCompaniesSelect5, 1)
            Me.rowxCompanies("CompanyName") = Me.dsDefault.Db.GetString(Me.xCompaniesSelect5, 2)
            Me.rowxCompanies("CompanyABN") = Me.dsDefault.Db.GetString(Me.xCompaniesSelect5, 3)
            Me.rowxCompanies("CompanyDate") = Me.dsDefault.Db.GetDateTime(Me.xCompaniesSelect5, 4)
            Me.rowxCompanies("CompanyIsActive") = Me.dsDefault.Db.GetBoolean(Me.xCompaniesSelect5, 5)
            Me.rowxCompanies("CompanyNote") = Me.dsDefault.Db.GetString(Me.xCompaniesSelect5, 6)
            Me.rowxCompanies("CompanyWebsite") = Me.dsDefault.Db.GetString(Me.xCompaniesSelect5, 7)
            Me.rowxCompanies("CompanyTypeID") = Me.dsDefault.Db.GetInt64(Me.xCompaniesSelect5, 8)

        End If
    End Sub

    ''' <summary>
    ''' Closes the scan reader and returns its connection. LoadDataXcompanies calls it on every path
    ''' it takes.
    ''' </summary>
    Private Sub ScanEndXcompanies()
        Me.xCompaniesSelect5.Close()
        Me.dsDefault.CloseConnection(connxCompaniesSelect5)
    End Sub

    ''' <summary>
    ''' Raised before each write with the current mode. An exception from a handler stops the write,
    ''' and inside Update it rolls back the whole transaction.
    ''' </summary>
    Private Sub AfterConfirmXcompanies()
        Me.OnxCompaniesUpdating(New xCompaniesEventArgs(Me.rowxCompanies, Me.Gx_mode))
    End Sub

    Private Sub CreateNewRowXcompanies()
        Me.rowxCompanies = Me.xCompaniesSet.xCompanies.NewxCompaniesRow
    End Sub

    ''' <summary>
    ''' Loads the whole-table scan into xCompanies, starting from a fresh detached row that the
    ''' first record fills.
    ''' </summary>
    Private Sub LoadChildXcompanies(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim RegisterPositionEnforce As Boolean
        'Creates a new row for loading data
        Me.CreateNewRowXcompanies()
        RegisterPositionEnforce = Me.xCompaniesSet.EnforceConstraints
        ' BeginLoadData suspends notifications, index maintenance and constraints while rows are
        ' added, and EndLoadData turns them back on.
        Me.xCompaniesSet.xCompanies.BeginLoadData()
        Me.ScanStartXcompanies(startRow, maxRows)
        Me.xCompaniesSet.xCompanies.EndLoadData()

        ' The saved EnforceConstraints value is put back after loading.
        Me.xCompaniesSet.EnforceConstraints = RegisterPositionEnforce
    End Sub

    ''' <summary>
    ''' Adds up to maxRows records, each into its own new row. Example: maxRows 2 with 5 records
    ''' available adds 2 rows and stops with read = 2.
    ''' </summary>
    Private Sub LoadDataXcompanies(ByVal maxRows As Integer)
        Dim read As Integer = 0

        If (Not Me.RcdFound7 = 0) Then
            ' Reloads the current record into rowxCompanies before the loop starts.
            Me.ScanLoadXcompanies()
            ' A maxRows of -1 never equals read, which starts at 0 and only grows, so the loop
            ' runs until the reader is exhausted.
            Do While (Not (Me.RcdFound7 = 0) AndAlso (Not (read = maxRows)))
                ' Increases the number os rows read so far
                read += 1

                ' Loads row with values from record
                Me.LoadRowXcompanies()

                ' Creates a new row for loading data
                Me.CreateNewRowXcompanies()

                ' Read next record
                Me.ScanNextXcompanies()
            Loop
        End If

        ' The final ScanNextXcompanies left RcdFound7 at 0, so it is set back to 1 to report that
        ' rows were loaded.
        If (read > 0) Then
            Me.RcdFound7 = 1
        End If

        Me.ScanEndXcompanies()
        ' rowxCompanies is left pointing at the last row of the table, which is an existing row
        ' when this call loaded none.
        If (Me.xCompaniesSet.xCompanies.Count > 0) Then
            Me.rowxCompanies = Me.xCompaniesSet.xCompanies.Item(Me.xCompaniesSet.xCompanies.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same load wrapper as LoadChildXcompanies, but the carrier row already exists and the scan
    ''' filters on CompanyID.
    ''' </summary>
    Private Sub LoadByCompanyID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim RegisterPositionEnforce As Boolean

        RegisterPositionEnforce = Me.xCompaniesSet.EnforceConstraints
        Me.xCompaniesSet.xCompanies.BeginLoadData()
        Me.ScanByCompanyID(startRow, maxRows)
        Me.xCompaniesSet.xCompanies.EndLoadData()

        Me.xCompaniesSet.EnforceConstraints = RegisterPositionEnforce
        If (Me.xCompaniesSet.xCompanies.Count > 0) Then
            Me.rowxCompanies = Me.xCompaniesSet.xCompanies.Item(Me.xCompaniesSet.xCompanies.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Same load wrapper, with the scan filtered on the CompanyTypeID of the carrier row.
    ''' </summary>
    Private Sub LoadByCompanyTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim RegisterPositionEnforce As Boolean

        RegisterPositionEnforce = Me.xCompaniesSet.EnforceConstraints
        Me.xCompaniesSet.xCompanies.BeginLoadData()
        Me.ScanByCompanyTypeID(startRow, maxRows)
        Me.xCompaniesSet.xCompanies.EndLoadData()

        Me.xCompaniesSet.EnforceConstraints = RegisterPositionEnforce
        If (Me.xCompaniesSet.xCompanies.Count > 0) Then
            Me.rowxCompanies = Me.xCompaniesSet.xCompanies.Item(Me.xCompaniesSet.xCompanies.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' The typed AddxCompaniesRow attaches the detached row to the table.
    ''' </summary>
    Private Sub AddRowXcompanies()
        Me.xCompaniesSet.xCompanies.AddxCompaniesRow(Me.rowxCompanies)
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised after each insert, update or delete, with the row that was written.
    ''' </summary>
    Public Event xCompaniesUpdated As xCompaniesUpdateEventHandler
    Private Sub OnxCompaniesUpdated(ByVal e As xCompaniesEventArgs)
        ' xCompaniesUpdatedEvent is the backing delegate field that VB generates for the event,
        ' and it is Nothing when no handler is attached.
        If (Not Me.xCompaniesUpdatedEvent Is Nothing) Then
            RaiseEvent xCompaniesUpdated(Me, e)
        End If
    End Sub
    ''' <summary>
    ''' Raised through AfterConfirmXcompanies before the SQL statement for a row runs.
    ''' </summary>
    Public Event xCompaniesUpdating As xCompaniesUpdateEventHandler
    Private Sub OnxCompaniesUpdating(ByVal e As xCompaniesEventArgs)
        If (Not Me.xCompaniesUpdatingEvent Is Nothing) Then
            RaiseEvent xCompaniesUpdating(Me, e)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Disposes the DataStore built by InitializeMembers. Every public load, count and update path
    ''' reaches it.
    ''' </summary>
    Protected Sub Cleanup()
        Me.dsDefault.Dispose()
    End Sub


    ''' <summary>
    ''' Carries the row and statement type to event handlers. The adapter does not read Row back
    ''' afterwards, so assigning it in a handler does not change what is written.
    ''' </summary>
    Public Class xCompaniesEventArgs
        Inherits EventArgs
        Private m_statementType As StatementType
        Private m_dataRow As xCompaniesDataSet.xCompaniesRow

        Public Sub New(ByVal row As xCompaniesDataSet.xCompaniesRow, ByVal statementType As StatementType)
            Me.m_dataRow = row
            Me.m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return Me.m_statementType
            End Get
        End Property

        Public Property Row() As xCompaniesDataSet.xCompaniesRow
            Get
                Return Me.m_dataRow
            End Get
            Set(ByVal Value As xCompaniesDataSet.xCompaniesRow)
                Me.m_dataRow = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Thrown by Fill(dataSet, companyID) when no record has the requested CompanyID.
    ''' </summary>
    <Serializable()> _
    Public Class xCompaniesNotFoundException
        Inherits DataNotFoundException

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
    ''' Thrown by CheckIntegrityErrorsXcompanies when the row's CompanyTypeID has no match in
    ''' xCompanyTypes.
    ''' </summary>
    <Serializable()> _
    Public Class xCompanyTypesForeignKeyNotFoundException
        Inherits Deklarit.ForeignKeyNotFoundException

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
    ''' Thrown by CheckIntegrityErrorsXcompanies when the company type exists but the write still
    ''' reported a foreign key error.
    ''' </summary>
    <Serializable()> _
    Public Class ForeignKeyNotFoundException
        Inherits Deklarit.ForeignKeyNotFoundException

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
    ''' Thrown by the concurrency check when the row is locked.
    ''' </summary>
    <Serializable()> _
    Public Class xCompaniesDataLockedException
        Inherits DataLockedException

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
    ''' Thrown by the concurrency check when the stored record is missing or differs from the
    ''' captured original values.
    ''' </summary>
    <Serializable()> _
    Public Class xCompaniesDataChangedException
        Inherits DataChangedException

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
    ''' Thrown when a company to be deleted still has rows in xContacts.
    ''' </summary>
    <Serializable()> _
    Public Class xContactsInvalidDeleteException
        Inherits InvalidDeleteException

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
    ''' Thrown when a company to be deleted still has rows in xAddresses.
    ''' </summary>
    <Serializable()> _
    Public Class xAddressesInvalidDeleteException
        Inherits InvalidDeleteException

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
    ''' The signature shared by the xCompaniesUpdating and xCompaniesUpdated events.
    ''' </summary>
    Public Delegate Sub xCompaniesUpdateEventHandler(ByVal sender As Object, ByVal e As xCompaniesDataAdapter.xCompaniesEventArgs)


    ''' <summary>
    ''' Resets every per-call field, so no state from a previous call carries into the next one.
    ''' </summary>
    Private Sub Initialize()
        Me.resourceManager = Utils.ResourceManager.Instance
        Me.resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        Me.RcdFound7 = 0
        Me.scmdbuf = ""
        Me.recordCount = 0
        Me._Gxremove = False
        ' The captured original values start as distinct placeholder objects until
        ' ReadRowXcompanies stores real column values.
        Me.m__CompanyCodeOriginal = New Object
        Me.m__CompanyNameOriginal = New Object
        Me.m__CompanyABNOriginal = New Object
        Me.m__CompanyDateOriginal = New Object
        Me.m__CompanyIsActiveOriginal = New Object
        Me.m__CompanyNoteOriginal = New Object
        Me.m__CompanyWebsiteOriginal = New Object
        Me.m__CompanyTypeIDOriginal = New Object

        Me._Condition = False
        Me.IsModified = 0
        Me.m_WhereString = ""
        Me.sWhereSep = ""
        Me.m_TopRowCount = 0

        ' An explicit Transaction with a live Connection is kept. Otherwise the transaction stored
        ' in the thread's named data slot is used, which may be Nothing.
        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            Me.Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

#Region " Class Members "

    ''' <summary>
    ''' Its column order fixes the reader ordinals 0 to 8 used in ScanLoadXcompanies.
    ''' </summary>
    Private ReadOnly m_SelectString7 As String = "TM1.[CompanyID], TM1.[CompanyCode], TM1.[CompanyName], TM1.[CompanyABN], TM1.[CompanyDate], TM1.[CompanyIsActive], TM1.[CompanyNote], TM1.[CompanyWebsite], TM1.[CompanyTypeID]"
    ''' <summary>
    ''' Set to 1 while the current record is loaded, and 0 when none is available. FillByCompanyID
    ''' reads it as its found result.
    ''' </summary>
    Private RcdFound7 As Short
    Private IsModified As Short
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    ''' <summary>
    ''' Holds the SQL text built by the Scan methods before it is turned into a command.
    ''' </summary>
    Private scmdbuf As String
    Private recordCount As Integer
    Private dsDefault As DataStore
    Private m_WhereString As String
    Private sWhereSep As String
    ''' <summary>
    ''' True while the row being written is a deletion, as set by ReadRowXcompanies.
    ''' </summary>
    Private _Gxremove As Boolean
    ''' <summary>
    ''' Connection, command and reader fields for the filtered count query.
    ''' </summary>
    Dim connxCompaniesSelect1 As ReadOnlyConnection
    Dim cmxCompaniesSelect1 As ReadOnlyCommand
    Dim xCompaniesSelect1 As IDataReader
    ''' <summary>
    ''' Connection, command and reader fields for the whole-table count query.
    ''' </summary>
    Dim connxCompaniesSelect2 As ReadOnlyConnection
    Dim cmxCompaniesSelect2 As ReadOnlyCommand
    Dim xCompaniesSelect2 As IDataReader
    ''' <summary>
    ''' Read-write connection used by Update and by every write and concurrency query it makes.
    ''' </summary>
    Dim connDefault As ReadWriteConnection
    ''' <summary>
    ''' Connection, command and reader fields for the Scan methods, shared by ScanNextXcompanies and
    ''' ScanEndXcompanies.
    ''' </summary>
    Dim connxCompaniesSelect5 As ReadOnlyConnection
    Dim cmxCompaniesSelect5 As ReadOnlyCommand
    Dim xCompaniesSelect5 As IDataReader
    ''' <summary>
    ''' The statement type of the current operation. It is read by the concurrency check and passed
    ''' to the Updating event.
    ''' </summary>
    Private Gx_mode As StatementType
    Private sMode7 As StatementType
    ''' <summary>
    ''' Rows remaining after startRow, used only to decide whether a paged query runs at all.
    ''' </summary>
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' Column values captured before a write, compared against the stored record under UPDLOCK.
    ''' </summary>
    Private m__CompanyCodeOriginal As Object
    Private m__CompanyNameOriginal As Object
    Private m__CompanyABNOriginal As Object
    Private m__CompanyDateOriginal As Object
    Private m__CompanyIsActiveOriginal As Object
    Private m__CompanyNoteOriginal As Object
    Private m__CompanyWebsiteOriginal As Object
    Private m__CompanyTypeIDOriginal As Object

    ''' <summary>
    ''' Holds the result of the first half of the concurrency comparison for the second half.
    ''' </summary>
    Private _Condition As Boolean
#End Region

End Class
