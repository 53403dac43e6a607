Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Read-only adapter of the vwPatientStage search: patient stages joined to their outcome, stage,
''' patient and site, filtered by first name, last name, site and active flag, latest PatientStageID first, with
''' the statement and order of vwPatientStageDataReader.
''' </summary>
Public Class vwPatientStageDataAdapter
    Implements IvwPatientStageDataAdapter

    ''' <summary>
    ''' These are 22 columns in exactly the order of the vwPatientStageDataSet table's columns.
    ''' FillPage copies by position, so adding, removing or moving one here needs the same change in
    ''' that table.
    ''' </summary>
    Private Const SelectList As String = "TM1.[PatientStageID], TM1.[PatientID], T4.[PatientFirstName], " & _
        "T4.[PatientLastName], T4.[PatientDOB], T4.[PatientSex], T4.[PatientReferralDate], " & _
        "T4.[PatientSleepStudyDate], T4.[PatientBMI], T4.[PatientAHI], T4.[PatientBerlinPos], " & _
        "T4.[PatientESS], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[StageID], " & _
        "T3.[StageDescription], TM1.[OutcomeID], T2.[OutcomeDescription], " & _
        "TM1.[PatientStageNote], T4.[SiteID], T4.[PatientIsActive], T5.[SiteDescription]"
    ''' <summary>
    ''' Inner joins only: a patient stage whose outcome, stage, patient or site row is missing is
    ''' left out of both the fill and the count.
    ''' </summary>
    Private Const FromClause As String = " FROM (((([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 " & _
        "ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 " & _
        "ON T3.[StageID] = TM1.[StageID]) INNER JOIN [ptPatient] T4 " & _
        "ON T4.[PatientID] = TM1.[PatientID]) INNER JOIN [ptSite] T5 " & _
        "ON T5.[SiteID] = T4.[SiteID])"
    ''' <summary>
    ''' Each text parameter is wrapped in % on both sides, so every text test is a contains match,
    ''' and a patient whose tested column is null never matches. The active flag is an exact match,
    ''' so one call returns either active or inactive patients, never both.
    ''' </summary>
    Private Const Conditions As String = "  (T4.[PatientFirstName] like '%' + @strFirstName + '%') AND (T4.[PatientLastName] like '%' + @strLastName + '%') AND (T5.[SiteDescription] like '%' + @strSite + '%') AND (T4.[PatientIsActive] = @blnPatientIsActive)"
    ''' <summary>
    ''' Descending on PatientStageID, so the highest IDs come first. The paging query picks its IDs
    ''' by this same order.
    ''' </summary>
    Private Const OrderString As String = " ORDER BY  TM1.[PatientStageID] DESC"

    ''' <summary>
    ''' This is the raw condition given through Filter. filterString is its form from
    ''' QueryHelper.AddFilterString, computed once in the setter and put verbatim in front of
    ''' Conditions on every query. While Filter was never set it is Nothing, which VB concatenates
    ''' as an empty string.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    ' The filter arguments of the last call that took them, for the calls that take none.
    Private fillArguments As Object()
    ''' <summary>
    ''' GetCommand makes this store, and the Finally of the calling method disposes it. Each call
    ''' replaces it, so calls on one instance must not overlap.
    ''' </summary>
    Private dsDefault As DataStore

    Public Property Filter() As String Implements IvwPatientStageDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' Loads every matching row: start 0 with a negative maxRows.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientStageDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer Implements IvwPatientStageDataAdapter.Fill
        Return FillPage(dataSet, strFirstName, strLastName, strSite, blnPatientIsActive, 0, -1)
    End Function

    ''' <summary>
    ''' Loads maxRows rows after the first startRow ones; maxRows below 0 loads every row.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientStageDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientStageDataAdapter.FillPage
        ' Counted first so the result is the number of rows this call added, not the table's total
        ' when the set already held rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Stored before GetCommand, which reads the arguments from this field. This also makes
        ' them the ones that later argument-less Fill and FillPage calls reuse.
        fillArguments = New Object() {strFirstName, strLastName, strSite, blnPatientIsActive}
        Dim whereString As String = " WHERE " & filterString & Conditions
        Dim scmdbuf As String
        ' A negative maxRows wins over startRow: all rows load and startRow is ignored. Example of
        ' the last branch: startRow 20 and maxRows 10 take the 20 highest IDs, then the 10 highest
        ' IDs not among them, and the outer query loads the full rows for those 10, i.e. rows 21
        ' to 30 in descending order.
        If maxRows < 0 Then
            scmdbuf = "SELECT " & SelectList & FromClause & whereString & OrderString
        ElseIf startRow = 0 Then
            scmdbuf = "SELECT TOP " & maxRows.ToString() & " " & SelectList & FromClause & whereString & OrderString
        Else
            ' The innermost query takes the first startRow IDs, the middle one the next maxRows.
            scmdbuf = "SELECT " & SelectList & FromClause & " WHERE TM1.[PatientStageID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientStageID]" & FromClause & whereString & _
                " AND TM1.[PatientStageID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PatientStageID]" & FromClause & whereString & OrderString & ")" & OrderString & ")" & OrderString
        End If
        Try
            Dim command As ReadOnlyCommand = GetCommand(scmdbuf)
            Dim ptPatientStageSelect As IDataReader = command.FetchData()
            Dim i As Integer = 0
            ' Stops at the end of the data or after maxRows rows. With a negative maxRows, i
            ' counts up from 0 and never equals it, so only the end of data stops the loop. Each
            ' row is copied before Read advances.
            Do While command.HasMoreRows AndAlso i <> maxRows
                Dim rowptPatientStage As vwPatientStageDataSet.ptPatientStageRow = dataSet.ptPatientStage.NewptPatientStageRow()
                ' Copies by ordinal, relying on SelectList and the table's columns lining up one
                ' to one. A reader value that cannot convert to its column's type raises here.
                For column As Integer = 0 To ptPatientStageSelect.FieldCount - 1
                    rowptPatientStage(column) = ptPatientStageSelect.GetValue(column)
                Next
                dataSet.ptPatientStage.AddptPatientStageRow(rowptPatientStage)
                ' Accepting each row marks it Unchanged, so loaded rows do not show up as pending
                ' insertions in GetChanges or HasChanges.
                rowptPatientStage.AcceptChanges()
                i += 1
                command.HasMoreRows = ptPatientStageSelect.Read()
            Loop
            ptPatientStageSelect.Close()
        Finally
            ' Runs on success and on error, disposing the store that this call's GetCommand
            ' created.
            dsDefault.Dispose()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts with the same joins, filter and conditions as FillPage, but with no order or paging.
    ''' It also replaces the stored arguments used by argument-less fills.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer Implements IvwPatientStageDataAdapter.GetRecordCount
        fillArguments = New Object() {strFirstName, strLastName, strSite, blnPatientIsActive}
        Try
            Dim ptPatientStageSelect As IDataReader = GetCommand("SELECT COUNT(*)" & FromClause & " WHERE " & filterString & Conditions).FetchData()
            ' Assigning to the function name sets the return value, which the Finally leaves
            ' untouched.
            GetRecordCount = ptPatientStageSelect.GetInt32(0)
            ptPatientStageSelect.Close()
        Finally
            dsDefault.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills with the filter arguments of the last call that took them.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientStageDataSet) As Integer Implements IvwPatientStageDataAdapter.Fill
        Return FillPage(dataSet, 0, -1)
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwPatientStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientStageDataAdapter.FillPage
        ' No earlier call with arguments on this instance, so there is nothing to reuse.
        If fillArguments Is Nothing Then
            Throw New ArgumentException()
        End If
        ' CStr and CBool turn the stored objects back into the parameter types of the full
        ' FillPage.
        Return FillPage(dataSet, CStr(fillArguments(0)), CStr(fillArguments(1)), CStr(fillArguments(2)), CBool(fillArguments(3)), startRow, maxRows)
    End Function

    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IvwPatientStageDataAdapter.Fill
        Return FillPage(dataSet, 0, -1)
    End Function

    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientStageDataAdapter.FillPage
        ' A typed set is filled directly. Any other DataSet gets its rows through a temporary
        ' typed set.
        Dim vwPatientStageSet As vwPatientStageDataSet = TryCast(dataSet, vwPatientStageDataSet)
        If vwPatientStageSet IsNot Nothing Then
            Return FillPage(vwPatientStageSet, startRow, maxRows)
        End If
        vwPatientStageSet = New vwPatientStageDataSet()
        FillPage(vwPatientStageSet, startRow, maxRows)
        ' Merge copies the rows and, when the target lacks the ptPatientStage table, its schema as
        ' well.
        dataSet.Merge(vwPatientStageSet)
        ' The temporary set starts empty, so its row count equals the rows fetched.
        Return vwPatientStageSet.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' A command of a new data store, which joins the transaction in the thread's named slot, with
    ''' the filter arguments padded with % as the reader pads them.
    ''' </summary>
    Private Function GetCommand(ByVal scmdbuf As String) As ReadOnlyCommand
        ' Makes a new store per call, using the configured connection string and the transaction
        ' slot name, so the read joins a transaction held in that slot.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Dim command As ReadOnlyCommand = dsDefault.GetReadOnlyConnection().GetCommand(scmdbuf, False)
        ' Parameters are added in the order 0 to 3 that SetParameter uses below. The declared
        ' sizes 50, 50 and 250 are also the padding widths.
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSite", DbType.AnsiString, 250))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnPatientIsActive", DbType.Boolean))
        ' Each text argument is right-trimmed and then padded with % to its parameter width.
        ' Trailing % still match anything, so the test stays a contains match on the trimmed text.
        command.SetParameter(0, StringUtil.PadRight(StringUtil.RTrim(CStr(fillArguments(0))), 50, "%"))
        command.SetParameter(1, StringUtil.PadRight(StringUtil.RTrim(CStr(fillArguments(1))), 50, "%"))
        command.SetParameter(2, StringUtil.PadRight(StringUtil.RTrim(CStr(fillArguments(2))), 250, "%"))
        command.SetParameter(3, fillArguments(3))
        ' Or keeps the flags already set and adds NoDataFound.
        command.ErrorMask = command.ErrorMask Or ErrorMask.NoDataFound
        Return command
    End Function

End Class
