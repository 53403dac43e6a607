Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Read-only adapter of the vwCompanies search: companies joined to their company type, filtered
''' by code, name, company type, active flag and shown type, with the statement and order (none) of
''' vwCompaniesDataReader.
''' </summary>
Public Class vwCompaniesDataAdapter
    Implements IvwCompaniesDataAdapter

    ''' <summary>
    ''' The order of this list must match the column order of the xCompanies table, because FillPage
    ''' copies each field by ordinal.
    ''' </summary>
    Private Const SelectList As String = "TM1.[CompanyID], TM1.[CompanyCode], TM1.[CompanyName], TM1.[CompanyABN], TM1.[CompanyDate], " & _
        "TM1.[CompanyIsActive], TM1.[CompanyNote], T2.[CompanyTypeName], TM1.[CompanyWebsite]"
    ''' <summary>
    ''' With an inner join, companies whose CompanyTypeID has no matching row in xCompanyTypes never
    ''' appear in any result or count.
    ''' </summary>
    Private Const FromClause As String = " FROM ([xCompanies] TM1 INNER JOIN [xCompanyTypes] T2 ON T2.[CompanyTypeID] = TM1.[CompanyTypeID])"
    ''' <summary>
    ''' Code and name are wrapped in % and so match anywhere in the value. The company type is not
    ''' wrapped, so with GetCommand's % padding it matches only as a prefix. The two flags must be
    ''' equal to their values.
    ''' </summary>
    Private Const Conditions As String = "  (T2.[CompanyTypeName] like @strCompanyType) AND (TM1.[CompanyCode] like '%' + @strCode + '%') AND (TM1.[CompanyName] like '%' + @strName + '%') AND (TM1.[CompanyIsActive] = @blnIsActive) AND (T2.[CompanyTypeShow] = @blnShow)"
    ''' <summary>
    ''' Left empty, so none of the statements built with it gets an ORDER BY clause.
    ''' </summary>
    Private Const OrderString As String = ""

    Private filterCondition As String
    ''' <summary>
    ''' Derived from filterCondition by the Filter setter and placed directly before Conditions in
    ''' each WHERE clause. While it is unset it is Nothing, which &amp; treats as an empty string.
    ''' </summary>
    Private filterString As String
    ' The filter arguments of the last call that took them, for the calls that take none.
    Private fillArguments As Object()
    ''' <summary>
    ''' Replaced by each GetCommand call and disposed in the Finally block of the method that called
    ''' it. It is a field so that the Finally block can reach it.
    ''' </summary>
    Private dsDefault As DataStore

    Public Property Filter() As String Implements IvwCompaniesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Public Overridable Function Fill(ByVal dataSet As vwCompaniesDataSet, ByVal strCode As String, ByVal strName As String, ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean) As Integer Implements IvwCompaniesDataAdapter.Fill
        Return FillPage(dataSet, strCode, strName, strCompanyType, blnIsActive, blnShow, 0, -1)
    End Function

    ''' <summary>
    ''' Loads maxRows rows after the first startRow ones; maxRows below 0 loads every row.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwCompaniesDataSet, ByVal strCode As String, ByVal strName As String, ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompaniesDataAdapter.FillPage
        ' Rows already in the table are counted first, so the return value covers only the rows
        ' this call adds.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' These arguments are stored before GetCommand runs, because GetCommand reads the
        ' parameter values from this field rather than from its own arguments.
        fillArguments = New Object() {strCode, strName, strCompanyType, blnIsActive, blnShow}
        Dim whereString As String = " WHERE " & filterString & Conditions
        Dim scmdbuf As String
        ' Worked case: with startRow 20 and maxRows 10 the last branch runs. The innermost select
        ' takes 20 matching IDs, the middle one takes 10 matching IDs not among them, and the
        ' outer select loads those 10 companies. With maxRows -1, TOP is skipped.
        If maxRows < 0 Then
            scmdbuf = "SELECT " & SelectList & FromClause & whereString & OrderString
        ElseIf startRow = 0 Then
            scmdbuf = "SELECT TOP " & maxRows.ToString() & " " & SelectList & FromClause & whereString & OrderString
        Else
            ' The innermost query takes the first startRow IDs, the middle one the next maxRows.
            scmdbuf = "SELECT " & SelectList & FromClause & " WHERE TM1.[CompanyID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[CompanyID]" & FromClause & whereString & _
                " AND TM1.[CompanyID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[CompanyID]" & FromClause & whereString & OrderString & ")" & OrderString & ")" & OrderString
        End If
        Try
            Dim command As ReadOnlyCommand = GetCommand(scmdbuf)
            Dim xCompaniesSelect As IDataReader = command.FetchData()
            Dim i As Integer = 0
            ' With maxRows -1 the counter never reaches it, so the loop reads until the reader
            ' runs out. Otherwise it stops after maxRows rows.
            Do While command.HasMoreRows AndAlso i <> maxRows
                Dim rowxCompanies As vwCompaniesDataSet.xCompaniesRow = dataSet.xCompanies.NewxCompaniesRow()
                For column As Integer = 0 To xCompaniesSelect.FieldCount - 1
                    ' Copied by position, so field order in SelectList decides which column each
                    ' value lands in.
                    rowxCompanies(column) = xCompaniesSelect.GetValue(column)
                Next
                dataSet.xCompanies.AddxCompaniesRow(rowxCompanies)
                ' AcceptChanges marks the loaded row Unchanged, so it does not appear as a pending
                ' insert in GetChanges.
                rowxCompanies.AcceptChanges()
                i += 1
                ' Each row is copied before Read is called, so the first row is taken to be
                ' current once FetchData returns. The result of Read ends the loop when no rows
                ' remain.
                command.HasMoreRows = xCompaniesSelect.Read()
            Loop
            xCompaniesSelect.Close()
        Finally
            ' Disposes the data store that GetCommand created, whether the read completed or
            ' threw.
            dsDefault.Dispose()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount(ByVal strCode As String, ByVal strName As String, ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean) As Integer Implements IvwCompaniesDataAdapter.GetRecordCount
        ' Storing the arguments here also makes them the ones a later parameterless Fill or
        ' FillPage reuses.
        fillArguments = New Object() {strCode, strName, strCompanyType, blnIsActive, blnShow}
        Try
            ' Uses the same FROM and WHERE as FillPage but no TOP, so the count covers every
            ' match, whatever page is loaded.
            Dim xCompaniesSelect As IDataReader = GetCommand("SELECT COUNT(*)" & FromClause & " WHERE " & filterString & Conditions).FetchData()
            ' The count is read before Close, and assigning it to the function name makes it the
            ' return value once the Finally block has run.
            GetRecordCount = xCompaniesSelect.GetInt32(0)
            xCompaniesSelect.Close()
        Finally
            dsDefault.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills with the filter arguments of the last call that took them.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwCompaniesDataSet) As Integer Implements IvwCompaniesDataAdapter.Fill
        ' Calls the typed three-argument FillPage with startRow 0 and maxRows -1, which loads
        ' every matching row.
        Return FillPage(dataSet, 0, -1)
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwCompaniesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompaniesDataAdapter.FillPage
        ' Without an earlier call that took filter arguments there is nothing to search with, so
        ' this throws ArgumentException.
        If fillArguments Is Nothing Then
            Throw New ArgumentException()
        End If
        ' CStr and CBool turn the stored Object values back into the parameter types of the full
        ' FillPage.
        Return FillPage(dataSet, CStr(fillArguments(0)), CStr(fillArguments(1)), CStr(fillArguments(2)), CBool(fillArguments(3)), CBool(fillArguments(4)), startRow, maxRows)
    End Function

    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IvwCompaniesDataAdapter.Fill
        Return FillPage(dataSet, 0, -1)
    End Function

    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompaniesDataAdapter.FillPage
        ' TryCast returns Nothing for any other DataSet type instead of throwing.
        Dim vwCompaniesSet As vwCompaniesDataSet = TryCast(dataSet, vwCompaniesDataSet)
        If vwCompaniesSet IsNot Nothing Then
            Return FillPage(vwCompaniesSet, startRow, maxRows)
        End If
        vwCompaniesSet = New vwCompaniesDataSet()
        FillPage(vwCompaniesSet, startRow, maxRows)
        ' Any other DataSet is filled through a fresh typed set and then merged in; Merge adds the
        ' table to the target when it lacks one.
        dataSet.Merge(vwCompaniesSet)
        ' The fresh set started empty, so its row count is exactly the number of rows this call
        ' loaded.
        Return vwCompaniesSet.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' A command of a new data store, which joins the transaction in the thread's named slot, with
    ''' the filter arguments padded with % as the reader pads them.
    ''' </summary>
    Private Function GetCommand(ByVal scmdbuf As String) As ReadOnlyCommand
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Dim command As ReadOnlyCommand = dsDefault.GetReadOnlyConnection().GetCommand(scmdbuf, False)
        ' SetParameter below addresses parameters by index, so indexes 0 to 4 follow this Add
        ' order, not the order of fillArguments.
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCompanyType", DbType.AnsiString, 50))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        command.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnShow", DbType.Boolean))
        ' Index 0 is the company type, fillArguments(2). For example, "Sup  " is right-trimmed to
        ' "Sup" and padded with 47 % signs to 50 characters, so LIKE matches any type name
        ' beginning with Sup.
        command.SetParameter(0, StringUtil.PadRight(StringUtil.RTrim(CStr(fillArguments(2))), 50, "%"))
        command.SetParameter(1, StringUtil.PadRight(StringUtil.RTrim(CStr(fillArguments(0))), 50, "%"))
        command.SetParameter(2, StringUtil.PadRight(StringUtil.RTrim(CStr(fillArguments(1))), 50, "%"))
        ' The flags are passed as stored and compared with = in Conditions, so only rows with the
        ' same IsActive and Show values match.
        command.SetParameter(3, fillArguments(3))
        command.SetParameter(4, fillArguments(4))
        command.ErrorMask = command.ErrorMask Or ErrorMask.NoDataFound
        Return command
    End Function

End Class
