Imports Deklarit.Utils
Partial Public Class vwContactsDataAdapter

    ''' <summary>
    ''' Looks the attribute up in the shared attributeNames map, the same source OrderAttribute uses
    ''' for the column text it places in ORDER BY clauses.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    ''' TM1.[ContactID] ends the clause when the list lacks it, so no two rows tie.
    ''' <summary>GetOrderString</summary>
    Public Shared Function GetOrderString(ByVal listOrder As ArrayList, ByVal ascendingOrder As Boolean) As String
        ' Builds the clause by appending each OrderAttribute in list order: the first entry
        ' follows " ORDER BY " and every later one follows ", ". An entry whose ascending flag
        ' differs from ascendingOrder gets " DESC", so calling with False flips every direction.
        ' For example, an ascending entry with text S gives " ORDER BY  S" for True and " ORDER BY
        ' S DESC" for False.
        GetOrderString = ""
        Dim tmpString As String = ""
        If listOrder.Count > 0 Then tmpString = " ORDER BY "
        For Each Order As OrderAttribute In listOrder
            If Order.OrderAttributeAscending = ascendingOrder Then
                GetOrderString = GetOrderString & tmpString & " " & Order.OrderAttributeString
            Else
                GetOrderString = GetOrderString & tmpString & " " & Order.OrderAttributeString & " DESC"
            End If
            tmpString = ", "
        Next

' With an empty list the result is exactly " ORDER BY TM1.[ContactID]". Otherwise ",
' TM1.[ContactID]" is appended with no direction, so it stays ascending in both the forward and
' the reverse string. The check is a plain substring test on the text built so far.
If Not GetOrderString.Contains("TM1.[ContactID]") Then GetOrderString = GetOrderString & If(GetOrderString = "", " ORDER BY ", ", ") & "TM1.[ContactID]"
    End Function


    ''' <summary>
    ''' The getter always reports Passthrough and the setter discards its value, so assigning this
    ''' property has no effect.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Fixed at Ignore in the same way; assignments have no effect.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property
    ''' <summary>
    ''' Returns a new empty collection on every read, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim returnValue As New System.Data.Common.DataTableMappingCollection()
            Return returnValue
        End Get
    End Property
    ''' <summary>
    ''' Reads no schema from the database; it returns the DataSet's existing tables as an array. The
    ''' upper bound Count - 1 gives an empty array for a DataSet with no tables, because a VB array
    ''' declared with upper bound -1 has zero elements.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables() As System.Data.DataTable = New System.Data.DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function
    ''' <summary>
    ''' Writing back through this adapter is not supported; every call throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function


    ''' <summary>
    ''' Creates the three parameters once through the SqlClient provider factory and caches them in
    ''' fillDataParameters, so later calls return the same array. Their order (code, first name,
    ''' last name) is the index order that SetFillParameters and the parameterless Fill and FillPage
    ''' overloads rely on. These parameters only store the criteria; the commands get their own
    ''' @-named parameters.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim factory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim paramstrCode As System.Data.Common.DbParameter = factory.CreateParameter()
            paramstrCode.ParameterName = "strCode"
            paramstrCode.DbType = DbType.AnsiString
            Dim paramstrFirstName As System.Data.Common.DbParameter = factory.CreateParameter()
            paramstrFirstName.ParameterName = "strFirstName"
            paramstrFirstName.DbType = DbType.AnsiString
            Dim paramstrLastName As System.Data.Common.DbParameter = factory.CreateParameter()
            paramstrLastName.ParameterName = "strLastName"
            paramstrLastName.DbType = DbType.AnsiString

            fillDataParameters = New System.Data.Common.DbParameter() {paramstrCode, paramstrFirstName, paramstrLastName}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Records the search criteria in the cached parameters, so a later Fill or FillPage without
    ''' criteria repeats the same search.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strCode
        fillDataParameters(1).Value = strFirstName
        fillDataParameters(2).Value = strLastName
    End Sub

    ''' <summary>
    ''' Returns only the rows this call added: with 10 rows already in Tables(0) and 25 afterwards,
    ''' the result is 15. Initialize must run first because it clears the per-call state, including
    ''' the AV fields that executePrivate reads. The order strings are rebuilt from Order on each
    ''' call, and passing maxRows -1 makes executePrivate take every matching row.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwContactsDataSet, ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String) As Integer Implements IvwContactsDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwContactsSet = dataSet
        SetFillParameters(strCode, strFirstName, strLastName)

        AV8strCode = strCode
        AV9strFirs = strFirstName
        AV10strLas = strLastName


        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        ' The Finally block disposes dsDefault even when the query throws.
        Try
            executePrivate(0, -1)

        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Same flow as Fill, but executePrivate receives the page bounds: it skips startRow rows and
    ''' adds at most maxRows rows. The return value counts only the added rows.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwContactsDataSet, ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwContactsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwContactsSet = dataSet
        SetFillParameters(strCode, strFirstName, strLastName)

        AV8strCode = strCode
        AV9strFirs = strFirstName
        AV10strLas = strLastName


        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(startRow, maxRows)

        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Stores the criteria for later parameterless fills, then counts matches with the same WHERE
    ''' text that executePrivate uses. For the same filter and criteria, the count and the fetched
    ''' rows therefore describe the same set.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String) As Integer Implements IvwContactsDataAdapter.GetRecordCount

        Try
            SetFillParameters(strCode, strFirstName, strLastName)
            Return GetInternalRecordCount(strCode, strFirstName, strLastName)

        Finally
            Cleanup()
        End Try

    End Function

    ''' <summary>
    ''' Opens a read-only connection, joined to the current transaction when one is set, and runs
    ''' SELECT COUNT(*) over the same join and WHERE text as the row query.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String) As Integer
        If Not (daCurrentTransaction Is Nothing) Then
            connxContactsSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxContactsSelect1 = dsDefault.GetReadOnlyConnection()
        End If

        Dim sWhere As String

        ' filterString, set through the Filter property, is inserted directly before the three
        ' LIKE conditions.
        sWhere = " WHERE " & filterString & "  " & "(TM1.[ContactCode] like '%' + @strCode + '%') AND (TM1.[ContactFirstName] like '%' + @strFirstName + '%') AND (TM1.[ContactLastName] like '%' + @strLastName + '%')"
        scmdbuf = "SELECT COUNT(*) FROM ([xContacts] TM1" & " INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & sWhere & "  "

        cmxContactsSelect1 = connxContactsSelect1.GetCommand(scmdbuf, False)

        ' Parameters are attached only when the command has none yet. A command that already
        ' carries them keeps its three in the positions that SetParameter 0 to 2 fill.
        If cmxContactsSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
            cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
        End If

        ' Each criterion is right-trimmed, then padded with '%' up to the 50-character parameter
        ' size. For example, "Sm" becomes "Sm" followed by 48 '%' characters. Inside like '%' + @p
        ' + '%' the extra '%' characters match anything, so the condition still means "contains
        ' Sm". An empty criterion becomes all '%' and matches every non-null value.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(strCode), 50, "%")
        lV9strFirs = StringUtil.PadRight(StringUtil.RTrim(strFirstName), 50, "%")
        lV10strLas = StringUtil.PadRight(StringUtil.RTrim(strLastName), 50, "%")

        cmxContactsSelect1.SetParameter(0, lV8strCode)
        cmxContactsSelect1.SetParameter(1, lV9strFirs)
        cmxContactsSelect1.SetParameter(2, lV10strLas)
        cmxContactsSelect1.ErrorMask = cmxContactsSelect1.ErrorMask Or Deklarit.Data.ErrorMask.SuppressException

        xContactsSelect1 = cmxContactsSelect1.FetchData()

        ' A NULL count is treated as zero.
        If xContactsSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xContactsSelect1.GetInt32(0)
        End If
        ' The reader and connection are released before returning; m_RecordCount keeps the value
        ' that is returned.
        xContactsSelect1.Close()
        dsDefault.CloseConnection(connxContactsSelect1)

        GetInternalRecordCount = m_RecordCount
    End Function

    ''' <summary>
    ''' A typed vwContactsDataSet is filled in place. Any other DataSet receives the rows by Merge
    ''' from a new typed set, and the return value is that set's full row count, which equals the
    ''' rows fetched because it started empty. Both paths go through the parameterless typed Fill,
    ''' so criteria must have been stored by an earlier call.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwContactsDataAdapter.Fill
        vwContactsSet = TryCast(dataSet, vwContactsDataSet)

        If vwContactsSet IsNot Nothing Then
            Return Fill(vwContactsSet)
        Else
            vwContactsSet = New vwContactsDataSet()
            Fill(vwContactsSet)
            dataSet.Merge(vwContactsSet)
            Return vwContactsSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Same dispatch as Fill(DataSet), using the paged overloads.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwContactsDataAdapter.FillPage
        vwContactsSet = TryCast(dataSet, vwContactsDataSet)

        If vwContactsSet IsNot Nothing Then
            Return FillPage(vwContactsSet, startRow, maxRows)
        Else
            vwContactsSet = New vwContactsDataSet()
            FillPage(vwContactsSet, startRow, maxRows)
            dataSet.Merge(vwContactsSet)
            Return vwContactsSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Repeats the last search, taking the criteria from fillDataParameters as filled by an earlier
    ''' Fill, FillPage or GetRecordCount with criteria. If none were stored, or the parameters exist
    ''' without a value, it throws ArgumentException.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwContactsDataSet) As Integer Implements IvwContactsDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), fillDataParameters(2).Value.ToString())
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Paged form of the repeated search. It throws the same ArgumentException when no criteria
    ''' were stored.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwContactsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), fillDataParameters(1).Value.ToString(), fillDataParameters(2).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>
    ''' Builds one of three SELECT shapes. A negative maxRows fetches every match, startRow 0 with
    ''' maxRows set uses a plain TOP, and any other page uses nested TOP queries sized after
    ''' counting the matches.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim iRecordCount As Integer

        ' When a transaction is set, the query runs on that transaction's connection.
        If Not (daCurrentTransaction Is Nothing) Then
            connxContactsSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxContactsSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        m_WhereString = " WHERE " & filterString & "  " & "(TM1.[ContactCode] like '%' + @strCode + '%') AND (TM1.[ContactFirstName] like '%' + @strFirstName + '%') AND (TM1.[ContactLastName] like '%' + @strLastName + '%')"

        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], " & _
                          "TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], " & _
                          "TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], T2.[SalutationName], TM1.[CompanyID], TM1.[DepartmentID], TM1.[SalutationID] FROM " & _
                          "([xContacts] TM1" & _
                          " INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString & "" & orderString & ""
            Else
                ' m_WhereString was just set to text beginning with " WHERE ", so it is never
                ' empty here. sWhereSep therefore becomes " AND ", which joins the NOT IN
                ' condition to the existing conditions.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                ' Counts the matches first so the page size can be clipped to what exists.
                iRecordCount = GetInternalRecordCount(AV8strCode, AV9strFirs, AV10strLas)

                ' Example: with 45 matches, startRow 40 and maxRows 10, 45 is below 50 but at
                ' least 40, so m_TopRowCount is 5. With startRow 50 it is 0, and the method
                ' returns before any row query.
                m_TopRowCount = IIf(iRecordCount >= startRow + maxRows, maxRows, IIf(iRecordCount >= startRow, iRecordCount - startRow, 0))

                If m_TopRowCount = 0 Then Return

                ' The innermost query picks the first startRow ContactIDs in orderString order.
                ' The middle query takes the next maxRows IDs not in that set, and the outer query
                ' loads full columns for those IDs and sorts them again. Because ContactID is the
                ' last sort key, each row keeps a fixed position, so consecutive pages over
                ' unchanged data neither repeat nor skip rows.
                scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], " & _
                          "TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], " & _
                          "TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], T2.[SalutationName], TM1.[CompanyID], TM1.[DepartmentID], TM1.[SalutationID] FROM " & _
                          "([xContacts] TM1" & _
                          " INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & _
                          " WHERE TM1.[ContactID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[ContactID]  FROM " & _
                          "([xContacts] TM1" & _
                          " INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString & "" & _
                          sWhereSep & "TM1.[ContactID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[ContactID]  FROM " & _
                          "([xContacts] TM1" & _
                          " INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString & "" & _
                          orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            ' No row limit: every match, in orderString order.
            scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], " & _
                      "TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], " & _
                      "TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], T2.[SalutationName], TM1.[CompanyID], TM1.[DepartmentID], TM1.[SalutationID] FROM " & _
                      "([xContacts] TM1" & _
                      " INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString & "" & _
                      orderString & " "
        End If

        cmxContactsSelect2 = connxContactsSelect2.GetCommand(scmdbuf, False)

        If cmxContactsSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
            cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
        End If

        ' Same '%' padding as in GetInternalRecordCount, applied to the AV fields that the Fill
        ' overloads set.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(AV8strCode), 50, "%")
        lV9strFirs = StringUtil.PadRight(StringUtil.RTrim(AV9strFirs), 50, "%")
        lV10strLas = StringUtil.PadRight(StringUtil.RTrim(AV10strLas), 50, "%")

        cmxContactsSelect2.SetParameter(0, lV8strCode)
        cmxContactsSelect2.SetParameter(1, lV9strFirs)
        cmxContactsSelect2.SetParameter(2, lV10strLas)
        cmxContactsSelect2.ErrorMask = cmxContactsSelect2.ErrorMask Or Deklarit.Data.ErrorMask.SuppressException
        xContactsSelect2 = cmxContactsSelect2.FetchData()

        Dim iRowCount As Integer = 0
        ' Stops after maxRows rows. With maxRows -1 the count never matches, so reading continues
        ' until HasMoreRows turns false.
        Do While (cmxContactsSelect2.HasMoreRows AndAlso Not iRowCount = maxRows)
            ' The ordinals follow the SELECT list: 0 to 15 match the Attribute enum values, and 16
            ' is SalutationID. Each call also sets its IsNull flag, which the assignments below
            ' turn into DBNull.
            m_ContactID = dsDefault.Db.GetInt64(xContactsSelect2, 0, m__ContactIDIsNull)
            m_ContactCode = dsDefault.Db.GetString(xContactsSelect2, 1, m__ContactCodeIsNull)
            m_ContactPosition = dsDefault.Db.GetString(xContactsSelect2, 2, m__ContactPositionIsNull)
            m_ContactFirstName = dsDefault.Db.GetString(xContactsSelect2, 3, m__ContactFirstNameIsNull)
            m_ContactLastName = dsDefault.Db.GetString(xContactsSelect2, 4, m__ContactLastNameIsNull)
            m_ContactInitials = dsDefault.Db.GetString(xContactsSelect2, 5, m__ContactInitialsIsNull)
            m_ContactPhone1 = dsDefault.Db.GetString(xContactsSelect2, 6, m__ContactPhone1IsNull)
            m_ContactPhone2 = dsDefault.Db.GetString(xContactsSelect2, 7, m__ContactPhone2IsNull)
            m_ContactMobile = dsDefault.Db.GetString(xContactsSelect2, 8, m__ContactMobileIsNull)
            m_ContactFax = dsDefault.Db.GetString(xContactsSelect2, 9, m__ContactFaxIsNull)
            m_ContactEmail = dsDefault.Db.GetString(xContactsSelect2, 10, m__ContactEmailIsNull)
            m_ContactNote = dsDefault.Db.GetString(xContactsSelect2, 11, m__ContactNoteIsNull)
            m_ContactIsActive = dsDefault.Db.GetBoolean(xContactsSelect2, 12, m__ContactIsActiveIsNull)
            m_SalutationName = dsDefault.Db.GetString(xContactsSelect2, 13, m__SalutationNameIsNull)
            m_CompanyID = dsDefault.Db.GetInt64(xContactsSelect2, 14, m__CompanyIDIsNull)
            m_DepartmentID = dsDefault.Db.GetInt64(xContactsSelect2, 15, m__DepartmentIDIsNull)
            m_SalutationID = dsDefault.Db.GetInt64(xContactsSelect2, 16, m__SalutationIDIsNull)

            m_SalutationName = dsDefault.Db.GetString(xContactsSelect2, 13, m__SalutationNameIsNull)

            rowxContacts = vwContactsSet.xContacts.NewxContactsRow()

            ' IIf evaluates both branches, but only the chosen one is stored: DBNull.Value when
            ' the database value was NULL, otherwise the fetched value.
            rowxContacts.Item("ContactID") = IIf(m__ContactIDIsNull, DBNull.Value, m_ContactID)
            rowxContacts.Item("ContactCode") = IIf(m__ContactCodeIsNull, DBNull.Value, m_ContactCode)
            rowxContacts.Item("ContactPosition") = IIf(m__ContactPositionIsNull, DBNull.Value, m_ContactPosition)
            rowxContacts.Item("ContactFirstName") = IIf(m__ContactFirstNameIsNull, DBNull.Value, m_ContactFirstName)
            rowxContacts.Item("ContactLastName") = IIf(m__ContactLastNameIsNull, DBNull.Value, m_ContactLastName)
            rowxContacts.Item("ContactInitials") = IIf(m__ContactInitialsIsNull, DBNull.Value, m_ContactInitials)
            rowxContacts.Item("ContactPhone1") = IIf(m__ContactPhone1IsNull, DBNull.Value, m_ContactPhone1)
            rowxContacts.Item("ContactPhone2") = IIf(m__ContactPhone2IsNull, DBNull.Value, m_ContactPhone2)
            rowxContacts.Item("ContactMobile") = IIf(m__ContactMobileIsNull, DBNull.Value, m_ContactMobile)
            rowxContacts.Item("ContactFax") = IIf(m__ContactFaxIsNull, DBNull.Value, m_ContactFax)
            rowxContacts.Item("ContactEmail") = IIf(m__ContactEmailIsNull, DBNull.Value, m_ContactEmail)
            rowxContacts.Item("ContactNote") = IIf(m__ContactNoteIsNull, DBNull.Value, m_ContactNote)
            rowxContacts.Item("ContactIsActive") = IIf(m__ContactIsActiveIsNull, DBNull.Value, m_ContactIsActive)
            rowxContacts.Item("SalutationName") = IIf(m__SalutationNameIsNull, DBNull.Value, m_SalutationName)
            rowxContacts.Item("CompanyID") = IIf(m__CompanyIDIsNull, DBNull.Value, m_CompanyID)
            rowxContacts.Item("DepartmentID") = IIf(m__DepartmentIDIsNull, DBNull.Value, m_DepartmentID)

            AddRowXcontacts()

            iRowCount = iRowCount + 1
            ' HasMoreRows is refreshed from Read, which ends the loop after the last row.
            cmxContactsSelect2.HasMoreRows = xContactsSelect2.Read()
        Loop

        ' Releases the reader and connection, then disposes dsDefault.
        xContactsSelect2.Close()
        dsDefault.CloseConnection(connxContactsSelect2)
        Cleanup()

    End Sub

    ''' <summary>
    ''' Disposes the shared dsDefault. It is called at the end of executePrivate and from the
    ''' Finally blocks of the public methods.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' AcceptChanges marks the new row Unchanged, so later change tracking such as GetChanges does
    ''' not treat the loaded rows as pending inserts.
    ''' </summary>
    Private Sub AddRowXcontacts()
        vwContactsSet.xContacts.AddxContactsRow(rowxContacts)
        rowxContacts.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Setting the filter keeps the raw condition and stores the text from
    ''' QueryHelper.AddFilterString. Both queries insert that text right after " WHERE ".
    ''' </summary>
    Public Property Filter() As String Implements IvwContactsDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' Resets the sort list to empty, which leaves TM1.[ContactID] as the only sort key.
    ''' </summary>
    Private Sub Init_order_Xcontacts()
        Order = New ArrayList()
    End Sub

    ''' <summary>
    ''' Clears every per-call field so values from an earlier fill do not carry into the next one.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

        AV8strCode = ""
        AV9strFirs = ""
        AV10strLas = ""
        scmdbuf = ""
        m_WhereString = ""
        lV8strCode = ""
        lV9strFirs = ""
        lV10strLas = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__ContactIDIsNull = False
        m_ContactID = 0
        m__ContactCodeIsNull = False
        m_ContactCode = ""
        m__ContactPositionIsNull = False
        m_ContactPosition = ""
        m__ContactFirstNameIsNull = False
        m_ContactFirstName = ""
        m__ContactLastNameIsNull = False
        m_ContactLastName = ""
        m__ContactInitialsIsNull = False
        m_ContactInitials = ""
        m__ContactPhone1IsNull = False
        m_ContactPhone1 = ""
        m__ContactPhone2IsNull = False
        m_ContactPhone2 = ""
        m__ContactMobileIsNull = False
        m_ContactMobile = ""
        m__ContactFaxIsNull = False
        m_ContactFax = ""
        m__ContactEmailIsNull = False
        m_ContactEmail = ""
        m__ContactNoteIsNull = False
        m_ContactNote = ""
        m__ContactIsActiveIsNull = False
        m_ContactIsActive = False
        m__SalutationNameIsNull = False
        m_SalutationName = ""
        m__CompanyIDIsNull = False
        m_CompanyID = 0
        m__DepartmentIDIsNull = False
        m_DepartmentID = 0
        m__SalutationIDIsNull = False
        m_SalutationID = 0

        ' When no transaction was set on the adapter, it takes the one held in the thread's named
        ' data slot. A transaction stored there by other code on the same thread is therefore
        ' picked up by this adapter.
        If Me.Transaction Is Nothing Then
            Me.Transaction = _
                CType( _
                    System.Threading.Thread.GetData( _
                        System.Threading.Thread.GetNamedDataSlot( _
                            DeklaritTransaction.TransactionSlotName)), _
                    System.Data.IDbTransaction)
        End If
    End Sub

#Region "Sorting..."
    ''' <summary>
    ''' One sort key: the attribute, its direction, and the column text resolved from attributeNames
    ''' at construction, which GetOrderString uses.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = vwContactsDataAdapter.attributeNames(Me.OrderAttributeName)
        End Sub
        ''' <summary>
        ''' Defaults to ascending order.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = vwContactsDataAdapter.attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    ''' <summary>
    ''' Values 0 to 15 equal the column ordinals read in executePrivate; SalutationID, read at
    ''' ordinal 16, has no member.
    ''' </summary>
    Public Enum Attribute As Integer
        ContactID = 0
        ContactCode = 1
        ContactPosition = 2
        ContactFirstName = 3
        ContactLastName = 4
        ContactInitials = 5
        ContactPhone1 = 6
        ContactPhone2 = 7
        ContactMobile = 8
        ContactFax = 9
        ContactEmail = 10
        ContactNote = 11
        ContactIsActive = 12
        SalutationName = 13
        CompanyID = 14
        DepartmentID = 15
    End Enum

#End Region

End Class
