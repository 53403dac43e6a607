' Reads and writes rows of the xContacts SQL Server table through the Deklarit DataStore. It fills
' a typed xContactsDataSet and saves that dataset's changes back. Each fill, count and update call
' starts with InitializeMembers, which resets the scan and snapshot fields and builds a fresh
' DataStore, and ends with Cleanup, which disposes that store. Reads go through a Load step that
' wraps a Scan step in BeginLoadData and EndLoadData; the Scan builds the SQL, walks the reader
' and appends rows one at a time through the shared rowxContacts field. Update handles changed
' rows in one transaction, checks each against the stored row, then inserts, updates or deletes
' it, raising events before and after each write.
Imports Deklarit.Data, System.Data.SqlClient
Imports Deklarit.Utils
Imports System
Imports System.Data
Imports System.Globalization
Imports System.Resources
Imports System.Threading

''' <summary>
''' Implements the general IDataAdapter contract, whose Fill and Update take any DataSet, and the
''' typed IxContactsDataAdapter contract, which adds key-based, paged and counting fills.
''' </summary>
Public Class xContactsDataAdapter
	Implements IDataAdapter, IxContactsDataAdapter

	''' <summary>
	''' Dataset that the current call reads into or writes from. InitializeMembers replaces it with
	''' a new empty one, and the fill methods then point it at the caller's dataset.
	''' </summary>
	Private xContactsSet As xContactsDataSet
	''' <summary>
	''' Transaction handed to GetReadWriteConnection in Update. Initialize fills it from the
	''' thread's named data slot when it is empty or its connection is gone.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction
	''' <summary>
	''' Row currently being loaded or written. Scans copy column values into it. The FillBy methods
	''' use a detached new row to carry the search key, and Update points it at each changed row in
	''' turn.
	''' </summary>
	Private rowxContacts As xContactsDataSet.xContactsRow
	''' <summary>
	''' Created on first use by GetFillParameters. Once its single ContactID parameter holds a
	''' value, Fill(xContactsDataSet) switches to a single-contact fill.
	''' </summary>
	Private fillDataParameters() As System.Data.Common.DbParameter
	''' <summary>
	''' Column list shared by every scan query. ScanLoadXcontacts reads the reader by position, so
	''' this order (ContactID at 0 through ContactPicture at 16) must stay in step with those
	''' ordinals.
	''' </summary>
	Private ReadOnly m_SelectString15 As String = _
		"TM1.[ContactID], TM1.[ContactCode], " & _
		"TM1.[ContactPosition], " & _
		"TM1.[ContactFirstName], " & _
		"TM1.[ContactLastName], " & _
		"TM1.[ContactInitials], " & _
		"TM1.[ContactPhone1], " & _
		"TM1.[ContactPhone2], " & _
		"TM1.[ContactMobile], " & _
		"TM1.[ContactFax], " & _
		"TM1.[ContactEmail], " & _
		"TM1.[ContactNote], " & _
		"TM1.[ContactIsActive], " & _
		"TM1.[SalutationID], " & _
		"TM1.[CompanyID], " & _
		"TM1.[DepartmentID], " & _
		"TM1.[ContactPicture]"

	''' <summary>
	''' Does no setup here; each call builds its own state through InitializeMembers.
	''' </summary>
	Public Sub New()
	End Sub

	' The InitializeMembers method is called each time a call is made to 
	' one of the table data adapter's methods.  The purpose of this method is 
	' to create a fresh DataSet and to initialize all the member variables 
	' prior to performing each method.
	Private Sub InitializeMembers()
		' Create a fresh typed DataSet
		xContactsSet = New xContactsDataSet()

		' Resets the scan, paging and snapshot fields so that values left by an earlier call on
		' this instance cannot leak into this one.
		Initialize()

		' Establish the DataStore
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
	End Sub

	''' <summary>
	''' Transaction used by the read-write connection in Update. Setting it before a call stops
	''' Initialize from replacing it with the transaction in the thread slot.
	''' </summary>
	Public Property Transaction() As IDbTransaction
		Get
			Return Me.daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			daCurrentTransaction = Value
		End Set
	End Property


	' The MissingMappingAction and MissingSchemaAction properties only apply
	' to Fill() method calls that are constructed using the SqlCommand 
	' class.  The Update() method does not use SqlCommand objects, and multi-table 
	' updates are typically not performed using data adapters. These properties
	' are implemented solely to fulfill the requirements of the 
	' IDataAdapter interface.

	Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
		Get
			Return System.Data.MissingMappingAction.Passthrough
		End Get
		' Do nothing
		Set(ByVal Value As MissingMappingAction)
		End Set
	End Property

	Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
		Get
			Return System.Data.MissingSchemaAction.Ignore
		End Get
		' Do nothing
		Set(ByVal Value As MissingSchemaAction)
		End Set
	End Property

	Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
		Get
			' Each read returns a new empty collection, so mappings added through it are not kept
			' and have no effect on fills.
			Return New System.Data.Common.DataTableMappingCollection()
		End Get
	End Property


	''' <summary>
	''' Does not query the database. It returns the tables already in the dataset as an array and
	''' ignores schemaType. A dataset with no tables gives an empty array, because ReDim with an
	''' upper bound of -1 yields zero elements.
	''' </summary>
	Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
		Dim dataTables As DataTable()
		ReDim dataTables(dataSet.Tables.Count - 1)
		dataSet.Tables.CopyTo(dataTables, 0)
		Return dataTables
	End Function

	''' <summary>
	''' Takes the ContactID column from the record and passes it to the key-based Fill. A DBNull or
	''' non-numeric value in that column fails the Int64 conversion.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As xContactsDataSet, ByVal dataRecord As IDataRecord) As Integer
		Return Fill(dataSet, CType(dataRecord("ContactID"), Int64))
	End Function


	''' <summary>
	''' Works like the IDataRecord overload, reading ContactID from the DataRow's current version.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As xContactsDataSet, ByVal dataRecord As DataRow) As Integer
		Return Fill(dataSet, CType(dataRecord("ContactID"), Int64))
	End Function

	''' <summary>
	''' Loads one contact by key and throws xContactsNotFoundException when no row comes back. The
	''' message combines the localized "inex" text with the table's display name. The return value
	''' is how much the table grew; for example, 4 rows before and 5 after gives 1.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As xContactsDataSet, ByVal contactID As Int64) As Integer Implements IxContactsDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not FillByContactID(dataSet, contactID) Then
			Throw New xContactsNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xContacts")))
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	''' <summary>
	''' With no key parameter set, this loads every contact and returns how many rows the table
	''' gained.
	''' </summary>
	Public Overridable Function Fill(ByVal dataSet As xContactsDataSet) As Integer Implements IxContactsDataAdapter.Fill
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
			' This branch runs only after GetFillParameters was called and its first Value set. That
			' Value must hold a number, because non-numeric text throws. A
			' missing contact throws xContactsNotFoundException.
			Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString()))
		Else
			Try
				InitializeMembers()
				Me.xContactsSet = dataSet
				' A startRow of 0 with a maxRows of -1 means no TOP clause. A maxRows of -1 never
				' equals the loop counter in LoadDataXcontacts, so the scan runs until the reader
				' is exhausted.
				LoadChildXcontacts(0, -1)
				' AcceptChanges marks the loaded rows Unchanged, so a later Update does not treat
				' them as inserts.
				dataSet.AcceptChanges()
			Finally
				Cleanup()
			End Try
		End If

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' The detached new row only carries the key into ScanByContactID, which reads
	''' rowxContacts("ContactID") as its parameter. The method returns True when RcdFound15 ends at
	''' 1, which LoadDataXcontacts sets whenever at least one row was loaded.
	''' </summary>
	Public Overridable Function FillByContactID(ByVal dataSet As xContactsDataSet, ByVal contactID As Int64) As Boolean Implements IxContactsDataAdapter.FillByContactID
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.ContactID = contactID
		Try
			LoadByContactID(0, - 1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		' RcdFound15 is read after Cleanup. Cleanup only disposes the DataStore, so the field
		' still holds the scan result.
		If RcdFound15 = 0 Then
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' Loads every contact of one company, with the detached carrier row holding CompanyID for
	''' ScanByCompanyID. Returns the number of rows added, which may be 0 without any error.
	''' </summary>
	Public Overridable Function FillByCompanyID(ByVal dataSet As xContactsDataSet, ByVal companyID As Int64) As Integer Implements IxContactsDataAdapter.FillByCompanyID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.CompanyID = companyID
		Try
			LoadByCompanyID(0, - 1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Paged form of FillByCompanyID. It skips startRow contacts in ContactID order and loads at
	''' most maxRows of them; for example, startRow 20 and maxRows 10 load the company's 21st to
	''' 30th contacts.
	''' </summary>
	Public Overridable Function FillPageByCompanyID(ByVal dataSet As xContactsDataSet, ByVal companyID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxContactsDataAdapter.FillPageByCompanyID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.CompanyID = companyID
		Try
			LoadByCompanyID(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	''' <summary>
	''' Counts one company's contacts using a DataStore of its own. Cleanup runs even when the query
	''' throws.
	''' </summary>
	Public Overridable Function GetRecordCountByCompanyID(ByVal companyID As Int64) As Integer Implements IxContactsDataAdapter.GetRecordCountByCompanyID
		Try
			InitializeMembers()
			Return GetInternalRecordCountByCompanyID(companyID)
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Runs SELECT COUNT(*) on the read-only connection and closes the reader and connection before
	''' returning. The result goes into the shared recordCount field and is also returned. WITH
	''' (NOLOCK) lets SQL Server count rows that other transactions have not yet committed.
	''' </summary>
	Private Function GetInternalRecordCountByCompanyID(ByVal companyID As Int64) As Integer
		connxContactsSelect1 = dsDefault.GetReadOnlyConnection()
		cmxContactsSelect1 = connxContactsSelect1.GetCommand("SELECT COUNT(*) " & _
		"FROM [xContacts] WITH (NOLOCK) " & _
		"WHERE [CompanyID] = @CompanyID ", False)
		' Parameters are added only when the command carries none, so the SetParameter(0, ...)
		' below always targets the single @CompanyID slot.
		If cmxContactsSelect1.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
		End If
		cmxContactsSelect1.SetParameter(0, companyID)
		xContactsSelect1 = cmxContactsSelect1.FetchData()

		' The DBNull guard maps a null first column to 0 instead of letting GetInt32 throw.
		If xContactsSelect1.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xContactsSelect1.GetInt32(0)
		End If
		xContactsSelect1.Close()
		dsDefault.CloseConnection(connxContactsSelect1)

		Return recordCount
	End Function

	''' <summary>
	''' Loads all contacts with the given SalutationID, using the same carrier-row pattern as
	''' FillByCompanyID.
	''' </summary>
	Public Overridable Function FillBySalutationID(ByVal dataSet As xContactsDataSet, ByVal salutationID As Int64) As Integer Implements IxContactsDataAdapter.FillBySalutationID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.SalutationID = salutationID
		Try
			LoadBySalutationID(0, - 1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Paged SalutationID fill; the skip and size rules are those of ScanBySalutationID.
	''' </summary>
	Public Overridable Function FillPageBySalutationID(ByVal dataSet As xContactsDataSet, ByVal salutationID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxContactsDataAdapter.FillPageBySalutationID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.SalutationID = salutationID
		Try
			LoadBySalutationID(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	''' <summary>
	''' Counts contacts for one salutation, disposing the DataStore even on failure.
	''' </summary>
	Public Overridable Function GetRecordCountBySalutationID(ByVal salutationID As Int64) As Integer Implements IxContactsDataAdapter.GetRecordCountBySalutationID
		Try
			InitializeMembers()
			Return GetInternalRecordCountBySalutationID(salutationID)
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Same count query as the CompanyID version, filtered on SalutationID. ScanBySalutationID also
	''' calls it to size a page.
	''' </summary>
	Private Function GetInternalRecordCountBySalutationID(ByVal salutationID As Int64) As Integer
		connxContactsSelect2 = dsDefault.GetReadOnlyConnection()
		cmxContactsSelect2 = connxContactsSelect2.GetCommand("SELECT COUNT(*) " & _
		"FROM [xContacts] WITH (NOLOCK) " & _
		"WHERE [SalutationID] = @SalutationID ", False)
		If cmxContactsSelect2.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
		End If
		cmxContactsSelect2.SetParameter(0, salutationID)
		xContactsSelect2 = cmxContactsSelect2.FetchData()

		If xContactsSelect2.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xContactsSelect2.GetInt32(0)
		End If
		xContactsSelect2.Close()
		dsDefault.CloseConnection(connxContactsSelect2)

		Return recordCount
	End Function

	''' <summary>
	''' Loads all contacts of one department through a detached carrier row holding DepartmentID.
	''' </summary>
	Public Overridable Function FillByDepartmentID(ByVal dataSet As xContactsDataSet, ByVal departmentID As Int64) As Integer Implements IxContactsDataAdapter.FillByDepartmentID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.DepartmentID = departmentID
		Try
			LoadByDepartmentID(0, - 1)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function

	''' <summary>
	''' Paged DepartmentID fill; for example, startRow 0 and maxRows 5 give a plain TOP 5 query.
	''' </summary>
	Public Overridable Function FillPageByDepartmentID(ByVal dataSet As xContactsDataSet, ByVal departmentID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxContactsDataAdapter.FillPageByDepartmentID
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
		rowxContacts.DepartmentID = departmentID
		Try
			LoadByDepartmentID(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	''' <summary>
	''' Counts contacts for one department, disposing the DataStore even on failure.
	''' </summary>
	Public Overridable Function GetRecordCountByDepartmentID(ByVal departmentID As Int64) As Integer Implements IxContactsDataAdapter.GetRecordCountByDepartmentID
		Try
			InitializeMembers()
			Return GetInternalRecordCountByDepartmentID(departmentID)
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Same count query as the CompanyID version, filtered on DepartmentID. ScanByDepartmentID also
	''' uses it to size a page.
	''' </summary>
	Private Function GetInternalRecordCountByDepartmentID(ByVal departmentID As Int64) As Integer
		connxContactsSelect3 = dsDefault.GetReadOnlyConnection()
		cmxContactsSelect3 = connxContactsSelect3.GetCommand("SELECT COUNT(*) " & _
		"FROM [xContacts] WITH (NOLOCK) " & _
		"WHERE [DepartmentID] = @DepartmentID ", False)
		If cmxContactsSelect3.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		cmxContactsSelect3.SetParameter(0, departmentID)
		xContactsSelect3 = cmxContactsSelect3.FetchData()

		If xContactsSelect3.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xContactsSelect3.GetInt32(0)
		End If
		xContactsSelect3.Close()
		dsDefault.CloseConnection(connxContactsSelect3)

		Return recordCount
	End Function

	Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IxContactsDataAdapter.Fill
		' An xContactsDataSet is filled directly; any other DataSet type is filled through a
		' merge.
		xContactsSet = TryCast(dataSet, xContactsDataSet)

		If (Not xContactsSet Is Nothing) Then
			Return Fill(xContactsSet)
		Else
			' For a plain DataSet, the rows are loaded into a temporary typed dataset and merged
			' in. The figure returned is the temporary table's row count, not the growth of the
			' caller's table.
			xContactsSet = New xContactsDataSet()
			Fill(xContactsSet)
			dataSet.Merge(xContactsSet)
			Return xContactsSet.Tables(0).Rows.Count
		End If
	End Function

	''' <summary>
	''' Pages over all contacts. With startRow 0 the query is a simple TOP maxRows; otherwise
	''' ScanStartXcontacts first counts the whole table to see whether the page has any rows.
	''' </summary>
	Public Overridable Function FillPage(ByVal dataSet As xContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxContactsDataAdapter.FillPage
		Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
		InitializeMembers()
		Me.xContactsSet = dataSet
		Try
			LoadChildXcontacts(startRow, maxRows)
			dataSet.AcceptChanges()
		Finally
			Cleanup()
		End Try

		Return dataSet.Tables(0).Rows.Count - rowsBefore
	End Function


	''' <summary>
	''' Counts the whole table, disposing the DataStore even on failure.
	''' </summary>
	Public Overridable Function GetRecordCount() As Integer Implements IxContactsDataAdapter.GetRecordCount
		Try
			InitializeMembers()
			Return GetInternalRecordCount()
		Finally
			Cleanup()
		End Try
	End Function

	''' <summary>
	''' Unfiltered count, used by GetRecordCount and by the paging branches of ScanStartXcontacts
	''' and ScanByContactID.
	''' </summary>
	Private Function GetInternalRecordCount() As Integer
		connxContactsSelect4 = dsDefault.GetReadOnlyConnection()
		cmxContactsSelect4 = connxContactsSelect4.GetCommand("SELECT COUNT(*) " & _
		"FROM [xContacts] WITH (NOLOCK) ", False)
		xContactsSelect4 = cmxContactsSelect4.FetchData()

		If xContactsSelect4.IsDBNull(0) Then
			recordCount = 0
		Else
			recordCount = xContactsSelect4.GetInt32(0)
		End If
		xContactsSelect4.Close()
		dsDefault.CloseConnection(connxContactsSelect4)

		Return recordCount
	End Function


	''' <summary>
	''' Returns the same array on every call once it exists. A caller can therefore set
	''' fillDataParameters(0).Value and have the next Fill(xContactsDataSet) load that single
	''' contact. The parameter object comes from the SqlClient provider factory.
	''' </summary>
	Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements IDataAdapter.GetFillParameters
		If fillDataParameters Is Nothing Then
			Dim dbProviderFactory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
			Dim dbParameter1 As System.Data.Common.DbParameter = dbProviderFactory.CreateParameter()
			dbParameter1.ParameterName = "ContactID"
			dbParameter1.DbType = DbType.Int64
			fillDataParameters = New System.Data.common.DbParameter() {dbParameter1}
		End If

		Return fillDataParameters
	End Function

	''' <summary>
	''' Writes every changed row inside one transaction on the read-write connection: Added rows are
	''' inserted, Deleted rows deleted, and other changed rows updated. Any exception rolls the
	''' whole batch back and is rethrown, leaving the dataset's row states as they were. A dataset
	''' that is not an xContactsDataSet raises an ArgumentException.
	''' </summary>
	Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxContactsDataAdapter.Update
		InitializeMembers()
		xContactsSet = TryCast(dataSet, xContactsDataSet)
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
		If Not (xContactsSet Is Nothing) Then
			Try
				connDefault.BeginTransaction()
				Dim xContactsRowItem As xContactsDataSet.xContactsRow
				For Each xContactsRowItem in xContactsSet.xContacts
					rowxContacts = xContactsRowItem
					' Rows that helpers.IsRowChanged does not report as changed are skipped, so
					' they cause no database work.
					If helpers.IsRowChanged(rowxContacts) Then
						' ReadRowXcontacts must run first. It sets Gx_mode and _Gxremove, takes
						' the snapshot of original values for the concurrency check, and, for a
						' deleted row, swaps rowxContacts for a readable clone.
						ReadRowXcontacts()

						If rowxContacts.RowState = DataRowState.Added Then
							InsertXcontacts()
						Else
							' _Gxremove is True only for Deleted rows, so the remaining case here
							' is a modified row.
							If _Gxremove Then
								Delete()	
							Else
								UpdateXcontacts()
							End If
						End If

					End If
				Next
				' AcceptChanges runs only after every changed row was written and committed.
				connDefault.Commit()
				dataSet.AcceptChanges()
			Catch Ex As Exception
				' Rollback undoes every statement in this batch, including rows written before the
				' one that failed.
				connDefault.Rollback()
				Throw Ex
			Finally
				Cleanup()
			End Try
		Else
			Cleanup()
			Throw New ArgumentException(resourceManager.GetString("nulldset"))
		End If

		Return 0
	End Function


	''' <summary>
	''' Adds the row filled by the current scan step to the dataset's table.
	''' </summary>
	Private Sub LoadRowXcontacts()
		AddRowXcontacts()
	End Sub

	''' <summary>
	''' Copies each column's loaded value into the m__*Original fields, which
	''' CheckOptimisticConcurrencyXcontacts compares against the database. Existing rows use the
	''' Original version and added rows use the current value.
	''' </summary>
	Private Sub ReadRowXcontacts()
		Gx_mode = Mode.FromRowState(rowxContacts.RowState)
		If rowxContacts.RowState <> DataRowState.Added Then
			m__ContactCodeOriginal = rowxContacts("ContactCode", DataRowVersion.Original)
			m__ContactPositionOriginal = rowxContacts("ContactPosition", DataRowVersion.Original)
			m__ContactFirstNameOriginal = rowxContacts("ContactFirstName", DataRowVersion.Original)
			m__ContactLastNameOriginal = rowxContacts("ContactLastName", DataRowVersion.Original)
			m__ContactInitialsOriginal = rowxContacts("ContactInitials", DataRowVersion.Original)
			m__ContactPhone1Original = rowxContacts("ContactPhone1", DataRowVersion.Original)
			m__ContactPhone2Original = rowxContacts("ContactPhone2", DataRowVersion.Original)
			m__ContactMobileOriginal = rowxContacts("ContactMobile", DataRowVersion.Original)
			m__ContactFaxOriginal = rowxContacts("ContactFax", DataRowVersion.Original)
			m__ContactEmailOriginal = rowxContacts("ContactEmail", DataRowVersion.Original)
			m__ContactNoteOriginal = rowxContacts("ContactNote", DataRowVersion.Original)
			m__ContactIsActiveOriginal = rowxContacts("ContactIsActive", DataRowVersion.Original)
			m__ContactPictureOriginal = rowxContacts("ContactPicture", DataRowVersion.Original)
			m__SalutationIDOriginal = rowxContacts("SalutationID", DataRowVersion.Original)
			m__CompanyIDOriginal = rowxContacts("CompanyID", DataRowVersion.Original)
			m__DepartmentIDOriginal = rowxContacts("DepartmentID", DataRowVersion.Original)
		Else
			m__ContactCodeOriginal = rowxContacts("ContactCode")
			m__ContactPositionOriginal = rowxContacts("ContactPosition")
			m__ContactFirstNameOriginal = rowxContacts("ContactFirstName")
			m__ContactLastNameOriginal = rowxContacts("ContactLastName")
			m__ContactInitialsOriginal = rowxContacts("ContactInitials")
			m__ContactPhone1Original = rowxContacts("ContactPhone1")
			m__ContactPhone2Original = rowxContacts("ContactPhone2")
			m__ContactMobileOriginal = rowxContacts("ContactMobile")
			m__ContactFaxOriginal = rowxContacts("ContactFax")
			m__ContactEmailOriginal = rowxContacts("ContactEmail")
			m__ContactNoteOriginal = rowxContacts("ContactNote")
			m__ContactIsActiveOriginal = rowxContacts("ContactIsActive")
			m__ContactPictureOriginal = rowxContacts("ContactPicture")
			m__SalutationIDOriginal = rowxContacts("SalutationID")
			m__CompanyIDOriginal = rowxContacts("CompanyID")
			m__DepartmentIDOriginal = rowxContacts("DepartmentID")
		End If
		' Reading a Deleted DataRow's current values throws. For deletes, rowxContacts is
		' therefore replaced by a clone built from the original values, and later steps read
		' ContactID from that clone.
		_Gxremove = (rowxContacts.RowState = DataRowState.Deleted)
		If _Gxremove Then
			rowxContacts = CType(DataSetUtil.CloneOriginalDataRow(rowxContacts), xContactsDataSet.xContactsRow)
		End If
	End Sub

	''' <summary>
	''' Called only after a write reported a foreign-key error. It probes xSalutation, xCompanies
	''' and xDepartment in turn and throws the exception for the first parent whose key is missing.
	''' If all three parents exist, it throws the nested ForeignKeyNotFoundException with the
	''' "refinterror" text, so it never returns normally.
	''' </summary>
	Private Sub CheckIntegrityErrorsXcontacts()
		Dim connxxSalutation6 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmxxSalutation6 As ReadOnlyCommand = connxxSalutation6.GetCommand("SELECT [SalutationID] " & _
			"FROM [xSalutation] WITH (NOLOCK) " & _
			"WHERE [SalutationID] = @SalutationID ", False)
		If cmxxSalutation6.IDbCommand.Parameters.Count = 0 Then
			cmxxSalutation6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
		End If
		' The key comes from the row being written, so for an update this is the new SalutationID,
		' not the original one.
		cmxxSalutation6.SetParameter(0, rowxContacts("SalutationID"))

		Dim xxSalutation6 As IDataReader = cmxxSalutation6.FetchData()
		' HasMoreRows is False right after FetchData when no row matched, meaning the referenced
		' salutation does not exist.
		If Not cmxxSalutation6.HasMoreRows Then
			xxSalutation6.Close()
			dsDefault.CloseConnection(connxxSalutation6)
			Throw New xSalutationForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xSalutation")))
		End If

		xxSalutation6.Close()
		dsDefault.CloseConnection(connxxSalutation6)


		Dim connxxCompanies2 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmxxCompanies2 As ReadOnlyCommand = connxxCompanies2.GetCommand("SELECT [CompanyID] " & _
			"FROM [xCompanies] WITH (NOLOCK) " & _
			"WHERE [CompanyID] = @CompanyID ", False)
		If cmxxCompanies2.IDbCommand.Parameters.Count = 0 Then
			cmxxCompanies2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
		End If
		cmxxCompanies2.SetParameter(0, rowxContacts("CompanyID"))

		Dim xxCompanies2 As IDataReader = cmxxCompanies2.FetchData()
		If Not cmxxCompanies2.HasMoreRows Then
			xxCompanies2.Close()
			dsDefault.CloseConnection(connxxCompanies2)
			Throw New xCompaniesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCompanies")))
		End If

		xxCompanies2.Close()
		dsDefault.CloseConnection(connxxCompanies2)


		Dim connxxDepartment1 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmxxDepartment1 As ReadOnlyCommand = connxxDepartment1.GetCommand("SELECT [DepartmentID] " & _
			"FROM [xDepartment] WITH (NOLOCK) " & _
			"WHERE [DepartmentID] = @DepartmentID ", False)
		If cmxxDepartment1.IDbCommand.Parameters.Count = 0 Then
			cmxxDepartment1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		cmxxDepartment1.SetParameter(0, rowxContacts("DepartmentID"))

		Dim xxDepartment1 As IDataReader = cmxxDepartment1.FetchData()
		If Not cmxxDepartment1.HasMoreRows Then
			xxDepartment1.Close()
			dsDefault.CloseConnection(connxxDepartment1)
			Throw New xDepartmentForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xDepartment")))
		End If

		xxDepartment1.Close()
		dsDefault.CloseConnection(connxxDepartment1)

		' Inside this class, the unqualified name resolves to the nested
		' ForeignKeyNotFoundException, not the Deklarit base type.
		Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
	End Sub

	Private Sub GetByPrimaryKey()
		Dim connxxContacts7 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
		Dim cmxxContacts7 As ReadOnlyCommand = connxxContacts7.GetCommand("SELECT [ContactID], [ContactCode]," & _
			" [ContactPosition], [ContactFirstName], [ContactLastName], [ContactInitials], [ContactPhone1], " & _
			"[ContactPhone2], [ContactMobile], [ContactFax], [ContactEmail], [ContactNote], [ContactIsActive], [SalutationID], " & _
			"[CompanyID], [DepartmentID], [ContactPicture] " & _
			"FROM [xContacts] WITH (NOLOCK) " & _
			"WHERE [ContactID] = @ContactID ", False)
		If cmxxContacts7.IDbCommand.Parameters.Count = 0 Then
			cmxxContacts7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactID", DbType.Int64))
		End If
		cmxxContacts7.SetParameter(0, rowxContacts("ContactID"))

		Dim xxContacts7 As IDataReader = cmxxContacts7.FetchData()
		If cmxxContacts7.HasMoreRows Then
			RcdFound15 = 1
			rowxContacts("ContactID") = dsDefault.Db.GetInt64(xxContacts7, 0)
			rowxContacts("ContactCode") = dsDefault.Db.GetString(xxContacts7, 1)
			rowxContacts("ContactPosition") = dsDefault.Db.GetString(xxContacts7, 2)
			rowxContacts("ContactFirstName") = dsDefault.Db.GetString(xxContacts7, 3)
			rowxContacts("ContactLastName") = dsDefault.Db.GetString(xxContacts7, 4)
			rowxContacts("ContactInitials") = dsDefault.Db.GetString(xxContacts7, 5)
			rowxContacts("ContactPhone1") = dsDefault.Db.GetString(xxContacts7, 6)
			rowxContacts("ContactPhone2") = dsDefault.Db.GetString(xxContacts7, 7)
			rowxContacts("ContactMobile") = dsDefault.Db.GetString(xxContacts7, 8)
			rowxContacts("ContactFax") = dsDefault.Db.GetString(xxContacts7, 9)
			rowxContacts("ContactEmail") = dsDefault.Db.GetString(xxContacts7, 10)
			rowxContacts("ContactNote") = dsDefault.Db.GetString(xxContacts7, 11)
			rowxContacts("ContactIsActive") = dsDefault.Db.GetBoolean(xxContacts7, 12)
			rowxContacts("SalutationID") = dsDefault.Db.GetInt64(xxContacts7, 13)
			rowxContacts("CompanyID") = dsDefault.Db.GetInt64(xxContacts7, 14)
			rowxContacts("DepartmentID") = dsDefault.Db.GetInt64(xxContacts7, 15)
			rowxContacts("ContactPicture") = dsDefault.Db.GetBinary(xxContacts7, 16)
			sMode15 = Gx_mode
			Gx_mode = StatementType.Select
			Gx_mode = sMode15
		Else
			RcdFound15 = 0
		End If
		xxContacts7.Close()
		dsDefault.CloseConnection(connxxContacts7)
	End Sub

	''' <summary>
	''' Skipped for inserts. For updates and deletes, it re-reads the stored row on the
	''' transaction's connection WITH (UPDLOCK), which SQL Server holds until the transaction ends,
	''' and compares every column with the m__*Original snapshot. A missing row or any differing
	''' column throws xContactsDataChangedException, and a locked row throws
	''' xContactsDataLockedException.
	''' </summary>
	Private Sub CheckOptimisticConcurrencyXcontacts()
		If Not (Gx_mode = StatementType.Insert) Then
			Dim cmxxContacts6 As ReadWriteCommand = connDefault.GetCommand("SELECT [ContactID], [ContactCode]," & _
				" [ContactPosition], [ContactFirstName], [ContactLastName], [ContactInitials], [ContactPhone1], " & _
				"[ContactPhone2], [ContactMobile], [ContactFax], [ContactEmail], [ContactNote], [ContactIsActive], [SalutationID], " & _
				"[CompanyID], [DepartmentID], [ContactPicture] " & _
				"FROM [xContacts] WITH (UPDLOCK) " & _
				"WHERE [ContactID] = @ContactID ", False)
			If cmxxContacts6.IDbCommand.Parameters.Count = 0 Then
				cmxxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactID", DbType.Int64))
			End If
			cmxxContacts6.SetParameter(0, rowxContacts("ContactID"))

			Dim xxContacts6 As IDataReader = cmxxContacts6.FetchData()
			' When the command reports the row as locked, the reader is closed before throwing.
			If cmxxContacts6.Locked Then
				xxContacts6.Close()
				Throw New xContactsDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xContacts")))
			End If
			' _Condition carries the result across the chained tests below; once it is True, each
			' later test short-circuits on it.
			_Condition = False

			' Not HasMoreRows comes first, so when the row is gone OrElse stops before any column
			' is read from an empty reader.
			If (Not cmxxContacts6.HasMoreRows) OrElse (Not StringUtil.ObjectStringEquals(m__ContactCodeOriginal, dsDefault.Db.GetString(xxContacts6, 1))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactPositionOriginal, dsDefault.Db.GetString(xxContacts6, 2))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactFirstNameOriginal, dsDefault.Db.GetString(xxContacts6, 3))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactLastNameOriginal, dsDefault.Db.GetString(xxContacts6, 4))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactInitialsOriginal, dsDefault.Db.GetString(xxContacts6, 5))) Then
				_Condition = True
			End If

			If _Condition OrElse (Not StringUtil.ObjectStringEquals(m__ContactPhone1Original, dsDefault.Db.GetString(xxContacts6, 6))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactPhone2Original, dsDefault.Db.GetString(xxContacts6, 7))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactMobileOriginal, dsDefault.Db.GetString(xxContacts6, 8))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactFaxOriginal, dsDefault.Db.GetString(xxContacts6, 9))) OrElse (Not StringUtil.ObjectStringEquals(m__ContactEmailOriginal, dsDefault.Db.GetString(xxContacts6, 10))) Then
				_Condition = True
			End If

			' ContactIsActive and the three key columns use Equals on boxed values, the picture
			' goes through BlobUtil.IsEqual, and the text columns use
			' StringUtil.ObjectStringEquals.
			If _Condition OrElse (Not StringUtil.ObjectStringEquals(m__ContactNoteOriginal, dsDefault.Db.GetString(xxContacts6, 11))) OrElse (Not (m__ContactIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(xxContacts6, 12)))) OrElse (Not BlobUtil.IsEqual(m__ContactPictureOriginal, dsDefault.Db.GetBinary(xxContacts6, 16))) OrElse (Not (m__SalutationIDOriginal.Equals(dsDefault.Db.GetInt64(xxContacts6, 13)))) OrElse (Not (m__CompanyIDOriginal.Equals(dsDefault.Db.GetInt64(xxContacts6, 14)))) Then
				_Condition = True
			End If

			If _Condition OrElse (Not (m__DepartmentIDOriginal.Equals(dsDefault.Db.GetInt64(xxContacts6, 15)))) Then
				xxContacts6.Close()
				Throw New xContactsDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xContacts")))
			End If
			xxContacts6.Close()
		End If
	End Sub

	''' <summary>
	''' The order matters: first the concurrency check (which does nothing for inserts), then the
	''' Updating event so handlers can inspect the row, then the INSERT. The trailing SELECT
	''' SCOPE_IDENTITY() returns the identity value SQL Server generated, and that value is written
	''' back to ContactID.
	''' </summary>
	Private Sub InsertXcontacts()
		CheckOptimisticConcurrencyXcontacts()
		AfterConfirmXcontacts()
		Dim cmxContacts6 As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xContacts] ([ContactCode], " & _
			"[ContactPosition], [ContactFirstName], [ContactLastName], [ContactInitials], [ContactPhone1], " & _
			"[ContactPhone2], [ContactMobile], [ContactFax], [ContactEmail], " & _
			"[ContactNote], [ContactIsActive], [ContactPicture], [SalutationID], " & _
			"[CompanyID], [DepartmentID]) VALUES " & _
			"(@ContactCode, @ContactPosition, @ContactFirstName, " & _
			"@ContactLastName, @ContactInitials, @ContactPhone1, @ContactPhone2, " & _
			"@ContactMobile, @ContactFax, @ContactEmail, @ContactNote, " & _
			"@ContactIsActive, @ContactPicture, @SalutationID, @CompanyID," & _
			" @DepartmentID); SELECT SCOPE_IDENTITY()", False)
		' The order of the parameters here must match the SetParameter indexes 0 to 15 below. Each
		' text column is declared as AnsiString with length 50.
		If cmxContacts6.IDbCommand.Parameters.Count = 0 Then
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactCode", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPosition", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactFirstName", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactLastName", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactInitials", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPhone1", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPhone2", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactMobile", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactFax", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactEmail", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactNote", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactIsActive", DbType.Boolean))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPicture", DbType.Binary))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		' These ErrorMask bits tie foreign-key and duplicate-key failures to the ForeignKeyError
		' and DupKey flags that the code below reads.
		cmxContacts6.ErrorMask = cmxContacts6.ErrorMask Or ErrorMask.ForeignKeyError
		cmxContacts6.ErrorMask = cmxContacts6.ErrorMask Or ErrorMask.DupKey
		cmxContacts6.SetParameter(0, rowxContacts("ContactCode"))
		cmxContacts6.SetParameter(1, rowxContacts("ContactPosition"))
		cmxContacts6.SetParameter(2, rowxContacts("ContactFirstName"))
		cmxContacts6.SetParameter(3, rowxContacts("ContactLastName"))
		cmxContacts6.SetParameter(4, rowxContacts("ContactInitials"))
		cmxContacts6.SetParameter(5, rowxContacts("ContactPhone1"))
		cmxContacts6.SetParameter(6, rowxContacts("ContactPhone2"))
		cmxContacts6.SetParameter(7, rowxContacts("ContactMobile"))
		cmxContacts6.SetParameter(8, rowxContacts("ContactFax"))
		cmxContacts6.SetParameter(9, rowxContacts("ContactEmail"))
		cmxContacts6.SetParameter(10, rowxContacts("ContactNote"))
		cmxContacts6.SetParameter(11, rowxContacts("ContactIsActive"))
		cmxContacts6.SetParameter(12, rowxContacts("ContactPicture"))
		cmxContacts6.SetParameter(13, rowxContacts("SalutationID"))
		cmxContacts6.SetParameter(14, rowxContacts("CompanyID"))
		cmxContacts6.SetParameter(15, rowxContacts("DepartmentID"))
		Dim xxContacts6 As IDataReader = cmxContacts6.FetchData()
		' SCOPE_IDENTITY comes back as a decimal, so it is read with GetDecimal and converted.
		' When either error flag is set, the identity is not read.
		If Not cmxContacts6.ForeignKeyError AndAlso Not cmxContacts6.DupKey Then
			rowxContacts.ContactID = Convert.ToInt64(xxContacts6.GetDecimal(0))
			xxContacts6.Close()
		End If
		' CheckIntegrityErrorsXcontacts always throws, so the DupKey check is reached only when
		' there was no foreign-key error.
		If cmxContacts6.ForeignKeyError Then
			CheckIntegrityErrorsXcontacts()
		End If
		If cmxContacts6.DupKey Then
			Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
		End If
		' Updated fires after a successful insert but before the commit, so handlers see the new
		' ContactID while the row can still be rolled back.
		OnxContactsUpdated(New xContactsEventArgs(rowxContacts, StatementType.Insert))
		EndLevelXcontacts()
	End Sub

	''' <summary>
	''' Follows the same sequence as InsertXcontacts, except that the concurrency check does run and
	''' only foreign-key errors are masked. ContactID is the last parameter, at index 16, matching
	''' the WHERE clause.
	''' </summary>
	Private Sub UpdateXcontacts()
		CheckOptimisticConcurrencyXcontacts()
		AfterConfirmXcontacts()
		Dim cmxContacts6 As ReadWriteCommand = connDefault.GetCommand("UPDATE [xContacts] SET " & _
			"[ContactCode]=@ContactCode, " & _
			"[ContactPosition]=@ContactPosition, " & _
			"[ContactFirstName]=@ContactFirstName, " & _
			"[ContactLastName]=@ContactLastName, " & _
			"[ContactInitials]=@ContactInitials, " & _
			"[ContactPhone1]=@ContactPhone1, " & _
			"[ContactPhone2]=@ContactPhone2, " & _
			"[ContactMobile]=@ContactMobile, " & _
			"[ContactFax]=@ContactFax, " & _
			"[ContactEmail]=@ContactEmail, " & _
			"[ContactNote]=@ContactNote, " & _
			"[ContactIsActive]=@ContactIsActive, " & _
			"[ContactPicture]=@ContactPicture, " & _
			"[SalutationID]=@SalutationID, " & _
			"[CompanyID]=@CompanyID, " & _
			"[DepartmentID]=@DepartmentID  " & _
			"WHERE [ContactID] = @ContactID", False)
		If cmxContacts6.IDbCommand.Parameters.Count = 0 Then
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactCode", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPosition", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactFirstName", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactLastName", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactInitials", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPhone1", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPhone2", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactMobile", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactFax", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactEmail", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactNote", DbType.AnsiString, 50))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactIsActive", DbType.Boolean))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactPicture", DbType.Binary))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactID", DbType.Int64))
		End If
		cmxContacts6.ErrorMask = cmxContacts6.ErrorMask Or ErrorMask.ForeignKeyError
		cmxContacts6.SetParameter(0, rowxContacts("ContactCode"))
		cmxContacts6.SetParameter(1, rowxContacts("ContactPosition"))
		cmxContacts6.SetParameter(2, rowxContacts("ContactFirstName"))
		cmxContacts6.SetParameter(3, rowxContacts("ContactLastName"))
		cmxContacts6.SetParameter(4, rowxContacts("ContactInitials"))
		cmxContacts6.SetParameter(5, rowxContacts("ContactPhone1"))
		cmxContacts6.SetParameter(6, rowxContacts("ContactPhone2"))
		cmxContacts6.SetParameter(7, rowxContacts("ContactMobile"))
		cmxContacts6.SetParameter(8, rowxContacts("ContactFax"))
		cmxContacts6.SetParameter(9, rowxContacts("ContactEmail"))
		cmxContacts6.SetParameter(10, rowxContacts("ContactNote"))
		cmxContacts6.SetParameter(11, rowxContacts("ContactIsActive"))
		cmxContacts6.SetParameter(12, rowxContacts("ContactPicture"))
		cmxContacts6.SetParameter(13, rowxContacts("SalutationID"))
		cmxContacts6.SetParameter(14, rowxContacts("CompanyID"))
		cmxContacts6.SetParameter(15, rowxContacts("DepartmentID"))
		cmxContacts6.SetParameter(16, rowxContacts("ContactID"))
		cmxContacts6.ExecuteStmt()
		If cmxContacts6.ForeignKeyError Then
			CheckIntegrityErrorsXcontacts()
		End If
		OnxContactsUpdated(New xContactsEventArgs(rowxContacts, StatementType.Update))
		EndLevelXcontacts()
	End Sub

	''' <summary>
	''' Gx_mode is forced to Delete before the concurrency check and the Updating event, so both
	''' treat this as a delete. rowxContacts.Delete() acts on the clone made by ReadRowXcontacts;
	''' the dataset's own deleted row is cleared by AcceptChanges after the commit.
	''' </summary>
	Private Sub Delete()
		Gx_mode = StatementType.Delete
		CheckOptimisticConcurrencyXcontacts()
		AfterConfirmXcontacts()
		Dim cmxContacts6 As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xContacts] " & _
			" WHERE [ContactID] = @ContactID", False)
		If cmxContacts6.IDbCommand.Parameters.Count = 0 Then
			cmxContacts6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactID", DbType.Int64))
		End If
		cmxContacts6.ErrorMask = cmxContacts6.ErrorMask Or ErrorMask.ForeignKeyError
		cmxContacts6.SetParameter(0, rowxContacts("ContactID"))
		cmxContacts6.ExecuteStmt()
		OnxContactsUpdated(New xContactsEventArgs(rowxContacts, StatementType.Delete))
		rowxContacts.Delete()
		sMode15 = Gx_mode
		Gx_mode = StatementType.Delete
		EndLevelXcontacts()
		Gx_mode = sMode15
	End Sub

	''' <summary>
	''' Only resets IsModified, as the last step of each write.
	''' </summary>
	Private Sub EndLevelXcontacts()
		IsModified = 0
	End Sub

	Private Sub ScanByContactID(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxContactsSelect7 = dsDefault.GetReadOnlyConnection()
		m_WhereString = " WHERE TM1.[ContactID] = @ContactID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]"
			Else
				' m_WhereString was set just above and is not empty, so this picks " AND " to join
				' the NOT IN test to the existing filter.
				If String.Compare(m_WhereString.TrimEnd(" "), "".TrimEnd(" "), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim recordCount As Integer = GetInternalRecordCount()
				' Clamps the page to the rows that exist. With 25 rows, startRow 20 and maxRows
				' 10, the test 25 >= 30 fails and 25 >= 20 holds, giving 5. With startRow 30, both
				' tests fail and the result is 0.
				m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
				' An empty page returns before any reader is opened, so no rows are loaded and
				' RcdFound15 keeps the 0 set by Initialize.
				If m_TopRowCount = 0 Then
					Return
				End If
				' The innermost SELECT takes the first startRow keys, the middle one takes the
				' next maxRows keys not among them, and the outer one fetches full rows for those
				' keys, all in ContactID order.
				scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] IN ( " + "SELECT TOP " & maxRows.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[ContactID] NOT IN ( " + "SELECT TOP " & startRow.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]) " + "ORDER BY TM1.[ContactID]) ORDER BY TM1.[ContactID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID] "
		End If
		cmxContactsSelect7 = connxContactsSelect7.GetCommand(scmdbuf, False)
		If cmxContactsSelect7.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@ContactID", DbType.Int64))
		End If
		cmxContactsSelect7.SetParameter(0, rowxContacts("ContactID"))
		' FetchData leaves the reader on its first record and sets HasMoreRows, which
		' ScanLoadXcontacts tests next.
		xContactsSelect7 = cmxContactsSelect7.FetchData()
		RcdFound15 = 0
		ScanLoadXcontacts()
		LoadDataXcontacts(maxRows)
	End Sub

	''' <summary>
	''' Same three query shapes as ScanByContactID, filtered on DepartmentID; the page-size check
	''' counts only that department's contacts.
	''' </summary>
	Private Sub ScanByDepartmentID(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxContactsSelect7 = dsDefault.GetReadOnlyConnection()
		m_WhereString = " WHERE TM1.[DepartmentID] = @DepartmentID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]"
			Else
				If String.Compare(m_WhereString.TrimEnd(" "), "".TrimEnd(" "), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim recordCount As Integer = GetInternalRecordCountByDepartmentID(rowxContacts.DepartmentID)
				m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
				If m_TopRowCount = 0 Then
					Return
				End If
				scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] IN ( " + "SELECT TOP " & maxRows.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[ContactID] NOT IN ( " + "SELECT TOP " & startRow.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]) " + "ORDER BY TM1.[ContactID]) ORDER BY TM1.[ContactID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID] "
		End If
		cmxContactsSelect7 = connxContactsSelect7.GetCommand(scmdbuf, False)
		If cmxContactsSelect7.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@DepartmentID", DbType.Int64))
		End If
		cmxContactsSelect7.SetParameter(0, rowxContacts("DepartmentID"))
		xContactsSelect7 = cmxContactsSelect7.FetchData()
		RcdFound15 = 0
		ScanLoadXcontacts()
		LoadDataXcontacts(maxRows)
	End Sub

	''' <summary>
	''' Same three query shapes, filtered on SalutationID; the page-size check counts only contacts
	''' with that salutation.
	''' </summary>
	Private Sub ScanBySalutationID(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxContactsSelect7 = dsDefault.GetReadOnlyConnection()
		m_WhereString = " WHERE TM1.[SalutationID] = @SalutationID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]"
			Else
				If String.Compare(m_WhereString.TrimEnd(" "), "".TrimEnd(" "), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim recordCount As Integer = GetInternalRecordCountBySalutationID(rowxContacts.SalutationID)
				m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
				If m_TopRowCount = 0 Then
					Return
				End If
				scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] IN ( " + "SELECT TOP " & maxRows.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[ContactID] NOT IN ( " + "SELECT TOP " & startRow.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]) " + "ORDER BY TM1.[ContactID]) ORDER BY TM1.[ContactID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID] "
		End If
		cmxContactsSelect7 = connxContactsSelect7.GetCommand(scmdbuf, False)
		If cmxContactsSelect7.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SalutationID", DbType.Int64))
		End If
		cmxContactsSelect7.SetParameter(0, rowxContacts("SalutationID"))
		xContactsSelect7 = cmxContactsSelect7.FetchData()
		RcdFound15 = 0
		ScanLoadXcontacts()
		LoadDataXcontacts(maxRows)
	End Sub

	''' <summary>
	''' Same three query shapes, filtered on CompanyID; the page-size check counts only that
	''' company's contacts.
	''' </summary>
	Private Sub ScanByCompanyID(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxContactsSelect7 = dsDefault.GetReadOnlyConnection()
		m_WhereString = " WHERE TM1.[CompanyID] = @CompanyID"
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]"
			Else
				If String.Compare(m_WhereString.TrimEnd(" "), "".TrimEnd(" "), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim recordCount As Integer = GetInternalRecordCountByCompanyID(rowxContacts.CompanyID)
				m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
				If m_TopRowCount = 0 Then
					Return
				End If
				scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] IN ( " + "SELECT TOP " & maxRows.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[ContactID] NOT IN ( " + "SELECT TOP " & startRow.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]) " + "ORDER BY TM1.[ContactID]) ORDER BY TM1.[ContactID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID] "
		End If
		cmxContactsSelect7 = connxContactsSelect7.GetCommand(scmdbuf, False)
		If cmxContactsSelect7.IDbCommand.Parameters.Count = 0 Then
			cmxContactsSelect7.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
		End If
		cmxContactsSelect7.SetParameter(0, rowxContacts("CompanyID"))
		xContactsSelect7 = cmxContactsSelect7.FetchData()
		RcdFound15 = 0
		ScanLoadXcontacts()
		LoadDataXcontacts(maxRows)
	End Sub

	''' <summary>
	''' Unfiltered scan. For later pages, the WHERE before the NOT IN test is written directly into
	''' the query text because m_WhereString is empty.
	''' </summary>
	Private Sub ScanStartXcontacts(ByVal startRow As Integer, ByVal maxRows As Integer)
		connxContactsSelect7 = dsDefault.GetReadOnlyConnection()
		m_WhereString = ""
		If maxRows >= 0 Then
			If startRow = 0 Then
				scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]"
			Else
				If String.Compare(m_WhereString.TrimEnd(" "), "".TrimEnd(" "), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
					sWhereSep = " WHERE "
				Else
					sWhereSep = " AND "
				End If
				Dim recordCount As Integer = GetInternalRecordCount()
				m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
				If m_TopRowCount = 0 Then
					Return
				End If
				scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] IN ( " + "SELECT TOP " & maxRows.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK) WHERE TM1.[ContactID] NOT IN ( " + "SELECT TOP " & startRow.ToString() & " TM1.[ContactID]  " + "FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID]) " + "ORDER BY TM1.[ContactID]) ORDER BY TM1.[ContactID]"
			End If
		Else
			scmdbuf = "SELECT " & m_SelectString15 & " FROM [xContacts] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[ContactID] "
		End If
		cmxContactsSelect7 = connxContactsSelect7.GetCommand(scmdbuf, False)
		' No parameters are added, because this query has no filter.
		xContactsSelect7 = cmxContactsSelect7.FetchData()
		RcdFound15 = 0
		ScanLoadXcontacts()
		LoadDataXcontacts(maxRows)
	End Sub

	''' <summary>
	''' Advances the reader, records in HasMoreRows whether a record was read, and copies that
	''' record into the freshly created rowxContacts.
	''' </summary>
	Private Sub ScanNextXcontacts()
		cmxContactsSelect7.HasMoreRows = xContactsSelect7.Read()
		RcdFound15 = 0
		ScanLoadXcontacts()
	End Sub

	''' <summary>
	''' Copies the current reader record into rowxContacts by column ordinal, matching
	''' m_SelectString15, and sets RcdFound15 to 1. Callers zero RcdFound15 beforehand, so when
	''' there is no record it stays 0 and the row is left untouched.
	''' </summary>
	Private Sub ScanLoadXcontacts()
		Gx_mode = StatementType.Select
		If cmxContactsSelect7.HasMoreRows Then
			RcdFound15 = 1
			rowxContacts("ContactID") = dsDefault.Db.GetInt64(xContactsSelect7, 0)
			rowxContacts("ContactCode") = dsDefault.Db.GetString(xContactsSelect7, 1)
			rowxContacts("ContactPosition") = dsDefault.Db.GetString(xContactsSelect7, 2)
			rowxContacts("ContactFirstName") = dsDefault.Db.GetString(xContactsSelect7, 3)
			rowxContacts("ContactLastName") = dsDefault.Db.GetString(xContactsSelect7, 4)
			rowxContacts("ContactInitials") = dsDefault.Db.GetString(xContactsSelect7, 5)
			rowxContacts("ContactPhone1") = dsDefault.Db.GetString(xContactsSelect7, 6)
			rowxContacts("ContactPhone2") = dsDefault.Db.GetString(xContactsSelect7, 7)
			rowxContacts("ContactMobile") = dsDefault.Db.GetString(xContactsSelect7, 8)
			rowxContacts("ContactFax") = dsDefault.Db.GetString(xContactsSelect7, 9)
			rowxContacts("ContactEmail") = dsDefault.Db.GetString(xContactsSelect7, 10)
			rowxContacts("ContactNote") = dsDefault.Db.GetString(xContactsSelect7, 11)
			rowxContacts("ContactIsActive") = dsDefault.Db.GetBoolean(xContactsSelect7, 12)
			rowxContacts("SalutationID") = dsDefault.Db.GetInt64(xContactsSelect7, 13)
			rowxContacts("CompanyID") = dsDefault.Db.GetInt64(xContactsSelect7, 14)
			rowxContacts("DepartmentID") = dsDefault.Db.GetInt64(xContactsSelect7, 15)
			rowxContacts("ContactPicture") = dsDefault.Db.GetBinary(xContactsSelect7, 16)
		End If
	End Sub

	''' <summary>
	''' Closes the scan reader and its read-only connection once LoadDataXcontacts has finished
	''' looping.
	''' </summary>
	Private Sub ScanEndXcontacts()
		xContactsSelect7.Close()
		dsDefault.CloseConnection(connxContactsSelect7)
	End Sub

	''' <summary>
	''' Raises xContactsUpdating with the current Gx_mode before each write statement. A handler
	''' that throws stops the write, and inside Update the whole batch is rolled back.
	''' </summary>
	Private Sub AfterConfirmXcontacts()
		OnxContactsUpdating(New xContactsEventArgs(rowxContacts, Gx_mode))
	End Sub

	Private Sub CreateNewRowXcontacts()
		rowxContacts = xContactsSet.xContacts.NewxContactsRow()
	End Sub

	''' <summary>
	''' Starts the unfiltered load with a blank row for ScanStartXcontacts to fill. The dataset's
	''' EnforceConstraints flag is saved before the bulk add and put back to that value afterwards.
	''' </summary>
	Private Sub LoadChildXcontacts(ByVal startRow As Integer, ByVal maxRows As Integer)
		CreateNewRowXcontacts()
		Dim enforce As Boolean = xContactsSet.EnforceConstraints
		xContactsSet.xContacts.BeginLoadData()
		ScanStartXcontacts(startRow, maxRows)
		xContactsSet.xContacts.EndLoadData()
		xContactsSet.EnforceConstraints = enforce
	End Sub

	''' <summary>
	''' Each pass of the loop adds the filled row to the table, makes a new row and reads the next
	''' record. It stops when the reader runs out or when nCur reaches maxRows. With maxRows -1 only
	''' the reader ends it, and with maxRows 0 no row is added; for example, 7 records and maxRows 3
	''' add 3 rows.
	''' </summary>
	Private Sub LoadDataXcontacts(ByVal maxRows As Integer)
		Dim nCur As Int32 = 0
		If RcdFound15 <> 0 Then
			' Copies the record already loaded by the scan's first ScanLoadXcontacts call into the
			' same row again, so no record is skipped or added twice.
			ScanLoadXcontacts()
			Do While RcdFound15 <> 0 AndAlso nCur <> maxRows
				nCur = nCur + 1
				LoadRowXcontacts()
				CreateNewRowXcontacts()
				ScanNextXcontacts()
			Loop
		End If
		' The loop leaves RcdFound15 at 0 once the reader is exhausted. This sets it back to 1 so
		' callers can tell that rows were loaded.
		If nCur > 0 Then
			RcdFound15 = 1
		End If
		ScanEndXcontacts()
		' rowxContacts ends on the table's last row. If nothing new was loaded, that can be a row
		' that was there before the call.
		If (xContactsSet.xContacts.Count > 0) Then
			rowxContacts = xContactsSet.xContacts(xContactsSet.xContacts.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Wraps ScanByContactID between BeginLoadData and EndLoadData, restores EnforceConstraints,
	''' then points rowxContacts at the table's last row.
	''' </summary>
	Private Sub LoadByContactID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim enforce As Boolean = xContactsSet.EnforceConstraints
		xContactsSet.xContacts.BeginLoadData()
		ScanByContactID(startRow, maxRows)
		xContactsSet.xContacts.EndLoadData()
		xContactsSet.EnforceConstraints = enforce
		If xContactsSet.xContacts.Count > 0 Then
			rowxContacts = xContactsSet.xContacts(xContactsSet.xContacts.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Same wrapping for ScanByCompanyID.
	''' </summary>
	Private Sub LoadByCompanyID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim enforce As Boolean = xContactsSet.EnforceConstraints
		xContactsSet.xContacts.BeginLoadData()
		ScanByCompanyID(startRow, maxRows)
		xContactsSet.xContacts.EndLoadData()
		xContactsSet.EnforceConstraints = enforce
		If xContactsSet.xContacts.Count > 0 Then
			rowxContacts = xContactsSet.xContacts(xContactsSet.xContacts.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Same wrapping for ScanBySalutationID.
	''' </summary>
	Private Sub LoadBySalutationID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim enforce As Boolean = xContactsSet.EnforceConstraints
		xContactsSet.xContacts.BeginLoadData()
		ScanBySalutationID(startRow, maxRows)
		xContactsSet.xContacts.EndLoadData()
		xContactsSet.EnforceConstraints = enforce
		If xContactsSet.xContacts.Count > 0 Then
			rowxContacts = xContactsSet.xContacts(xContactsSet.xContacts.Count - 1)
		End If
	End Sub

	''' <summary>
	''' Same wrapping for ScanByDepartmentID.
	''' </summary>
	Private Sub LoadByDepartmentID(ByVal startRow As Integer, ByVal maxRows As Integer)
		Dim enforce As Boolean = xContactsSet.EnforceConstraints
		xContactsSet.xContacts.BeginLoadData()
		ScanByDepartmentID(startRow, maxRows)
		xContactsSet.xContacts.EndLoadData()
		xContactsSet.EnforceConstraints = enforce
		If xContactsSet.xContacts.Count > 0 Then
			rowxContacts = xContactsSet.xContacts(xContactsSet.xContacts.Count - 1)
		End If
	End Sub


	Private Sub AddRowXcontacts()
		xContactsSet.xContacts.AddxContactsRow(rowxContacts)
	End Sub

	''' <summary>
	''' Event data for xContactsUpdating and xContactsUpdated: the row being written and whether the
	''' statement is an insert, update or delete. For deletes, the row is the clone that holds the
	''' original values.
	''' </summary>
	Public Class xContactsEventArgs
		Inherits System.EventArgs

		Public Sub New(ByVal row As xContactsDataSet.xContactsRow, ByVal statementType As StatementType)
			MyBase.New()
			m_dataRow = row
			m_statementType = statementType
		End Sub

		Private m_statementType As StatementType
		Public ReadOnly Property StatementType() As StatementType
			Get
				Return m_statementType
			End Get
		End Property


		Private m_dataRow As xContactsDataSet.xContactsRow
		''' <summary>
		''' The row can be set, but the adapter never reads it back after raising an event, so
		''' replacing it does not change what is written.
		''' </summary>
		Public Property Row() As xContactsDataSet.xContactsRow
			Get
				Return m_dataRow
			End Get
			Set(ByVal Value As xContactsDataSet.xContactsRow)
				m_dataRow = Value
			End Set
		End Property
	End Class


	''' <summary>
	''' Thrown by the key-based Fill when no contact has the requested ContactID. Like the other
	''' nested exceptions below, it is marked Serializable and keeps the protected SerializationInfo
	''' constructor so it can be deserialized.
	''' </summary>
	<Serializable()> _
	Public Class xContactsNotFoundException
		Inherits Deklarit.DataNotFoundException
		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by CheckIntegrityErrorsXcontacts when the written row's SalutationID has no matching
	''' row in xSalutation.
	''' </summary>
	<Serializable()> _
	Public Class xSalutationForeignKeyNotFoundException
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
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by CheckIntegrityErrorsXcontacts when the written row's CompanyID has no matching row
	''' in xCompanies.
	''' </summary>
	<Serializable()> _
	Public Class xCompaniesForeignKeyNotFoundException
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
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by CheckIntegrityErrorsXcontacts when the written row's DepartmentID has no matching
	''' row in xDepartment.
	''' </summary>
	<Serializable()> _
	Public Class xDepartmentForeignKeyNotFoundException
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
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown when a foreign-key error was reported but all three parent rows exist.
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
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown by the concurrency check when the command reports the stored row as locked.
	''' </summary>
	<Serializable()> _
	Public Class xContactsDataLockedException
		Inherits Deklarit.DataLockedException
		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Thrown when the stored row is gone or differs from the values the dataset loaded.
	''' </summary>
	<Serializable()> _
	Public Class xContactsDataChangedException
		Inherits Deklarit.DataChangedException
		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal inner As Exception)
			MyBase.New(message, inner)
		End Sub
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
	End Class

	''' <summary>
	''' Raised after each successful insert, update or delete, before the transaction commits.
	''' </summary>
	Public Event xContactsUpdated As xContactsUpdateEventHandler
	Private Sub OnxContactsUpdated(ByVal e As xContactsEventArgs)
		RaiseEvent xContactsUpdated(Me, e)
	End Sub

	''' <summary>
	''' Raised before each write statement, after the concurrency check.
	''' </summary>
	Public Event xContactsUpdating As xContactsUpdateEventHandler
	Private Sub OnxContactsUpdating(ByVal e As xContactsEventArgs)
		RaiseEvent xContactsUpdating(Me, e)
	End Sub

	Public Delegate Sub xContactsUpdateEventHandler(ByVal sender As Object, ByVal e As xContactsEventArgs)

	''' <summary>
	''' Disposes the per-call DataStore. The fill, count and update methods call it, normally from a
	''' Finally block.
	''' </summary>
	Protected Sub Cleanup()
		dsDefault.Dispose()
	End Sub

	''' <summary>
	''' Resets every per-call scan, paging and snapshot field. The m__*Original snapshots start as
	''' fresh Object instances until ReadRowXcontacts overwrites them.
	''' </summary>
	Private Sub Initialize()
		resourceManager = Deklarit.Utils.ResourceManager.Instance
		resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
		RcdFound15 = 0
		scmdbuf = ""
		recordCount = 0
		_Gxremove = False
		m__ContactCodeOriginal = New Object
		m__ContactPositionOriginal = New Object
		m__ContactFirstNameOriginal = New Object
		m__ContactLastNameOriginal = New Object
		m__ContactInitialsOriginal = New Object
		m__ContactPhone1Original = New Object
		m__ContactPhone2Original = New Object
		m__ContactMobileOriginal = New Object
		m__ContactFaxOriginal = New Object
		m__ContactEmailOriginal = New Object
		m__ContactNoteOriginal = New Object
		m__ContactIsActiveOriginal = New Object
		m__ContactPictureOriginal = New Object
		m__SalutationIDOriginal = New Object
		m__CompanyIDOriginal = New Object
		m__DepartmentIDOriginal = New Object
		_Condition = False
		IsModified = 0
		m_WhereString = ""
		sWhereSep = ""
		m_TopRowCount = 0

		' The transaction from the named thread slot is picked up only when none is set. Once set,
		' it stays for every later call on this instance until it completes.
		If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
			Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
		End If
	End Sub

	Private dsDefault As DataStore
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager


	''' <summary>
	''' Holds 1 while the current scan step has a record and 0 otherwise; FillByContactID turns it
	''' into its Boolean result.
	''' </summary>
	Private RcdFound15 As Int16
	''' <summary>
	''' Set to 0 by Initialize and EndLevelXcontacts.
	''' </summary>
	Private IsModified As Int16
	''' <summary>
	''' SQL text built by the Scan methods before they create the command.
	''' </summary>
	Private scmdbuf As String
	''' <summary>
	''' Last result of a GetInternalRecordCount query.
	''' </summary>
	Private recordCount As Int32
	Private m_TopRowCount As Int32
	Private m_WhereString As String
	Private sWhereSep As String
	''' <summary>
	''' True while the row being processed in Update is a deletion.
	''' </summary>
	Private _Gxremove As Boolean
	Private _Condition As Boolean

	''' <summary>
	''' Each numbered group of connection, command and reader serves one query: groups 1 to 3 the
	''' filtered counts, group 4 the unfiltered count.
	''' </summary>
	Private connxContactsSelect1 As ReadOnlyConnection
	Private cmxContactsSelect1 As ReadOnlyCommand
	Private xContactsSelect1 As System.Data.IDataReader

	Private connxContactsSelect2 As ReadOnlyConnection
	Private cmxContactsSelect2 As ReadOnlyCommand
	Private xContactsSelect2 As System.Data.IDataReader

	Private connxContactsSelect3 As ReadOnlyConnection
	Private cmxContactsSelect3 As ReadOnlyCommand
	Private xContactsSelect3 As System.Data.IDataReader

	Private connxContactsSelect4 As ReadOnlyConnection
	Private cmxContactsSelect4 As ReadOnlyCommand
	Private xContactsSelect4 As System.Data.IDataReader

	''' <summary>
	''' Read-write connection for the current Update batch. Every write and the locked re-read go
	''' through it, so they share its transaction.
	''' </summary>
	Private connDefault As ReadWriteConnection

	''' <summary>
	''' Group used by every row scan; ScanNextXcontacts and ScanEndXcontacts act on whichever query
	''' the Scan method opened.
	''' </summary>
	Private connxContactsSelect7 As ReadOnlyConnection
	Private cmxContactsSelect7 As ReadOnlyCommand
	Private xContactsSelect7 As System.Data.IDataReader
	''' <summary>
	''' StatementType of the row being processed. ReadRowXcontacts sets it from the row state, scans
	''' force it to Select, and Delete forces it to Delete.
	''' </summary>
	Private Gx_mode As System.Data.StatementType
	''' <summary>
	''' Holds Gx_mode while Delete overrides it for EndLevelXcontacts.
	''' </summary>
	Private sMode15 As StatementType
	''' <summary>
	''' Values the current row had when loaded, compared field by field with the stored row before
	''' an update or delete.
	''' </summary>
	Private m__ContactCodeOriginal As Object
	Private m__ContactPositionOriginal As Object
	Private m__ContactFirstNameOriginal As Object
	Private m__ContactLastNameOriginal As Object
	Private m__ContactInitialsOriginal As Object
	Private m__ContactPhone1Original As Object
	Private m__ContactPhone2Original As Object
	Private m__ContactMobileOriginal As Object
	Private m__ContactFaxOriginal As Object
	Private m__ContactEmailOriginal As Object
	Private m__ContactNoteOriginal As Object
	Private m__ContactIsActiveOriginal As Object
	Private m__ContactPictureOriginal As Object
	Private m__SalutationIDOriginal As Object
	Private m__CompanyIDOriginal As Object
	Private m__DepartmentIDOriginal As Object
End Class
