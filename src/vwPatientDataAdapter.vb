' Loads patient rows joined to their site into a typed dataset. Rows are filtered by substring
' matches on first name, last name, stage, outcome and site description, and by an exact match on
' the active flag. Each filtered Fill or FillPage resets the working fields with Initialize, saves
' the filter values in the AV fields and in fillDataParameters, and rebuilds the ORDER BY strings
' from Order. It then calls executePrivate, which builds the SELECT, binds the parameters and
' copies each reader row into a ptPatient row. GetInternalRecordCount runs a COUNT(*) over the
' same join and WHERE, and paging uses it to size the last page. The parameterless overloads
' replay the saved values, so a filtered call must come first.
Imports System.Data.Common

Imports Deklarit.Utils
Imports Deklarit.Data


''' <summary>
''' Every query works through instance fields: the filter values, the current row's column values,
''' the SQL text and the open connection and command. A call on one instance therefore depends on
''' what the previous call left in them.
''' </summary>
Public Class vwPatientDataAdapter
    Implements IDataAdapter
    Implements IvwPatientDataAdapter

    ''' <summary>
    ''' When this is set, both the count query and the row query open their connection through this
    ''' transaction's Connection. Otherwise they take a read-only connection from dsDefault.
    ''' Initialize may fill it from the thread's named data slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ' Automatically generated code - Start.
    ' For comments on this section, see the design template
    ' SnippetUse.xgd

    Public Sub New()
        ' The count query and the row query both use this one store, and Cleanup calls Dispose on
        ' it at the end of every fill and count.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' Initialize a sort order.
        Init_order_Ptpatient()

        ' Order is empty at this point, so both strings come out as " ORDER BY TM1.[PatientID]".
        ' Each Fill and FillPage rebuilds them, so changes to Order made after construction still
        ' take effect.
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)

    End Sub

    ''' <summary>
    ''' Both connection branches read this field, and Initialize only replaces it when it is Nothing
    ''' or its Connection is Nothing.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return(daCurrentTransaction)
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

   
    ''' <summary>
    ''' Holds OrderAttribute items, and GetOrderString casts each element to that type. Any other
    ''' element type fails in its For Each. Setting Nothing makes the Count check throw on the next
    ''' Fill.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return(orderArray)
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds " ORDER BY " followed by the columns, or " ORDER BY TM1.[PatientID]" for an empty list. An attribute whose
    ''' ascending flag equals AscendingOrder is sorted ascending, otherwise DESC, so passing False
    ''' flips every direction. Example: [PatientLastName ascending, PatientDOB descending] with True
    ''' gives " ORDER BY  TM1.[PatientLastName],  TM1.[PatientDOB] DESC". The column strings use the
    ''' TM1 and T2 aliases, so the result fits only queries that alias the tables that way.
    ''' TM1.[PatientID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim fullList As OrderAttribute
        Dim s As String = ""
        Dim sep As String = ""
        ' The first column gets the " ORDER BY " prefix, and from the second column on the
        ' separator becomes ", ".
        If (ListOrder.Count > 0) Then
            sep = " ORDER BY "
        End If
        For Each fullList In ListOrder
            If (fullList.OrderAttributeAscending = AscendingOrder) Then
                ' Ascending order.
                s = s + sep + " " + fullList.OrderAttributeString
            Else
                ' Descending order.
                s = s + sep + " " + fullList.OrderAttributeString + " DESC"
            End If
            sep = ", "
        Next
        ' The check is a plain text search. If the list already names PatientID, that entry keeps
        ' its own direction. Otherwise PatientID is appended ascending in both the normal and the
        ' reversed string, so reversing flips every listed column but not this tiebreaker.
        If Not s.Contains("TM1.[PatientID]") Then s = s & If(s = "", " ORDER BY ", ", ") & "TM1.[PatientID]"
        Return s

    End Function

    ''' <summary>
    ''' The getter always reports Passthrough, and the setter drops the value it is given.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get

        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The getter always reports Ignore, and the setter drops the value it is given.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get

        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is returned on each read, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Return New DataTableMappingCollection()
        End Get
    End Property

    ''' <summary>
    ''' Neither the database nor schemaType is consulted. The result is just the tables already in
    ''' dataSet, copied into an array in collection order.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim adapterTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(adapterTables, 0)
        Return adapterTables
    End Function

    ''' <summary>
    ''' Writing back is not supported; callers get InvalidOperationException for every dataset.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function

    ''' <summary>
    ''' The six parameters are created once, in the positional order that SetFillParameters and the
    ''' parameterless overloads index: 0 first name, 1 last name, 2 stage, 3 outcome, 4 site, 5
    ''' active flag. The SQL commands get their own parameters from dsDefault.GetDbParameter. These
    ''' six only carry the last filter values.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If (fillDataParameters Is Nothing) Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim strFirstName As DbParameter = factory.CreateParameter
            strFirstName.ParameterName = "strFirstName"
            strFirstName.DbType = DbType.AnsiString

            Dim strLastName As DbParameter = factory.CreateParameter
            strLastName.ParameterName = "strLastName"
            strLastName.DbType = DbType.AnsiString

            Dim strStage As DbParameter = factory.CreateParameter
            strStage.ParameterName = "strStage"
            strStage.DbType = DbType.AnsiString

            Dim strOutcome As DbParameter = factory.CreateParameter
            strOutcome.ParameterName = "strOutcome"
            strOutcome.DbType = DbType.AnsiString

            Dim strSite As DbParameter = factory.CreateParameter
            strSite.ParameterName = "strSite"
            strSite.DbType = DbType.AnsiString

            Dim blnPatientIsActive As DbParameter = factory.CreateParameter
            blnPatientIsActive.ParameterName = "blnPatientIsActive"
            blnPatientIsActive.DbType = DbType.Boolean

            Me.fillDataParameters = New DbParameter() { _
            strFirstName, strLastName, strStage, strOutcome, strSite, blnPatientIsActive}
        End If

        Return (fillDataParameters)

    End Function

    Private Sub SetFillParameters(ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean)

        ' Creating the array here lets a first call to GetRecordCount store values before any Fill
        ' has run.
        If (Me.fillDataParameters Is Nothing) Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strFirstName
        fillDataParameters(1).Value = strLastName
        fillDataParameters(2).Value = strStage
        fillDataParameters(3).Value = strOutcome
        fillDataParameters(4).Value = strSite
        fillDataParameters(5).Value = blnPatientIsActive

    End Sub


    ''' <summary>
    ''' The steps run in a set order. Initialize blanks the AV fields, so they are assigned only
    ''' after it. executePrivate reads the AV fields, not its arguments. Passing maxRows = -1
    ''' selects the unpaged query, and the row loop never stops on its count because iCount never
    ''' equals -1.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer Implements IvwPatientDataAdapter.Fill

        ' Counting the rows first makes the return value the number of rows added by this call,
        ' even when the dataset already held rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        Me.vwPatientSet = dataSet
        ' This stores the values for later parameterless Fill and FillPage calls. The query itself
        ' is bound from the AV fields.
        SetFillParameters(strFirstName, strLastName, strStage, strOutcome, strSite, blnPatientIsActive)

        AV8strFirs = strFirstName
        AV9strLast = strLastName
        AV10strSta = strStage
        AV11strOut = strOutcome
        AV12strSit = strSite
        AV13blnPat = blnPatientIsActive
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)


        Try
            Me.executePrivate(0, -1)

        Finally
            ' Cleanup sits in Finally so dsDefault is disposed even when the query throws. On
            ' success executePrivate has already called it once.
            Me.Cleanup()
        End Try

        ' This is the number of rows loaded. GetRecordCount gives the match count.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' startRow is the number of matching rows to skip and maxRows is the page size. For example,
    ''' startRow 20 with maxRows 10 loads rows 21 to 30 in Order sequence. A negative maxRows loads
    ''' every match after no skipping.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientDataSet, ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Initialize()
        Me.vwPatientSet = dataSet
        SetFillParameters(strFirstName, strLastName, strStage, strOutcome, strSite, blnPatientIsActive)

        AV8strFirs = strFirstName
        AV9strLast = strLastName
        AV10strSta = strStage
        AV11strOut = strOutcome
        AV12strSit = strSite
        AV13blnPat = blnPatientIsActive
        Me.orderString = GetOrderString(Me.Order, True)
        Me.reverseOrderString = GetOrderString(Me.Order, False)


        Try
            Me.executePrivate(startRow, maxRows)

        Finally
            Me.Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Neither Initialize nor the AV fields are used here. The arguments go straight to the count
    ''' query, and SetFillParameters also records them for later parameterless fills.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer Implements IvwPatientDataAdapter.GetRecordCount

        Dim iRecordCount As Integer

        Try
            SetFillParameters(strFirstName, strLastName, strStage, strOutcome, strSite, blnPatientIsActive)
            iRecordCount = Me.GetInternalRecordCount(strFirstName, strLastName, strStage, strOutcome, strSite, blnPatientIsActive)
        Finally
            Me.Cleanup()
        End Try

        Return (iRecordCount)

    End Function

    Private Function GetInternalRecordCount(ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As Integer

        ' Initialize the Select command.
        If (Not Me.daCurrentTransaction Is Nothing) Then
            ' Reusing the transaction's connection lets the count see rows that the transaction
            ' has written but not yet committed.
            connptPatientSelect1 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connptPatientSelect1 = dsDefault.GetReadOnlyConnection()
        End If

        Dim strWhere As String
        ' filterString is Nothing until Filter is set, and VB string concatenation then treats it
        ' as empty. Once set, its text sits directly between WHERE and the first LIKE. Each LIKE
        ' is a substring match, and rows with NULL in a tested column never match.
        strWhere = " WHERE " + filterString + "  (TM1.[PatientFirstName] like '%' + @strFirstName + '%') " + _
        "AND (TM1.[PatientLastName] like '%' + @strLastName + '%') AND (TM1.[PatientCurrentStage] like '%' + @strStage + '%') " + _
        "AND (TM1.[PatientCurrentStageOutcome] like '%' + @strOutcome + '%') AND (T2.[SiteDescription] like '%' + " + _
        "@strSite + '%') AND (TM1.[PatientIsActive] = @blnPatientIsActive)"

        ' The count uses the same join and WHERE as executePrivate but no ORDER BY, so it agrees
        ' with the number of rows the unpaged Fill would load.
        scmdbuf = "SELECT COUNT(*) FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID])" + strWhere + "  "
        Me.cmptPatientSelect1 = Me.connptPatientSelect1.GetCommand(scmdbuf, False)

        ' The Count check keeps the six parameters from being added twice if GetCommand returns a
        ' command that already has them. SetParameter indices 0 to 5 follow this add order.
        If (Me.cmptPatientSelect1.IDbCommand.Parameters.Count = 0) Then
            Me.cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
            Me.cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
            Me.cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStage", DbType.AnsiString, 250))
            Me.cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strOutcome", DbType.AnsiString, 250))
            Me.cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSite", DbType.AnsiString, 50))
            Me.cmptPatientSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnPatientIsActive", DbType.Boolean))
        End If

        ' Each text value is right-trimmed and padded with '%' to the parameter's declared size of
        ' 50 or 250. The extra wildcards do not change the match. For example, "Sm " becomes "Sm"
        ' followed by 48 '%' characters, which still matches any first name containing "Sm". An
        ' empty value becomes all wildcards and matches any non-null value.
        lV8strFirs = StringUtil.PadRight(StringUtil.RTrim(strFirstName), 50, "%")
        lV9strLast = StringUtil.PadRight(StringUtil.RTrim(strLastName), 50, "%")
        lV10strSta = StringUtil.PadRight(StringUtil.RTrim(strStage), 250, "%")
        lV11strOut = StringUtil.PadRight(StringUtil.RTrim(strOutcome), 250, "%")
        lV12strSit = StringUtil.PadRight(StringUtil.RTrim(strSite), 50, "%")
        Me.cmptPatientSelect1.SetParameter(0, lV8strFirs)
        Me.cmptPatientSelect1.SetParameter(1, lV9strLast)
        Me.cmptPatientSelect1.SetParameter(2, lV10strSta)
        Me.cmptPatientSelect1.SetParameter(3, lV11strOut)
        Me.cmptPatientSelect1.SetParameter(4, lV12strSit)
        Me.cmptPatientSelect1.SetParameter(5, blnPatientIsActive)
        Me.cmptPatientSelect1.ErrorMask = Me.cmptPatientSelect1.ErrorMask Or ErrorMask.NoDataFound

        Me.ptPatientSelect1 = Me.cmptPatientSelect1.FetchData()

        ' A null first column is read as 0 matches.
        If (Me.ptPatientSelect1.IsDBNull(0)) Then
            m_RecordCount = 0
        Else
            m_RecordCount = Me.ptPatientSelect1.GetInt32(0)
        End If

        ' The reader and connection are closed before returning, and the count is also left in
        ' m_RecordCount.
        Me.ptPatientSelect1.Close()
        dsDefault.CloseConnection(connptPatientSelect1)
        Return (m_RecordCount)

    End Function


    ''' <summary>
    ''' A typed dataset is filled directly. Any other dataset gets a temporary typed set that is
    ''' filled and then merged in, and the return value is the temporary set's row count. Both paths
    ''' go through the parameterless typed Fill, so they throw ArgumentException unless filter
    ''' values were stored earlier.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwPatientDataAdapter.Fill

        vwPatientSet = TryCast(dataSet, vwPatientDataSet)

        If (Not vwPatientSet Is Nothing) Then
            Return (Fill(vwPatientSet))
        End If

        vwPatientSet = New vwPatientDataSet()
        Fill(vwPatientSet)
        dataSet.Merge(vwPatientSet)

        Return vwPatientSet.Tables(0).Rows.Count

    End Function

    ''' <summary>
    ''' This follows the same routing as Fill(DataSet). The caller's startRow and maxRows are passed
    ''' on, and the stored filter values are replayed.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientDataAdapter.FillPage

        vwPatientSet = TryCast(dataSet, vwPatientDataSet)

        If (Not vwPatientSet Is Nothing) Then
            Return (FillPage(vwPatientSet, startRow, maxRows))
        End If

        vwPatientSet = New vwPatientDataSet()
        FillPage(vwPatientSet, startRow, maxRows)
        dataSet.Merge(vwPatientSet)

        Return vwPatientSet.Tables(0).Rows.Count

    End Function

    Public Overridable Function Fill(ByVal dataSet As vwPatientDataSet) As Integer Implements IvwPatientDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        ' Only slot 0 is checked. Storing Nothing as the first name therefore also leads to
        ' ArgumentException. Slot 5 is replayed by turning the stored Boolean into "True" or
        ' "False" and parsing it back.
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), fillDataParameters(2).Value.ToString(), fillDataParameters(3).Value.ToString(), fillDataParameters(4).Value.ToString(), Boolean.Parse(fillDataParameters(5).Value.ToString()))
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwPatientDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count


        ' The replay rule is the same as in the parameterless Fill: slot 0 must hold a value, and
        ' slot 5 goes through Boolean.Parse.
        If (Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), fillDataParameters(2).Value.ToString(), fillDataParameters(3).Value.ToString(), fillDataParameters(4).Value.ToString(), Boolean.Parse(fillDataParameters(5).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' This reads its filter from the AV fields and its target from vwPatientSet, both set by the
    ''' filtered Fill and FillPage. It picks one of three SQL shapes. A negative maxRows gives every
    ''' match. Otherwise startRow 0 gives TOP maxRows, and any other startRow gives a nested NOT IN
    ''' page.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        ' Initialize the Select command.
        If (Not Me.daCurrentTransaction Is Nothing) Then
            connptPatientSelect2 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connptPatientSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        ' This WHERE matches the one in GetInternalRecordCount, so the page-size count and the row
        ' query test the same rows.
        m_WhereString = " WHERE " + filterString + "  (TM1.[PatientFirstName] like '%' + @strFirstName + '%') " + _
        "AND (TM1.[PatientLastName] like '%' + @strLastName + '%') AND (TM1.[PatientCurrentStage] like '%' + @strS" + _
        "tage + '%') AND (TM1.[PatientCurrentStageOutcome] like '%' + @strOutcome + '%') AND (T2.[SiteDescription] " + _
        "like '%' + @strSite + '%') AND (TM1.[PatientIsActive] = @blnPatientIsActive)"

        ' With maxRows 0 and startRow 0 the query is "SELECT TOP 0", and the loop also stops at
        ' once because iCount starts equal to maxRows.
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientReferralDate], T2.[SiteDescription], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[SiteID] FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID])" + m_WhereString + "" + orderString + ""
            Else
                Dim strWhereTmp As String = m_WhereString.TrimEnd(" "c)
                Dim strCheckWhereVS As String = ""
                ' strCheckWhereVS is empty and m_WhereString was just given its conditions, so the
                ' comparison fails and sWhereSep becomes " AND ". That joins the NOT IN test onto
                ' the existing WHERE.
                If (0 = strWhereTmp.CompareTo(strCheckWhereVS.TrimEnd(" "c))) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                Dim iExtemadedRecordCount As Integer

                ' The page query needs the total number of matches to know whether anything lies
                ' past startRow.
                iExtemadedRecordCount = GetInternalRecordCount(AV8strFirs, AV9strLast, AV10strSta, AV11strOut, AV12strSit, AV13blnPat)

                ' The value is the number of rows left in the page. With 45 matches, startRow 40
                ' and maxRows 10: 45 >= 50 fails and 45 >= 40 holds, giving 5. With 100 matches it
                ' is 10. With 30 matches, 30 >= 40 fails and the value is 0.
                m_TopRowCount = CType(IIf(iExtemadedRecordCount >= startRow + maxRows, maxRows, IIf(iExtemadedRecordCount >= startRow, iExtemadedRecordCount - startRow, 0)), Integer)
                If 0 = m_TopRowCount Then
                    ' When the page would be empty the method ends here without running the row
                    ' query. The caller's Finally still runs Cleanup.
                    Return
                End If


                ' The innermost SELECT takes the first startRow IDs in Order sequence. The middle
                ' SELECT takes the next maxRows IDs not in that set, and the outer SELECT fetches
                ' full rows for those IDs and sorts them again. With startRow 20 and maxRows 10
                ' that is rows 21 to 30. The three copies of m_WhereString share the same six
                ' bound parameters. TOP picks a fixed set only because GetOrderString always ends
                ' with PatientID.
                scmdbuf = "SELECT TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientReferralDate], T2.[SiteDescription], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[SiteID] FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID]) " & _
                "WHERE TM1.[PatientID] IN ( " & _
                         "SELECT TOP " & maxRows.ToString() & " TM1.[PatientID]  FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID])" + m_WhereString + "" + sWhereSep & _
                                    "TM1.[PatientID] NOT IN ( " & _
                                        "SELECT TOP " & startRow.ToString() & " TM1.[PatientID]  FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID])" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + ""
            End If
        Else
            ' No TOP here: every match is loaded in Order sequence.
            scmdbuf = "SELECT TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientReferralDate], T2.[SiteDescription], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[SiteID] FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID])" + m_WhereString + "" + orderString + " "
        End If

        Me.cmptPatientSelect2 = Me.connptPatientSelect2.GetCommand(scmdbuf, False)

        If (Me.cmptPatientSelect2.IDbCommand.Parameters.Count = 0) Then
            Me.cmptPatientSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
            Me.cmptPatientSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
            Me.cmptPatientSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStage", DbType.AnsiString, 250))
            Me.cmptPatientSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strOutcome", DbType.AnsiString, 250))
            Me.cmptPatientSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSite", DbType.AnsiString, 50))
            Me.cmptPatientSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnPatientIsActive", DbType.Boolean))
        End If

        ' Padding works as in GetInternalRecordCount, but it reads the AV fields saved by the
        ' calling Fill.
        lV8strFirs = StringUtil.PadRight(StringUtil.RTrim(AV8strFirs), 50, "%")
        lV9strLast = StringUtil.PadRight(StringUtil.RTrim(AV9strLast), 50, "%")
        lV10strSta = StringUtil.PadRight(StringUtil.RTrim(AV10strSta), 250, "%")
        lV11strOut = StringUtil.PadRight(StringUtil.RTrim(AV11strOut), 250, "%")
        lV12strSit = StringUtil.PadRight(StringUtil.RTrim(AV12strSit), 50, "%")
        Me.cmptPatientSelect2.SetParameter(0, lV8strFirs)
        Me.cmptPatientSelect2.SetParameter(1, lV9strLast)
        Me.cmptPatientSelect2.SetParameter(2, lV10strSta)
        Me.cmptPatientSelect2.SetParameter(3, lV11strOut)
        Me.cmptPatientSelect2.SetParameter(4, lV12strSit)
        Me.cmptPatientSelect2.SetParameter(5, AV13blnPat)
        Me.cmptPatientSelect2.ErrorMask = Me.cmptPatientSelect2.ErrorMask Or ErrorMask.NoDataFound

        Me.ptPatientSelect2 = Me.cmptPatientSelect2.FetchData()

        ' Loop through all the rows.
        Dim iCount As Integer = 0
        ' The loop stops after maxRows rows or at the end of the reader. HasMoreRows is refreshed
        ' by the Read at the end of each pass.
        While (Me.cmptPatientSelect2.HasMoreRows AndAlso Not iCount = maxRows)

            ' Get column values (m__* store "IsNull" values).
            m_PatientID = dsDefault.Db.GetInt64(Me.ptPatientSelect2, 0, m__PatientIDIsNull)
            m_PatientFirstName = dsDefault.Db.GetString(Me.ptPatientSelect2, 1, m__PatientFirstNameIsNull)
            m_PatientLastName = dsDefault.Db.GetString(Me.ptPatientSelect2, 2, m__PatientLastNameIsNull)
            m_PatientDOB = dsDefault.Db.GetDateTime(Me.ptPatientSelect2, 3, m__PatientDOBIsNull)
            m_PatientSex = dsDefault.Db.GetString(Me.ptPatientSelect2, 4, m__PatientSexIsNull)
            m_PatientReferralDate = dsDefault.Db.GetDateTime(Me.ptPatientSelect2, 5, m__PatientReferralDateIsNull)
            m_SiteDescription = dsDefault.Db.GetString(Me.ptPatientSelect2, 6, m__SiteDescriptionIsNull)
            m_PatientSleepStudyDate = dsDefault.Db.GetDateTime(Me.ptPatientSelect2, 7, m__PatientSleepStudyDateIsNull)
            m_PatientBMI = dsDefault.Db.GetDecimal(Me.ptPatientSelect2, 8, m__PatientBMIIsNull)
            m_PatientESS = dsDefault.Db.GetDecimal(Me.ptPatientSelect2, 9, m__PatientESSIsNull)
            m_PatientBerlinPos = dsDefault.Db.GetDecimal(Me.ptPatientSelect2, 10, m__PatientBerlinPosIsNull)
            m_PatientAHI = dsDefault.Db.GetDecimal(Me.ptPatientSelect2, 11, m__PatientAHIIsNull)
            m_PatientCurrentStage = dsDefault.Db.GetString(Me.ptPatientSelect2, 12, m__PatientCurrentStageIsNull)
            m_PatientCurrentStageOutcome = dsDefault.Db.GetString(Me.ptPatientSelect2, 13, m__PatientCurrentStageOutcomeIsNull)
            m_PatientNotes = dsDefault.Db.GetString(Me.ptPatientSelect2, 14, m__PatientNotesIsNull)
            m_PatientIsActive = dsDefault.Db.GetBoolean(Me.ptPatientSelect2, 15, m__PatientIsActiveIsNull)
            m_PatientTherapyInfoSymptoms = dsDefault.Db.GetString(Me.ptPatientSelect2, 16, m__PatientTherapyInfoSymptomsIsNull)
            m_PatientTherapyInfoMachineName = dsDefault.Db.GetString(Me.ptPatientSelect2, 17, m__PatientTherapyInfoMachineNameIsNull)
            m_PatientTherapyInfoMachineSerial = dsDefault.Db.GetString(Me.ptPatientSelect2, 18, m__PatientTherapyInfoMachineSerialIsNull)
            m_SiteID = dsDefault.Db.GetInt64(Me.ptPatientSelect2, 19, m__SiteIDIsNull)
            m_SiteDescription = dsDefault.Db.GetString(Me.ptPatientSelect2, 6, m__SiteDescriptionIsNull)

            ' A new row is built for each reader row. Any column whose flag is set gets DBNull
            ' instead of the typed default left in the field.
            rowptPatient = vwPatientSet.ptPatient.NewptPatientRow()
            rowptPatient("PatientID") = IIf(m__PatientIDIsNull, System.Convert.DBNull, m_PatientID)
            rowptPatient("PatientFirstName") = IIf(m__PatientFirstNameIsNull, System.Convert.DBNull, m_PatientFirstName)
            rowptPatient("PatientLastName") = IIf(m__PatientLastNameIsNull, System.Convert.DBNull, m_PatientLastName)
            rowptPatient("PatientDOB") = IIf(m__PatientDOBIsNull, System.Convert.DBNull, m_PatientDOB)
            rowptPatient("PatientSex") = IIf(m__PatientSexIsNull, System.Convert.DBNull, m_PatientSex)
            rowptPatient("PatientReferralDate") = IIf(m__PatientReferralDateIsNull, System.Convert.DBNull, m_PatientReferralDate)
            rowptPatient("SiteDescription") = IIf(m__SiteDescriptionIsNull, System.Convert.DBNull, m_SiteDescription)
            rowptPatient("PatientSleepStudyDate") = IIf(m__PatientSleepStudyDateIsNull, System.Convert.DBNull, m_PatientSleepStudyDate)
            rowptPatient("PatientBMI") = IIf(m__PatientBMIIsNull, System.Convert.DBNull, m_PatientBMI)
            rowptPatient("PatientESS") = IIf(m__PatientESSIsNull, System.Convert.DBNull, m_PatientESS)
            rowptPatient("PatientBerlinPos") = IIf(m__PatientBerlinPosIsNull, System.Convert.DBNull, m_PatientBerlinPos)
            rowptPatient("PatientAHI") = IIf(m__PatientAHIIsNull, System.Convert.DBNull, m_PatientAHI)
            rowptPatient("PatientCurrentStage") = IIf(m__PatientCurrentStageIsNull, System.Convert.DBNull, m_PatientCurrentStage)
            rowptPatient("PatientCurrentStageOutcome") = IIf(m__PatientCurrentStageOutcomeIsNull, System.Convert.DBNull, m_PatientCurrentStageOutcome)
            rowptPatient("PatientNotes") = IIf(m__PatientNotesIsNull, System.Convert.DBNull, m_PatientNotes)
            rowptPatient("PatientIsActive") = IIf(m__PatientIsActiveIsNull, System.Convert.DBNull, m_PatientIsActive)
            rowptPatient("PatientTherapyInfoSymptoms") = IIf(m__PatientTherapyInfoSymptomsIsNull, System.Convert.DBNull, m_PatientTherapyInfoSymptoms)
            rowptPatient("PatientTherapyInfoMachineName") = IIf(m__PatientTherapyInfoMachineNameIsNull, System.Convert.DBNull, m_PatientTherapyInfoMachineName)
            rowptPatient("PatientTherapyInfoMachineSerial") = IIf(m__PatientTherapyInfoMachineSerialIsNull, System.Convert.DBNull, m_PatientTherapyInfoMachineSerial)

            ' AddRowPtpatient adds the row to vwPatientSet, so that field must already point at
            ' the target dataset.
            Me.AddRowPtpatient()
            iCount = iCount + 1
            Me.cmptPatientSelect2.HasMoreRows = Me.ptPatientSelect2.Read()
        End While

        ' The reader and connection are closed before Cleanup disposes dsDefault.
        Me.ptPatientSelect2.Close()
        dsDefault.CloseConnection(connptPatientSelect2)
        Me.Cleanup()

    End Sub

    ''' <summary>
    ''' This is called at the end of executePrivate and in the Finally blocks of Fill, FillPage and
    ''' GetRecordCount, so it can run more than once per call.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' AcceptChanges leaves each loaded row Unchanged, so the rows are not treated as pending
    ''' inserts later.
    ''' </summary>
    Private Sub AddRowPtpatient()

        vwPatientSet.ptPatient.AddptPatientRow(rowptPatient)
        rowptPatient.AcceptChanges()

    End Sub

    ''' <summary>
    ''' The getter returns the raw condition. The setter converts it once through
    ''' QueryHelper.AddFilterString into filterString, which both queries insert right after WHERE.
    ''' </summary>
    Public Property Filter() As String Implements IvwPatientDataAdapter.Filter
        Get
            Return filterCondition
        End Get

        Set
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)

        End Set
    End Property

    ''' <summary>
    ''' An empty list makes every query sort by TM1.[PatientID] alone.
    ''' </summary>
    Private Sub Init_order_Ptpatient()
        Order = New ArrayList()
    End Sub

    ' Automatically generated code - End.
    
    Public Enum Attribute
        ''' <summary>
        ''' Each member's numeric value indexes attributeNames by position. PatientID = 0 maps to
        ''' TM1.[PatientID] and SiteDescription = 6 maps to T2.[SiteDescription]. Adding or
        ''' reordering members requires the same change to the array.
        ''' </summary>
        PatientID
        PatientFirstName
        PatientLastName
        PatientDOB
        PatientSex
        PatientReferralDate
        SiteDescription
        PatientSleepStudyDate
        PatientBMI
        PatientESS
        PatientBerlinPos
        PatientAHI
        PatientCurrentStage
        PatientCurrentStageOutcome
        PatientNotes
        PatientIsActive
        PatientTherapyInfoSymptoms
        PatientTherapyInfoMachineName
        PatientTherapyInfoMachineSerial
    End Enum

    ''' <summary>
    ''' The SQL column text is looked up once, in the constructor. Changing OrderAttributeName
    ''' afterwards does not change OrderAttributeString. For example, New
    ''' OrderAttribute(Attribute.PatientDOB, False) sorts TM1.[PatientDOB] descending when passed to
    ''' GetOrderString with True.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            OrderAttributeString = attributeNames(CType(OrderAttributeName, Int32))
        End Sub

        ''' <summary>
        ''' Without a direction argument, the attribute sorts ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            OrderAttributeString = attributeNames(CType(OrderAttributeName, Int32))
        End Sub

    End Class

    ''' <summary>
    ''' Positions 0 to 18 line up with the Attribute members. The TM1 and T2 prefixes are the
    ''' aliases used in every FROM clause built here.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[PatientID]", "TM1.[PatientFirstName]", "TM1.[PatientLastName]", "TM1.[PatientDOB]", "TM1.[PatientSex]", "TM1.[PatientReferralDate]", "T2.[SiteDescription]", "TM1.[PatientSleepStudyDate]", "TM1.[PatientBMI]", "TM1.[PatientESS]", "TM1.[PatientBerlinPos]", "TM1.[PatientAHI]", "TM1.[PatientCurrentStage]", "TM1.[PatientCurrentStageOutcome]", "TM1.[PatientNotes]", "TM1.[PatientIsActive]", "TM1.[PatientTherapyInfoSymptoms]", "TM1.[PatientTherapyInfoMachineName]", "TM1.[PatientTherapyInfoMachineSerial]"}

    ''' <summary>
    ''' Any value outside 0 to 18 throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CType(attribute, Int32))
    End Function

    ''' <summary>
    ''' This resets every working field so values from an earlier call cannot leak into the next
    ''' query.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

        AV8strFirs = ""
        AV9strLast = ""
        AV10strSta = ""
        AV11strOut = ""
        AV12strSit = ""
        AV13blnPat = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strFirs = ""
        lV9strLast = ""
        lV10strSta = ""
        lV11strOut = ""
        lV12strSit = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__PatientIDIsNull = False
        m_PatientID = 0
        m__PatientFirstNameIsNull = False
        m_PatientFirstName = ""
        m__PatientLastNameIsNull = False
        m_PatientLastName = ""
        m__PatientDOBIsNull = False
        m_PatientDOB = Nothing
        m__PatientSexIsNull = False
        m_PatientSex = ""
        m__PatientReferralDateIsNull = False
        m_PatientReferralDate = Nothing
        m__SiteDescriptionIsNull = False
        m_SiteDescription = ""
        m__PatientSleepStudyDateIsNull = False
        m_PatientSleepStudyDate = Nothing
        m__PatientBMIIsNull = False
        m_PatientBMI = Nothing
        m__PatientESSIsNull = False
        m_PatientESS = Nothing
        m__PatientBerlinPosIsNull = False
        m_PatientBerlinPos = Nothing
        m__PatientAHIIsNull = False
        m_PatientAHI = Nothing
        m__PatientCurrentStageIsNull = False
        m_PatientCurrentStage = ""
        m__PatientCurrentStageOutcomeIsNull = False
        m_PatientCurrentStageOutcome = ""
        m__PatientNotesIsNull = False
        m_PatientNotes = ""
        m__PatientIsActiveIsNull = False
        m_PatientIsActive = Nothing
        m__PatientTherapyInfoSymptomsIsNull = False
        m_PatientTherapyInfoSymptoms = ""
        m__PatientTherapyInfoMachineNameIsNull = False
        m_PatientTherapyInfoMachineName = ""
        m__PatientTherapyInfoMachineSerialIsNull = False
        m_PatientTherapyInfoMachineSerial = ""
        m__SiteIDIsNull = False
        m_SiteID = 0
        ' With no usable transaction set, the one stored in the current thread's named data slot
        ' is taken. An empty slot gives Nothing, which makes the queries use dsDefault's read-only
        ' connection.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' This is the dataset that executePrivate and AddRowPtpatient write into. Each Fill and
    ''' FillPage overload replaces it.
    ''' </summary>
    Private vwPatientSet As vwPatientDataSet
    ''' <summary>
    ''' Stays Nothing until GetFillParameters or SetFillParameters runs. The parameterless overloads
    ''' throw while it is Nothing.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    ''' <summary>
    ''' The row being built in the current pass of the executePrivate loop.
    ''' </summary>
    Private rowptPatient As vwPatientDataSet.ptPatientRow
   

    ''' <summary>
    ''' These fields hold the current reader row's values between the Get calls and the row
    ''' assignments.
    ''' </summary>
    Private m_PatientID As System.Int64
    Private m_PatientFirstName As System.String
    Private m_PatientLastName As System.String
    Private m_PatientDOB As System.DateTime
    Private m_PatientSex As System.String
    Private m_PatientReferralDate As System.DateTime
    Private m_SiteDescription As System.String
    Private m_PatientSleepStudyDate As System.DateTime
    Private m_PatientBMI As System.Decimal
    Private m_PatientESS As System.Decimal
    Private m_PatientBerlinPos As System.Decimal
    Private m_PatientAHI As System.Decimal
    Private m_PatientCurrentStage As System.String
    Private m_PatientCurrentStageOutcome As System.String
    Private m_PatientNotes As System.String
    Private m_PatientIsActive As System.Boolean
    Private m_PatientTherapyInfoSymptoms As System.String
    Private m_PatientTherapyInfoMachineName As System.String
    Private m_PatientTherapyInfoMachineSerial As System.String
    Private m_SiteID As System.Int64
    Private m_WhereString As String

    ''' <summary>
    ''' Filter values saved by Fill and FillPage. executePrivate reads them for both the row query
    ''' and the page count.
    ''' </summary>
    Private AV8strFirs As System.String
    Private AV9strLast As System.String
    Private AV10strSta As System.String
    Private AV11strOut As System.String
    Private AV12strSit As System.String
    Private AV13blnPat As System.Boolean
    ''' <summary>
    ''' Each flag is true when its column was NULL in the current reader row.
    ''' </summary>
    Private m__PatientIDIsNull As Boolean
    Private m__PatientFirstNameIsNull As Boolean
    Private m__PatientLastNameIsNull As Boolean
    Private m__PatientDOBIsNull As Boolean
    Private m__PatientSexIsNull As Boolean
    Private m__PatientReferralDateIsNull As Boolean
    Private m__SiteDescriptionIsNull As Boolean
    Private m__PatientSleepStudyDateIsNull As Boolean
    Private m__PatientBMIIsNull As Boolean
    Private m__PatientESSIsNull As Boolean
    Private m__PatientBerlinPosIsNull As Boolean
    Private m__PatientAHIIsNull As Boolean
    Private m__PatientCurrentStageIsNull As Boolean
    Private m__PatientCurrentStageOutcomeIsNull As Boolean
    Private m__PatientNotesIsNull As Boolean
    Private m__PatientIsActiveIsNull As Boolean
    Private m__PatientTherapyInfoSymptomsIsNull As Boolean
    Private m__PatientTherapyInfoMachineNameIsNull As Boolean
    Private m__PatientTherapyInfoMachineSerialIsNull As Boolean
    Private m__SiteIDIsNull As Boolean
    ''' <summary>
    ''' The SQL text of the most recent command, shared by the count query and the row query.
    ''' </summary>
    Private scmdbuf As String
    ''' <summary>
    ''' The '%'-padded values actually bound to the command parameters.
    ''' </summary>
    Private lV8strFirs As String
    Private lV9strLast As String
    Private lV10strSta As String
    Private lV11strOut As String
    Private lV12strSit As String
    Private m_RecordCount As Integer
    Private sWhereSep As String
    ''' <summary>
    ''' Rows remaining in the requested page; only its zero test is acted on.
    ''' </summary>
    Private m_TopRowCount As Integer
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' The queries append orderString. reverseOrderString holds the same clause with each listed
    ''' direction flipped.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ' Declaration for SELECT convenrsation ptPatientSelect1.
    Private connptPatientSelect1 As ReadOnlyConnection
    ''' <summary>
    ''' The command and reader for the COUNT(*) query.
    ''' </summary>
    Private cmptPatientSelect1 As ReadOnlyCommand
    Private ptPatientSelect1 As IDataReader

    ' Declaration for SELECT convenrsation ptPatientSelect2.
    Private connptPatientSelect2 As ReadOnlyConnection
    ''' <summary>
    ''' The command and reader for the row query in executePrivate.
    ''' </summary>
    Private cmptPatientSelect2 As ReadOnlyCommand
    Private ptPatientSelect2 As IDataReader

End Class ' End original class definition.
