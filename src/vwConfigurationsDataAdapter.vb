' Loads rows of the xConfigurations table into a vwConfigurationsDataSet. It keeps only rows whose
' ConfigurationKey, ConfigurationValue and ConfigurationPC each contain the matching search text,
' plus an optional extra Filter condition, and sorts them with an ORDER BY built from the Order
' list. The typed Fill and FillPage overloads reset state through Initialize, store the search
' values in the cached fill parameters, rebuild the order strings and hand off to executePrivate.
' executePrivate builds the SQL, reads rows into the dataset and disposes the store. Paged reads
' that start past row 0 first call GetInternalRecordCount to size the page. The untyped and
' parameterless overloads reuse saved search values, so a three-argument overload must have run
' first, or values must have been set on the array GetFillParameters returns.
Option Explicit On
Option Strict On

Imports System.Reflection

Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwConfigurationsDataAdapter
    Implements System.Data.IDataAdapter, IvwConfigurationsDataAdapter

    ' Private members
    Private vwConfigurationsSet As DeKlaritPatientTracking.vwConfigurationsDataSet
    ''' <summary>
    ''' Transaction to run queries in. When it is Nothing or has no connection, Initialize replaces
    ''' it with the one stored in the thread's data slot.
    ''' </summary>
    Private daCurrentTransaction As System.Data.IDbTransaction

    ' Filter members
    Private filterCondition As String
    ''' <summary>
    ''' SQL fragment made from Filter by QueryHelper.AddFilterString and placed directly after "
    ''' WHERE ". It stays Nothing until Filter is set, and Nothing concatenates as an empty string.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String

    ' Attributes for order 
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As System.Collections.ArrayList

    ' IDbDataParameter parameters
    Private fillDataParameters() As System.Data.Common.DbParameter

    ' Local variables
    Private rowxConfigurations As vwConfigurationsDataSet.xConfigurationsRow

    'Methods members
    Private m_RecordCount As Int32
    Private m_TopRowCount As Int32
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String

    ' Declaring Returned Values     
    Private m__ConfigurationKeyIsNull As Boolean
    Private m__ConfigurationValueIsNull As Boolean
    Private m__ConfigurationPCIsNull As Boolean

    ' Filters variables 
    ' ------------------
    'Query Filter 
    Private AV8strKey As String
    Private AV9strValu As String
    Private AV10strPC As String

    'Local variables 
    Private lV8strKey As String
    Private lV9strValu As String
    Private lV10strPC As String

    'Variables for the returned values 
    Private m_ConfigurationKey As String
    Private m_ConfigurationValue As String
    Private m_ConfigurationPC As String


    ' Store members 
    Private dsDefault As Deklarit.Data.DataStore

    ' Resource Manager
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ' Database objects
    Private connxConfigurationsSelect1 As Deklarit.Data.ReadOnlyConnection
    ''' <summary>
    ''' Connection, command and reader for the COUNT query; the set numbered 2 serves the row query.
    ''' </summary>
    Private cmxConfigurationsSelect1 As Deklarit.Data.ReadOnlyCommand
    Private xConfigurationsSelect1 As IDataReader
    Private connxConfigurationsSelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmxConfigurationsSelect2 As Deklarit.Data.ReadOnlyCommand
    Private xConfigurationsSelect2 As IDataReader

    ' Attributes variables 
    Dim Shared attributeNames As String() = _
      { _
        "TM1.[ConfigurationKey]", _
        "TM1.[ConfigurationValue]", _
        "TM1.[ConfigurationPC]" _
      }


    ' Constructor:
    Public Sub New()
        ' Initializes store 
        dsDefault = New DataStore(New SqlServerHandler(), _
                                  "System.Data.SqlClient", _
                                   Configuration.ConnectionString, _
                                   DeklaritTransaction.TransactionSlotName)

        ' Initialize attributes order
        Init_order_Xconfigurations()

        ' Store order strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get

        Set(ByVal Value As System.Data.IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    Public Property Order() As System.Collections.ArrayList
        Get
            Return Me.orderArray
        End Get

        Set(ByVal Value As System.Collections.ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the ORDER BY clause. With the default order (ConfigurationPC ascending), True
    ''' gives " ORDER BY  TM1.[ConfigurationPC]" and False gives the same with " DESC". False
    ''' therefore flips every attribute's direction. An empty list gives " ORDER BY TM1.[ConfigurationKey]".
    ''' TM1.[ConfigurationKey] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As System.Collections.ArrayList, _
                                          ByVal AscendingOrder As Boolean) As String
        Dim orderStr As String = ""
        Dim auxStr As String = ""

        If (ListOrder.Count > 0) Then auxStr = " ORDER BY "
        For Each attribute As OrderAttribute In ListOrder
            If (attribute.OrderAttributeAscending = AscendingOrder) Then
                orderStr = orderStr & auxStr & " " & attribute.OrderAttributeString
            Else
                orderStr = orderStr & auxStr & " " & attribute.OrderAttributeString & " DESC"
            End If
            auxStr = ", "
        Next
        ' The check is on the text, so a clause that already names the key, ascending or
        ' descending, suppresses the append.
        If Not orderStr.Contains("TM1.[ConfigurationKey]") Then orderStr = orderStr & If(orderStr = "", " ORDER BY ", ", ") & "TM1.[ConfigurationKey]"
        Return orderStr
    End Function

    ''' <summary>
    ''' The setter ignores its value, so column names always pass through unchanged.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores its value, so the getter always reports Ignore.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Returns a new empty collection on each call, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim mapColl As New Common.DataTableMappingCollection
            Return mapColl
        End Get
    End Property

    ''' <summary>
    ''' Changes no schema; it returns the dataset's existing tables in order, or an empty array when
    ''' there are none.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, _
                          ByVal schemaType As System.Data.SchemaType) _
                          As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

    ''' <summary>
    ''' Rows cannot be written back through this adapter; every call throws.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function

    ''' <summary>
    ''' The array is built only on the first call and then returned as the same array. Values a
    ''' caller sets on it are what the parameterless Fill and FillPage later read. The names carry
    ''' no '@' and are not the parameters bound to the SQL commands, which are created separately
    ''' per command.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If (Me.fillDataParameters Is Nothing) Then
            Dim dbFactory As System.Data.Common.DbProviderFactory
            dbFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            ' Setting the strKey parameter
            Dim strKeyParameter As System.Data.Common.DbParameter = _
                dbFactory.CreateParameter()
            strKeyParameter.ParameterName = "strKey"
            strKeyParameter.DbType = DbType.AnsiString

            ' Setting the strValue parameter
            Dim strValueParameter As System.Data.Common.DbParameter = _
                dbFactory.CreateParameter()
            strValueParameter.ParameterName = "strValue"
            strValueParameter.DbType = DbType.AnsiString

            ' Setting the strPC parameter
            Dim strPCParameter As System.Data.Common.DbParameter = _
                dbFactory.CreateParameter()
            strPCParameter.ParameterName = "strPC"
            strPCParameter.DbType = DbType.AnsiString

            Me.fillDataParameters = New System.Data.Common.DbParameter() {strKeyParameter, strValueParameter, strPCParameter}

        End If
        Return Me.fillDataParameters
    End Function

    ''' <summary>
    ''' Writes the three search values into the cached parameters by position 0, 1 and 2, creating
    ''' the parameters first if needed.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strKey As String, _
                                    ByVal strValue As String, _
                                    ByVal strPC As String)
        If (Me.fillDataParameters Is Nothing) Then
            Me.GetFillParameters()
        End If

        ' Setting the value to the strKey parameter
        Me.fillDataParameters(0).Value = strKey

        ' Setting the value to the strValue parameter
        Me.fillDataParameters(1).Value = strValue

        ' Setting the value to the strPC parameter
        Me.fillDataParameters(2).Value = strPC
    End Sub

    ''' <summary>
    ''' Returns the number of rows loaded. maxRows of -1 means no row limit.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As DeKlaritPatientTracking.vwConfigurationsDataSet, _
                                               ByVal strKey As String, ByVal strValue As String, ByVal strPC As String) As Integer Implements IvwConfigurationsDataAdapter.Fill
        ' The result is the growth of the first table, so rows already present are not counted;
        ' the dataset is not cleared first.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Clears per-call state and may pick up the thread's transaction. It also blanks the AV
        ' fields, so they are set again below.
        Initialize()
        vwConfigurationsSet = dataSet

        'Set Filter Variables 
        Me.SetFillParameters(strKey, strValue, strPC)

        ' Executed Query Parameters
        AV8strKey = strKey
        AV9strValu = strValue
        AV10strPC = strPC

        ' rescan order strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' startRow 0 with maxRows -1 takes the unpaged branch of executePrivate.
            Call executePrivate(0, -1)
        Finally
            ' Runs even when the query throws, so the store is disposed either way.
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As DeKlaritPatientTracking.vwConfigurationsDataSet, _
                                                   ByVal strKey As String, ByVal strValue As String, ByVal strPC As String, _
                                                    ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwConfigurationsDataAdapter.FillPage
        ' Counts the same way as Fill: only rows added by this call.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwConfigurationsSet = dataSet

        'Set Filter Variables 
        Me.SetFillParameters(strKey, strValue, strPC)

        ' Executed Query Parameters
        AV8strKey = strKey
        AV9strValu = strValue
        AV10strPC = strPC

        ' rescan order strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' startRow is the number of ordered rows to skip and maxRows is the page size.
            Call executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Does not call Initialize, so it uses Transaction as currently set and does not consult the
    ''' thread's data slot.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCount(ByVal strKey As String, ByVal strValue As String, ByVal strPC As String) As Integer Implements IvwConfigurationsDataAdapter.GetRecordCount
        Dim result As Integer

        Try
            ' Also stores the values, so a later parameterless Fill uses the same search.
            SetFillParameters(strKey, strValue, strPC)
            result = GetInternalRecordCount(strKey, strValue, strPC)
        Finally
            Cleanup()
        End Try
        Return result
    End Function

    Private Function GetInternalRecordCount(ByVal strKey As String, ByVal strValue As String, ByVal strPC As String) As Int32
        ' Inside a transaction the count runs on that transaction's connection; otherwise the
        ' store supplies a read-only connection.
        If Not (Me.daCurrentTransaction Is Nothing) Then
            connxConfigurationsSelect1 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connxConfigurationsSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' The count applies the three LIKE conditions and the Filter property text, as the data
        ' query does.
        Dim WhereString As String = " WHERE " & filterString & "  (TM1.[ConfigurationKey] like '%' + @strKey + '%') AND (TM1.[ConfigurationValue] like '%' + @strValue + '%') AND (TM1.[ConfigurationPC] like '%' + @strPC + '%')"

        ' COUNT over the same table and WHERE text as the row query, so the total matches what an
        ' unpaged fill returns.
        scmdbuf = "SELECT COUNT(*) FROM [xConfigurations] TM1" & WhereString & "  "
        cmxConfigurationsSelect1 = connxConfigurationsSelect1.GetCommand(scmdbuf, False)
        ' Parameters are added only when the command has none, so a command that already carries
        ' them does not get a second set.
        If (cmxConfigurationsSelect1.IDbCommand.Parameters.Count = 0) Then
            cmxConfigurationsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50))
            cmxConfigurationsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strValue", DbType.AnsiString, 50))
            cmxConfigurationsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPC", DbType.AnsiString, 50))
        End If

        ' Trailing blanks are trimmed and the text is padded with '%' up to 50 characters, the
        ' declared parameter size. Inside '%' + @p + '%' the added '%' are wildcards, so "db"
        ' still matches any value containing "db". An empty string matches any non-null value.
        lV8strKey = StringUtil.PadRight(StringUtil.RTrim(strKey), 50, "%")
        lV9strValu = StringUtil.PadRight(StringUtil.RTrim(strValue), 50, "%")
        lV10strPC = StringUtil.PadRight(StringUtil.RTrim(strPC), 50, "%")

        cmxConfigurationsSelect1.SetParameter(0, lV8strKey)
        cmxConfigurationsSelect1.SetParameter(1, lV9strValu)
        cmxConfigurationsSelect1.SetParameter(2, lV10strPC)
        cmxConfigurationsSelect1.ErrorMask = cmxConfigurationsSelect1.ErrorMask Or ErrorMask.ReturnWarnings
        xConfigurationsSelect1 = cmxConfigurationsSelect1.FetchData()
        ' A NULL count is read as 0.
        If xConfigurationsSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xConfigurationsSelect1.GetInt32(0)
        End If
        xConfigurationsSelect1.Close()

        ' Releases the connection here; the caller's Cleanup disposes the store.
        dsDefault.CloseConnection(connxConfigurationsSelect1)

        GetInternalRecordCount = m_RecordCount
    End Function

    ''' <summary>
    ''' A DataSet that is not a vwConfigurationsDataSet is filled through a typed copy that is
    ''' merged into it.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwConfigurationsDataAdapter.Fill
        vwConfigurationsSet = TryCast(dataSet, DeKlaritPatientTracking.vwConfigurationsDataSet)

        If (Not vwConfigurationsSet Is Nothing) Then
            ' Resolves to the typed parameterless overload, which needs saved search values.
            Return Me.Fill(vwConfigurationsSet)
        Else
            vwConfigurationsSet = New DeKlaritPatientTracking.vwConfigurationsDataSet()
            Me.Fill(vwConfigurationsSet)
            dataSet.Merge(vwConfigurationsSet)
            ' Returns the typed copy's row count, meaning all rows read, not the growth of the
            ' caller's dataset after Merge.
            Return vwConfigurationsSet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwConfigurationsDataAdapter.FillPage
        vwConfigurationsSet = TryCast(dataSet, DeKlaritPatientTracking.vwConfigurationsDataSet)

        If (Not vwConfigurationsSet Is Nothing) Then
            Return Me.FillPage(vwConfigurationsSet, startRow, maxRows)
        Else
            vwConfigurationsSet = New DeKlaritPatientTracking.vwConfigurationsDataSet()
            Me.FillPage(vwConfigurationsSet, startRow, maxRows)
            dataSet.Merge(vwConfigurationsSet)
            Return vwConfigurationsSet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As DeKlaritPatientTracking.vwConfigurationsDataSet) As Integer Implements IvwConfigurationsDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Requires search values saved by an earlier three-argument call or set on the
        ' GetFillParameters array; without them it throws ArgumentException.
        If Not (Me.fillDataParameters Is Nothing) AndAlso Not (Me.fillDataParameters(0).Value Is Nothing) Then
            Me.Fill(dataSet, Me.fillDataParameters(0).Value.ToString(), _
                             Me.fillDataParameters(1).Value.ToString(), _
                             Me.fillDataParameters(2).Value.ToString())
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As DeKlaritPatientTracking.vwConfigurationsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwConfigurationsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Follows the same rule as the parameterless Fill, with the paging arguments passed
        ' through.
        If Not (Me.fillDataParameters Is Nothing) AndAlso Not (Me.fillDataParameters(0).Value Is Nothing) Then
            Me.FillPage(dataSet, Me.fillDataParameters(0).Value.ToString(), _
                                 Me.fillDataParameters(1).Value.ToString(), _
                                 Me.fillDataParameters(2).Value.ToString(), _
                                 startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>
    ''' Builds the row query from the current Filter, search values and order strings, then reads up
    ''' to maxRows rows into vwConfigurationsSet and disposes the store. Callers must first set
    ''' vwConfigurationsSet and the AV fields, as the typed Fill and FillPage do.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        If Not (Me.daCurrentTransaction Is Nothing) Then
            connxConfigurationsSelect2 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connxConfigurationsSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' The filter text is joined to the first LIKE condition with only spaces between them, so
        ' it supplies its own connector.
        m_WhereString = " WHERE " & _
            filterString & "  (TM1.[ConfigurationKey] like '%' + @strKey + '%') AND (TM1.[ConfigurationValue] like '%' + @strValue + '%') AND (TM1.[ConfigurationPC] like '%' + @strPC + '%')"

        ' Three cases: a first page (TOP maxRows), a later page (nested key subqueries), or all
        ' rows when maxRows is negative.
        If (maxRows >= 0) Then
            ' A maxRows of 0 yields TOP 0, and the read loop stops at once because recCount
            ' already equals maxRows.
            If (startRow = 0) Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & _
                    "  TM1.[ConfigurationKey], TM1.[ConfigurationValue], TM1.[ConfigurationPC] " & _
                    "FROM [xConfigurations] TM1" & m_WhereString & "" & orderString & ""

            Else
                ' m_WhereString always begins with " WHERE ", so this always picks " AND " to join
                ' the NOT IN test to it.
                If (m_WhereString.TrimEnd(" "c) <> "".TrimEnd(" "c)) Then
                    sWhereSep = " AND "
                Else
                    sWhereSep = " WHERE "
                End If
                Dim CountRows As Int32
                ' Counts the matching rows with the saved search values to learn how many rows
                ' remain from startRow on.
                CountRows = GetInternalRecordCount(AV8strKey, AV9strValu, AV10strPC)
                ' Rows on this page: maxRows when enough rows remain, the remainder when fewer do,
                ' else 0. With 25 matches, startRow 20 and maxRows 10, 25 < 30 but 25 >= 20, which
                ' gives 5. With 15 matches the result is 0 and the method returns before querying.
                m_TopRowCount = CInt(IIf(CountRows >= startRow + maxRows, maxRows, IIf(CountRows >= startRow, CountRows - startRow, 0)))
                ' Leaves the dataset unchanged when the page starts past the last matching row.
                If (m_TopRowCount = 0) Then Exit Sub

                ' The innermost query takes the keys of the first startRow rows in order, and the
                ' middle one takes the next maxRows keys not among them. The outer query then
                ' returns full rows for those keys, ordered again. Since rows are chosen by key,
                ' this paging holds only where ConfigurationKey values are distinct.
                scmdbuf = "SELECT TM1.[ConfigurationKey], TM1.[ConfigurationValue], TM1.[ConfigurationPC] " & _
                    "FROM [xConfigurations] TM1 " & _
                    "WHERE " & _
                    "TM1.[ConfigurationKey] IN " & _
                    "( " & _
                    "SELECT TOP " & maxRows.ToString & " TM1.[ConfigurationKey]  " & _
                    "FROM [xConfigurations] TM1" & m_WhereString & "" & _
                    sWhereSep & _
                    "TM1.[ConfigurationKey] NOT IN " & _
                    "( " & _
                    "SELECT TOP " & startRow.ToString & " TM1.[ConfigurationKey]  " & _
                    "FROM [xConfigurations] TM1" & m_WhereString & "" & orderString & ")" & _
                    orderString & ")" & _
                    orderString & ""
            End If

        Else
            ' Negative maxRows: no TOP, so all matching rows are returned.
            scmdbuf = "SELECT TM1.[ConfigurationKey], TM1.[ConfigurationValue], TM1.[ConfigurationPC] FROM [xConfigurations] TM1" & m_WhereString & "" & orderString & " "
        End If

        cmxConfigurationsSelect2 = connxConfigurationsSelect2.GetCommand(scmdbuf, False)
        ' As with the count command, parameters are added only if absent and are then bound by
        ' position in the order @strKey, @strValue, @strPC.
        If (cmxConfigurationsSelect2.IDbCommand.Parameters.Count = 0) Then
            cmxConfigurationsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50))
            cmxConfigurationsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strValue", DbType.AnsiString, 50))
            cmxConfigurationsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPC", DbType.AnsiString, 50))
        End If

        ' Same trimming and '%' padding as the count query, applied to the saved search values.
        lV8strKey = StringUtil.PadRight(StringUtil.RTrim(AV8strKey), 50, "%")
        lV9strValu = StringUtil.PadRight(StringUtil.RTrim(AV9strValu), 50, "%")
        lV10strPC = StringUtil.PadRight(StringUtil.RTrim(AV10strPC), 50, "%")

        cmxConfigurationsSelect2.SetParameter(0, lV8strKey)
        cmxConfigurationsSelect2.SetParameter(1, lV9strValu)
        cmxConfigurationsSelect2.SetParameter(2, lV10strPC)
        cmxConfigurationsSelect2.ErrorMask = cmxConfigurationsSelect2.ErrorMask Or ErrorMask.ReturnWarnings

        ' The first row is taken before Read() is called, and HasMoreRows is updated from Read()
        ' after each row.
        xConfigurationsSelect2 = cmxConfigurationsSelect2.FetchData()
        Dim recCount As Int32
        recCount = 0
        ' recCount never equals -1, so an unpaged fill reads every row; a paged fill stops after
        ' maxRows rows.
        While cmxConfigurationsSelect2.HasMoreRows() AndAlso (recCount <> maxRows)
            m_ConfigurationKey = dsDefault.Db.GetString(xConfigurationsSelect2, 0, m__ConfigurationKeyIsNull)
            m_ConfigurationValue = dsDefault.Db.GetString(xConfigurationsSelect2, 1, m__ConfigurationValueIsNull)
            m_ConfigurationPC = dsDefault.Db.GetString(xConfigurationsSelect2, 2, m__ConfigurationPCIsNull)

            ' Add the value row into the value dataset
            rowxConfigurations = vwConfigurationsSet.xConfigurations.NewxConfigurationsRow()
            ' Columns are set by name; a null flag from GetString stores DBNull instead of the
            ' string.
            rowxConfigurations.Item("ConfigurationKey") = CObj(IIf(m__ConfigurationKeyIsNull, DBNull.Value, CType(m_ConfigurationKey, System.String)))
            rowxConfigurations.Item("ConfigurationValue") = CObj(IIf(m__ConfigurationValueIsNull, DBNull.Value, CType(m_ConfigurationValue, System.String)))
            rowxConfigurations.Item("ConfigurationPC") = CObj(IIf(m__ConfigurationPCIsNull, DBNull.Value, CType(m_ConfigurationPC, System.String)))
            Call AddRowXconfigurations()

            recCount += 1
            cmxConfigurationsSelect2.HasMoreRows = xConfigurationsSelect2.Read()
        End While
        xConfigurationsSelect2.Close()

        dsDefault.CloseConnection(connxConfigurationsSelect2)
        ' Disposes the store; the calling Fill or FillPage disposes it again in its Finally.
        Cleanup()
    End Sub

    ' Database closing
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowXconfigurations()
        ' AcceptChanges marks the new row Unchanged, so the dataset holds it as loaded data rather
        ' than as a pending insert.
        Me.vwConfigurationsSet.xConfigurations.AddxConfigurationsRow(Me.rowxConfigurations)
        Me.rowxConfigurations.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Setting Filter stores the raw text and the SQL fragment made from it; every later count and
    ''' fill uses that fragment. The fragment goes into the SQL as text, not as a parameter.
    ''' </summary>
    Public Property Filter() As String Implements IvwConfigurationsDataAdapter.Filter
        Get
            Return filterCondition
        End Get

        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' The default order is ConfigurationPC ascending, and GetOrderString adds ConfigurationKey
    ''' after it.
    ''' </summary>
    Private Sub Init_order_Xconfigurations()
        Order = New System.Collections.ArrayList
        Order.Add(New vwConfigurationsDataAdapter.OrderAttribute(vwConfigurationsDataAdapter.Attribute.ConfigurationPC, True))
    End Sub

    ''' <summary>
    ''' Maps an Attribute to its column expression by the enum's numeric value.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As vwConfigurationsDataAdapter.Attribute) As String
        Return attributeNames(attribute)
    End Function

    ''' <summary>
    ''' Resets per-call fields before each typed fill.
    ''' </summary>
    Private Sub Initialize()
        ' Getting a Resource Manager 
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", _
       [Assembly].GetExecutingAssembly())

        'Query Filter 
        AV8strKey = ""
        AV9strValu = ""
        AV10strPC = ""
        scmdbuf = ""
        m_WhereString = ""

        'Local variables 
        lV8strKey = ""
        lV9strValu = ""
        lV10strPC = ""

        ' Initialiting others parameters 
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0

        'Variables for the returned values 
        m__ConfigurationKeyIsNull = False
        m_ConfigurationKey = ""
        m__ConfigurationValueIsNull = False
        m_ConfigurationValue = ""
        m__ConfigurationPCIsNull = False
        m_ConfigurationPC = ""

        ' With no usable transaction, this takes the IDbTransaction stored in the current thread's
        ' named data slot. An empty slot leaves Transaction as Nothing, and queries then use a
        ' connection from the store.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If

    End Sub

    ''' <summary>
    ''' One entry of the Order list: the attribute, its direction and its column expression, which
    ''' GetOrderString reads.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As vwConfigurationsDataAdapter.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As vwConfigurationsDataAdapter.Attribute, _
                       ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' Looked up once here, so the string follows the attribute given at construction even
            ' if OrderAttributeName is changed later.
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        ''' <summary>
        ''' Defaults to ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As vwConfigurationsDataAdapter.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    ''' <summary>
    ''' Values 0, 1 and 2 index attributeNames, so the members must stay in the array's order.
    ''' </summary>
    Public Enum Attribute
        ConfigurationKey
        ConfigurationValue
        ConfigurationPC

    End Enum
End Class
