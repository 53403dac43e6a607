' Reads rows of the xPrivileges table whose PrivilegeDescription contains a given text into the
' xPrivileges table of a vwPrivilegesDataSet, behind the IDataAdapter interface, and does not
' write. Each Fill or FillPage stores the description in the shared fill parameter and in
' AV8strDesc, rebuilds the ORDER BY text from Order, then runs executePrivate followed by Cleanup.
' executePrivate turns startRow and maxRows into a plain, a TOP or a nested NOT IN query and
' copies each fetched row into the data set. When a page does not start at row 0, it calls
' GetInternalRecordCount first. Overloads without a description reuse the value an earlier call
' left in the fill parameter.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.XML
Imports System.Resources
Imports System.Reflection
Imports System.Data.Common

Imports Deklarit.Data
Imports Deklarit.Utils
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.VisualBasic


Public Class vwPrivilegesDataAdapter
	Implements System.Data.IDataAdapter
	Implements IvwPrivilegesDataAdapter

	''' <summary>
	''' Target data set of the current fill; executePrivate and AddRowXprivileges add rows to its
	''' xPrivileges table.
	''' </summary>
	Private vwPrivilegesSet As DeKlaritPatientTracking.vwPrivilegesDataSet
	Private daCurrentTransaction As System.Data.IDbTransaction
	Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As System.Collections.ArrayList
	''' <summary>
	''' One-element parameter array created lazily by GetFillParameters; its Value carries the
	''' description between calls, and the Fill and FillPage overloads that take no description
	''' depend on it.
	''' </summary>
	Private fillDataParameters As System.Data.Common.DbParameter()
	Private rowxPrivileges As DeKlaritPatientTracking.vwPrivilegesDataSet.xPrivilegesRow
	Private m_RecordCount As Integer
	Private m_TopRowCount As Integer
	Private m_PrivilegeLevel As Integer
	Private m_PrivilegeID As Long
	Private scmdbuf As String
	Private m_WhereString As String
	Private sWhereSep As String
	''' <summary>
	''' Set by reference by the Db getters in executePrivate when the matching column is NULL, so
	''' the row field receives DBNull instead of the zero or empty placeholder.
	''' </summary>
	Private m__PrivilegeIDIsNull As Boolean
	Private m__PrivilegeLevelIsNull As Boolean
	Private m__PrivilegeDescriptionIsNull As Boolean
	''' <summary>
	''' Description saved by Fill and FillPage for executePrivate, which has no parameter for it and
	''' also passes it to the record count on paged reads.
	''' </summary>
	Private AV8strDesc As String
	Private lV8strDesc As String
	Private m_PrivilegeDescription As String
	Private dsDefault As Deklarit.Data.DataStore
	Private resourceManager As System.Resources.ResourceManager
	Private resourceManagerTables As System.Resources.ResourceManager

	' Read-Only connections and commands
	Private connxPrivilegesSelect1 As ReadOnlyConnection
    Private cmxPrivilegesSelect1 As ReadOnlyCommand
    Private xPrivilegesSelect1 As IDataReader

    Private connxPrivilegesSelect2 As ReadOnlyConnection
    Private cmxPrivilegesSelect2 As ReadOnlyCommand
    Private xPrivilegesSelect2 As IDataReader


    ''' <summary>
    ''' The DataStore is created once here and shared by every fill and count on this instance; with
    ''' the empty Order list set up next, both order strings start as " ORDER BY TM1.[PrivilegeID]".
    ''' </summary>
    Public Sub New()
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        Init_order_Xprivileges()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Property Order() As System.Collections.ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the ORDER BY clause. An empty list gives " ORDER BY TM1.[PrivilegeID]". ListOrder must not be Nothing, because
    ''' Count is read first. With AscendingOrder False every direction is flipped: for [Level
    ''' ascending, ID descending], True gives " ORDER BY  TM1.[PrivilegeLevel],  TM1.[PrivilegeID]
    ''' DESC" and False gives the DESC on Level instead.
    ''' TM1.[PrivilegeID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As System.Collections.ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim Order As DeKlaritPatientTracking.vwPrivilegesDataAdapter.OrderAttribute
        Dim orderStringLocal As String = ""
        Dim sOrderSep As String = ""
        If ListOrder.Count > 0 Then
            sOrderSep = " ORDER BY "
        End If
        For Each Order In ListOrder
            If Order.OrderAttributeAscending = AscendingOrder Then
                orderStringLocal = orderStringLocal & sOrderSep & " " & Order.OrderAttributeString
            Else
                orderStringLocal = orderStringLocal & sOrderSep & " " & Order.OrderAttributeString & " DESC"
            End If
            sOrderSep = ", "
        Next
        ' The check looks only at the text, so an entry for PrivilegeID in either direction stops
        ' the extra key from being added.
        If Not orderStringLocal.Contains("TM1.[PrivilegeID]") Then orderStringLocal = orderStringLocal & If(orderStringLocal = "", " ORDER BY ", ", ") & "TM1.[PrivilegeID]"
        Return orderStringLocal
    End Function

    ''' <summary>
    ''' Mapping and schema actions are fixed: the getters return constants and the setters discard
    ''' the value.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is built on every read, so mappings a caller adds are not kept and
    ''' Fill never consults them.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim mappings As System.Data.Common.DataTableMappingCollection
            mappings = New System.Data.Common.DataTableMappingCollection()
            Return mappings
        End Get
    End Property

    ''' <summary>
    ''' Returns the data set's existing tables as an array without reading any schema from the
    ''' database; a set with no tables gives a zero-length array.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As System.Data.DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

    ''' <summary>
    ''' The adapter only reads; any Update call throws.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function

    ''' <summary>
    ''' The parameter is created once through the SqlClient provider factory and the same array is
    ''' returned afterwards, so a caller may set its Value and then call a Fill overload that takes
    ''' no description.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then

            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim parameter As DbParameter = factory.CreateParameter()

            parameter.ParameterName = "strDescription"
            parameter.DbType = DbType.AnsiString


            fillDataParameters = New DbParameter() {parameter}
        End If

        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Creates the shared parameter first if needed, so GetRecordCount and the Fill overloads can
    ''' each be the first call on a new adapter.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strDescription As String)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If

        fillDataParameters(0).Value = strDescription
    End Sub

    ''' <summary>
    ''' startRow 0 with maxRows -1 means no TOP and no row limit. The return value is the number
    ''' of rows added.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As DeKlaritPatientTracking.vwPrivilegesDataSet, ByVal strDescription As String) As Integer Implements DeKlaritPatientTracking.IvwPrivilegesDataAdapter.Fill
        ' Counting before the fill lets the return value report only the rows added now, even when
        ' the data set already held rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize resets the per-call state and may pick up a transaction from the thread slot
        ' before any query opens its connection.
        Initialize()
        vwPrivilegesSet = dataSet
        SetFillParameters(strDescription)
        AV8strDesc = strDescription
        ' The order strings are rebuilt on every call, so changes made to Order after construction
        ' apply to this fill.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As DeKlaritPatientTracking.vwPrivilegesDataSet, ByVal strDescription As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements DeKlaritPatientTracking.IvwPrivilegesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwPrivilegesSet = dataSet
        SetFillParameters(strDescription)
        AV8strDesc = strDescription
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
    ''' The count uses the description and Filter, as FillPage does.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strDescription As String) As Integer Implements DeKlaritPatientTracking.IvwPrivilegesDataAdapter.GetRecordCount
        Dim retVal As Integer
        Try
            ' Unlike Fill, this path runs no Initialize, so it uses whatever Transaction the
            ' adapter already holds.
            SetFillParameters(strDescription)
            retVal = GetInternalRecordCount(strDescription)
        Finally
            Cleanup()
        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Opens a read-only connection, inside the current Transaction when one is set.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal strDescription As String) As Integer

        If Not (daCurrentTransaction Is Nothing) Then
            connxPrivilegesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxPrivilegesSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        Dim condition As String
        ' With no Filter set, filterString is Nothing, which & treats as an empty string, leaving
        ' only the LIKE test after WHERE; a set Filter's converted text sits directly before that
        ' test.
        condition = " WHERE " & filterString & "  TM1.[PrivilegeDescription] like '%' + @strDescription + '%'"
        scmdbuf = "SELECT COUNT(*) FROM [xPrivileges] TM1" & condition & "  "

        cmxPrivilegesSelect1 = connxPrivilegesSelect1.GetCommand(scmdbuf, False)

        ' The parameter is added only when the command has none, so a command that already carries
        ' one is not given a second @strDescription.
        If (cmxPrivilegesSelect1.IDbCommand.Parameters.Count = 0) Then
            cmxPrivilegesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strDescription", DbType.AnsiString, 50))
        End If
        ' The right-trimmed description is padded with '%' to the 50-character parameter size; as
        ' '%' is a LIKE wildcard, the padding still allows any text after the match, so "adm"
        ' finds every description containing "adm".
        lV8strDesc = StringUtil.PadRight(StringUtil.RTrim(strDescription), 50, "%")
        cmxPrivilegesSelect1.SetParameter(0, lV8strDesc)
        cmxPrivilegesSelect1.ErrorMask = cmxPrivilegesSelect1.ErrorMask Or ErrorMask.Ignore232
        xPrivilegesSelect1 = cmxPrivilegesSelect1.FetchData()
        ' A NULL count is read as 0; the result is also kept in m_RecordCount.
        If xPrivilegesSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xPrivilegesSelect1.GetInt32(0)
        End If
        xPrivilegesSelect1.Close()

        dsDefault.CloseConnection(connxPrivilegesSelect1)
        Return m_RecordCount
    End Function

    ''' <summary>
    ''' A typed data set is filled directly. Any other DataSet gets a fresh typed set that is filled
    ''' and then merged in, and the return value is that fresh set's row count rather than a
    ''' difference.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill
        vwPrivilegesSet = TryCast(dataSet, vwPrivilegesDataSet)
        If Not (vwPrivilegesSet Is Nothing) Then
            Return Fill(vwPrivilegesSet)
        End If
        vwPrivilegesSet = New vwPrivilegesDataSet()
        Fill(vwPrivilegesSet)
        dataSet.Merge(vwPrivilegesSet)
        Return vwPrivilegesSet.Tables(0).Rows.Count
    End Function
    Function IvwPrivilegesDataAdapter_Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements DeKlaritPatientTracking.IvwPrivilegesDataAdapter.Fill
        Return Fill(dataSet)
    End Function

    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements DeKlaritPatientTracking.IvwPrivilegesDataAdapter.FillPage
        vwPrivilegesSet = TryCast(dataSet, vwPrivilegesDataSet)
        If Not (vwPrivilegesSet Is Nothing) Then
            Return FillPage(vwPrivilegesSet, startRow, maxRows)
        End If
        vwPrivilegesSet = New vwPrivilegesDataSet()
        FillPage(vwPrivilegesSet, startRow, maxRows)
        dataSet.Merge(vwPrivilegesSet)
        Return vwPrivilegesSet.Tables(0).Rows.Count
    End Function

    Public Overridable Function Fill(ByVal dataSet As DeKlaritPatientTracking.vwPrivilegesDataSet) As Integer Implements IvwPrivilegesDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Reuses the description left in the shared parameter by an earlier Fill, FillPage or
        ' GetRecordCount, or set by a caller through GetFillParameters; with none present,
        ' ArgumentException is thrown before any query runs.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString())
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As DeKlaritPatientTracking.vwPrivilegesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPrivilegesDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Chooses the SQL from the paging arguments: a negative maxRows gives the whole ordered
    ''' result, startRow 0 gives TOP maxRows, and any other startRow gives the nested query below.
    ''' </summary>
    Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim currentRow As Integer
        Dim GetRecordCountInt As Integer

        If Not (daCurrentTransaction Is Nothing) Then
            connxPrivilegesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxPrivilegesSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        m_WhereString = " WHERE " & filterString & "  TM1.[PrivilegeDescription] like '%' + @strDescription + '%'"
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription] FROM [xPrivileges] TM1" & m_WhereString & "" & orderString & ""
            Else
                ' m_WhereString always starts with " WHERE ", so the comparison never matches and
                ' sWhereSep is " AND ", joining the NOT IN test to the existing conditions.
                If m_WhereString.TrimEnd(" ").CompareTo("".TrimEnd(" ")) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Rows left for this page: with 25 matches, startRow 20 and maxRows 10, 25 is
                ' below 30 but at least 20, giving 5; with 15 matches it gives 0 and the method
                ' returns with nothing added.
                GetRecordCountInt = GetInternalRecordCount(AV8strDesc)
                m_TopRowCount = CType(IIf(GetRecordCountInt >= startRow + maxRows, maxRows, IIf(GetRecordCountInt >= startRow, GetRecordCountInt - startRow, 0)), Integer)
                If (m_TopRowCount = 0) Then
                    Return
                End If
                ' The innermost query takes the first startRow IDs in the chosen order, the middle
                ' one takes the next maxRows IDs not among them, and the outer query reads those
                ' rows in order again; for startRow 20 and maxRows 10 that is rows 21 to 30, with
                ' page borders fixed by the order always ending on TM1.[PrivilegeID].
                scmdbuf = "SELECT TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription] FROM [xPrivileges] TM1 WHERE TM1.[PrivilegeID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PrivilegeID]  FROM [xPrivileges] TM1" & m_WhereString & "" & sWhereSep & "TM1.[PrivilegeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[PrivilegeID]  FROM [xPrivileges] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            scmdbuf = "SELECT TM1.[PrivilegeID], TM1.[PrivilegeLevel], TM1.[PrivilegeDescription] FROM [xPrivileges] TM1" & m_WhereString & "" & orderString & " "
        End If

        cmxPrivilegesSelect2 = connxPrivilegesSelect2.GetCommand(scmdbuf, False)

        If (cmxPrivilegesSelect2.IDbCommand.Parameters.Count = 0) Then
            cmxPrivilegesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strDescription", DbType.AnsiString, 50))
        End If
        lV8strDesc = StringUtil.PadRight(StringUtil.RTrim(AV8strDesc), 50, "%")
        cmxPrivilegesSelect2.SetParameter(0, lV8strDesc)
        cmxPrivilegesSelect2.ErrorMask = cmxPrivilegesSelect2.ErrorMask Or ErrorMask.Ignore232
        xPrivilegesSelect2 = cmxPrivilegesSelect2.FetchData()
        currentRow = 0

        ' A maxRows of -1 never equals the counter, so every row is read; otherwise the loop stops
        ' after maxRows rows even when the reader has more, and maxRows 0 adds nothing.
        While (cmxPrivilegesSelect2.HasMoreRows AndAlso (maxRows <> currentRow))

            ' Each getter sets its IsNull flag by reference; the IIf lines below use those flags
            ' to store DBNull.
            m_PrivilegeID = dsDefault.Db.GetInt64(xPrivilegesSelect2, 0, m__PrivilegeIDIsNull)
            m_PrivilegeLevel = dsDefault.Db.GetInt32(xPrivilegesSelect2, 1, m__PrivilegeLevelIsNull)
            m_PrivilegeDescription = dsDefault.Db.GetString(xPrivilegesSelect2, 2, m__PrivilegeDescriptionIsNull)

            rowxPrivileges = vwPrivilegesSet.xPrivileges.NewxPrivilegesRow()

            rowxPrivileges.Item("PrivilegeID") = IIf(m__PrivilegeIDIsNull, System.Convert.DBNull, m_PrivilegeID)
            rowxPrivileges.Item("PrivilegeLevel") = IIf(m__PrivilegeLevelIsNull, System.Convert.DBNull, m_PrivilegeLevel)
            rowxPrivileges.Item("PrivilegeDescription") = IIf(m__PrivilegeDescriptionIsNull, System.Convert.DBNull, m_PrivilegeDescription)
            AddRowXprivileges()

            currentRow = currentRow + 1
            cmxPrivilegesSelect2.HasMoreRows = xPrivilegesSelect2.Read()
        End While

        xPrivilegesSelect2.Close()
        dsDefault.CloseConnection(connxPrivilegesSelect2)
        Cleanup()
    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub
    ''' <summary>
    ''' AcceptChanges marks each added row as Unchanged, so the filled table shows no pending
    ''' inserts.
    ''' </summary>
    Private Sub AddRowXprivileges()
        vwPrivilegesSet.xPrivileges.AddxPrivilegesRow(rowxPrivileges)
        rowxPrivileges.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Setting Filter converts the text once through QueryHelper; the converted filterString is
    ''' what the count and the fill queries place after WHERE.
    ''' </summary>
    Property Filter() As String Implements DeKlaritPatientTracking.IvwPrivilegesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    Private Sub Init_order_Xprivileges()
        Order = New System.Collections.ArrayList
    End Sub

    ''' <summary>
    ''' The enum value indexes attributeNames directly, so the enum and the array must keep the same
    ''' order.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As DeKlaritPatientTracking.vwPrivilegesDataAdapter.Attribute) As String
        Return attributeNames(attribute)
    End Function

    Public Enum Attribute
        PrivilegeID = 0
        PrivilegeLevel = 1
        PrivilegeDescription = 2
    End Enum

    ''' <summary>
    ''' One ORDER BY entry; the one-argument constructor sorts ascending, and OrderAttributeString
    ''' is the column text that GetOrderString writes.
    ''' </summary>
    Class OrderAttribute
        Public OrderAttributeName As DeKlaritPatientTracking.vwPrivilegesDataAdapter.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As DeKlaritPatientTracking.vwPrivilegesDataAdapter.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeName As DeKlaritPatientTracking.vwPrivilegesDataAdapter.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
    ''' <summary>
    ''' Column text indexed by Attribute; the tie-breaker check in GetOrderString matches the first
    ''' entry's exact text.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PrivilegeID]", "TM1.[PrivilegeLevel]", "TM1.[PrivilegeDescription]"}

    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        AV8strDesc = ""
        scmdbuf = ""
        m_WhereString = ""
        lV8strDesc = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0

        m__PrivilegeIDIsNull = False
        m_PrivilegeID = 0
        m__PrivilegeLevelIsNull = False
        m_PrivilegeLevel = 0
        m__PrivilegeDescriptionIsNull = False
        m_PrivilegeDescription = ""

        ' When no transaction is set, or the one set has no connection left, the transaction
        ' stored in the thread's named data slot is used instead, which may be Nothing.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
