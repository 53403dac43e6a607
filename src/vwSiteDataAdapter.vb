' Loads rows of the ptSite table into a vwSiteDataSet. SiteDescription is matched by a LIKE
' pattern and SiteIsActive by equality, and rows are sorted by the Order list with SiteID as the
' final key. The typed Fill and FillPage overloads store the two filter values, rebuild the ORDER
' BY text and hand off to executePrivate, which builds the SELECT, runs it on the ambient or
' supplied transaction and appends each row as unchanged. Paging past the first row first asks
' GetInternalRecordCount for the total and then uses nested TOP and NOT IN subqueries. The untyped
' IDataAdapter members either forward to these or return fixed values, and Update always throws.
Imports System.ComponentModel.Design

Imports Microsoft.VisualBasic
Imports Microsoft.Practices.EnterpriseLibrary.Security

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Threading
Imports System.Resources
Imports System.Reflection

Imports System.Data.SqlClient
Imports System.Collections
Imports System.Text

Public Class vwSiteDataAdapter
    Implements IDataAdapter, IvwSiteDataAdapter
    ''' <summary>
    ''' Target of the current fill. executePrivate and addRowPtsite add rows to its ptSite table, so
    ''' it must be set before either of them runs.
    ''' </summary>
    Private vwSiteSet As vwSiteDataSet
    ''' <summary>
    ''' Sets the default sort, SiteDescription ascending, and precomputes both ORDER BY strings. The
    ''' Fill methods compute them again, so later edits to Order still take effect.
    ''' </summary>
    Public Sub New()
        Init_order_Ptsite()
        orderString = vwSiteDataAdapter.GetOrderString(Me.Order, True)
        reverseOrderString = vwSiteDataAdapter.GetOrderString(Me.Order, False)
    End Sub
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property
    ''' <summary>
    ''' When set, both the count query and the row query run on this transaction's connection
    ''' instead of a new read-only one. Initialize fills it from the thread's named data slot when
    ''' it is empty or has no connection.
    ''' </summary>
    Dim daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    ''' <summary>
    ''' Text returned by QueryHelper.AddFilterString for the current Filter, inserted verbatim
    ''' between WHERE and the fixed conditions. While Filter is unset it is Nothing, which
    ''' concatenates as empty text.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Builds the ORDER BY clause from Order. Columns whose ascending flag equals
    ''' AscendingOrder are emitted as they are, and the others get DESC, so passing False
    ''' reverses every column. With the default order, True gives " ORDER BY
    ''' TM1.[SiteDescription]" and False gives the same text with " DESC" at the end. An empty
    ''' list gives "".
    ''' TM1.[SiteID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim GetOrderStringRet As String = ""

        Dim sep As String = ""

        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If
        Dim oa As OrderAttribute
        Dim myEnumerator As IEnumerator = ListOrder.GetEnumerator()
        While myEnumerator.MoveNext()
            oa = CType(myEnumerator.Current, OrderAttribute)
            If oa.OrderAttributeAscending = AscendingOrder Then
                GetOrderStringRet &= sep + " " + oa.OrderAttributeString
            Else
                GetOrderStringRet &= sep + " " + oa.OrderAttributeString + " DESC"
            End If
            sep = ", "
        End While
        ' The check is a plain substring test, so an Order entry for SiteID in either direction
        ' counts as already present.
        If Not GetOrderStringRet.Contains("TM1.[SiteID]") Then GetOrderStringRet = GetOrderStringRet & If(GetOrderStringRet = "", " ORDER BY ", ", ") & "TM1.[SiteID]"
        Return GetOrderStringRet
    End Function
    ''' <summary>
    ''' Cached pair of provider parameters: index 0 holds the description text and index 1 the
    ''' active flag. Their values are what the parameterless Fill and FillPage overloads reuse.
    ''' </summary>
    Private fillDataParameters() As DbParameter

    ''' <summary>
    ''' The setter ignores its value and the getter always reports Passthrough; MissingSchemaAction
    ''' below likewise always reports Ignore.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property
    ''' <summary>
    ''' A new empty collection is returned on each call, so mappings added through it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Return New DataTableMappingCollection
        End Get
    End Property
    ''' <summary>
    ''' Returns the tables already in the data set without querying the database; schemaType is not
    ''' consulted.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As System.Data.SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        Throw New InvalidOperationException
    End Function
    ''' <summary>
    ''' Creates the two parameters once through the SqlClient provider factory and returns the same
    ''' array afterwards, so values a caller sets on it are what the parameterless Fill overloads
    ''' read.
    ''' </summary>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim dbFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim strSiteDescriptionParam As DbParameter = dbFactory.CreateParameter
            strSiteDescriptionParam.ParameterName = "strSiteDescription"
            strSiteDescriptionParam.DbType = DbType.AnsiString
            Dim boolIsActiveParam As DbParameter = dbFactory.CreateParameter
            boolIsActiveParam.ParameterName = "boolIsActive"
            boolIsActiveParam.DbType = DbType.Boolean
            fillDataParameters = New DbParameter() {strSiteDescriptionParam, boolIsActiveParam}
        End If
        Return fillDataParameters
    End Function
    ''' <summary>
    ''' Writes both values into the cached parameters, creating them first if needed. The order must
    ''' match indexes 0 and 1 as the parameterless overloads read them.
    ''' </summary>
    Private Sub SetFillParameters(ByVal strSiteDescription As String, ByVal boolIsActive As Boolean)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strSiteDescription
        fillDataParameters(1).Value = boolIsActive
    End Sub
    Private strSite As String
    Private boolIsA As Boolean
    Private scmdbuf As String
    Private m_WhereString As String
    Private lV8strSite As String
    Private m_RecordCount As Integer
    Private sWhereSep As String
    Private m_TopRowCount As Integer

    Private m__SiteIDIsNull As Boolean
    Private m_SiteID As Int64
    Private m__SiteDescriptionIsNull As Boolean
    Private m_SiteDescription As String
    Private m__SiteIsActiveIsNull As Boolean
    Private m_SiteIsActive As Boolean
    Private dsDefault As Deklarit.Data.DataStore = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    Private resourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager
    Private connptSiteSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmptSiteSelect1 As Deklarit.Data.ReadOnlyCommand
    Private ptSiteSelect1 As IDataReader
    Private connptSiteSelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmptSiteSelect2 As Deklarit.Data.ReadOnlyCommand
    Private ptSiteSelect2 As IDataReader
    Private rowptSite As vwSiteDataSet.ptSiteRow
    ''' <summary>
    ''' Returns only the rows this call added, as the count after minus the count before; for
    ''' example, 4 existing rows and 7 fetched returns 7.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwSiteDataSet, ByVal strSiteDescription As String, ByVal boolIsActive As Boolean) As Integer Implements IvwSiteDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Resets the per-call fields and picks up an ambient transaction before the query text and
        ' parameters are prepared.
        Initialize()
        Me.vwSiteSet = dataSet
        SetFillParameters(strSiteDescription, boolIsActive)
        strSite = strSiteDescription
        boolIsA = boolIsActive

        orderString = vwSiteDataAdapter.GetOrderString(Me.Order, True)
        reverseOrderString = vwSiteDataAdapter.GetOrderString(Me.Order, False)

        Try
            ' Start row 0 with max rows -1 selects the unpaged branch in executePrivate. Because
            ' the row counter never equals -1, every matching row is read.
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    ''' <summary>
    ''' startRow is the number of rows to skip and maxRows caps how many are added. For example,
    ''' startRow 20 with maxRows 10 asks for the 21st to 30th rows in sort order.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwSiteDataSet, ByVal strSiteDescription As String, ByVal boolIsActive As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSiteDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        Me.vwSiteSet = dataSet
        SetFillParameters(strSiteDescription, boolIsActive)
        strSite = strSiteDescription
        boolIsA = boolIsActive

        orderString = vwSiteDataAdapter.GetOrderString(Me.Order, True)
        reverseOrderString = vwSiteDataAdapter.GetOrderString(Me.Order, False)

        Try
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    ''' <summary>
    ''' Counts matching rows without loading them, using the same WHERE text as the row query,
    ''' including any Filter.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strSiteDescription As String, ByVal boolIsActive As Boolean) As Integer Implements IvwSiteDataAdapter.GetRecordCount
        Try
            SetFillParameters(strSiteDescription, boolIsActive)
            Return GetInternalRecordCount(strSiteDescription, boolIsActive)
        Finally
            Cleanup()
        End Try
    End Function
    Private Function GetInternalRecordCount(ByVal strSiteDescription As String, ByVal boolIsActive As Boolean) As Integer
        If daCurrentTransaction IsNot Nothing Then
            connptSiteSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptSiteSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' Must stay identical to the condition in executePrivate, or paged fills would compute the
        ' page size against a different set of rows.
        Dim whereString As String = " WHERE " + filterString + "  (TM1.[SiteDescription] like '%' + @strSiteDescription + '%') AND (TM1.[SiteIsActive] = @boolIsActive)"

        scmdbuf = "SELECT COUNT(*) FROM [ptSite] TM1" + whereString + "  "
        cmptSiteSelect1 = connptSiteSelect1.GetCommand(scmdbuf, False)
        If cmptSiteSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSiteDescription", DbType.AnsiString, 50))
            cmptSiteSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
        End If

        ' The description is right-trimmed and passed to PadRight with width 50 and '%' as pad,
        ' matching the 50-character parameter. The SQL adds '%' on both sides, so the text can
        ' match anywhere in SiteDescription.
        lV8strSite = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strSiteDescription), 50, "%")
        cmptSiteSelect1.SetParameter(0, lV8strSite)
        cmptSiteSelect1.SetParameter(1, boolIsActive)
        cmptSiteSelect1.ErrorMask = cmptSiteSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NoError
        ptSiteSelect1 = cmptSiteSelect1.FetchData()

        ' A NULL count is treated as zero.
        If ptSiteSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptSiteSelect1.GetInt32(0)
        End If
        ptSiteSelect1.Close()
        dsDefault.CloseConnection(connptSiteSelect1)
        Return m_RecordCount
    End Function
    ''' <summary>
    ''' A typed data set is filled directly. Any other data set gets a temporary vwSiteDataSet that
    ''' is filled and merged in, and the result is then that temporary set's total row count rather
    ''' than a difference.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer
        vwSiteSet = TryCast(dataSet, vwSiteDataSet)
        If vwSiteSet IsNot Nothing Then
            Return Fill(vwSiteSet)
        Else
            vwSiteSet = New vwSiteDataSet
            Me.Fill(vwSiteSet)
            dataSet.Merge(vwSiteSet)
            Return vwSiteSet.Tables(0).Rows.Count
        End If
    End Function
    Private Function System_Data_IDataAdapter_Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function
    Private Function IvwSiteDataAdapter_Fill(ByVal dataSet As DataSet) As Integer Implements IvwSiteDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSiteDataAdapter.FillPage
        vwSiteSet = TryCast(dataSet, vwSiteDataSet)
        If vwSiteSet IsNot Nothing Then
            Return FillPage(vwSiteSet, startRow, maxRows)
        Else
            vwSiteSet = New vwSiteDataSet
            Me.FillPage(vwSiteSet, startRow, maxRows)
            dataSet.Merge(vwSiteSet)
            Return vwSiteSet.Tables(0).Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Reuses the filter values last stored in the cached parameters, either by an earlier typed
    ''' Fill or by a caller through GetFillParameters; with none stored it throws ArgumentException.
    ''' The flag is recovered by parsing its text, so it must be stored as a Boolean or as "True" or
    ''' "False".
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwSiteDataSet) As Integer Implements IvwSiteDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            Me.Fill(dataSet, fillDataParameters(0).Value.ToString, Boolean.Parse(fillDataParameters(1).Value.ToString))
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    Public Overridable Function FillPage(ByVal dataSet As vwSiteDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSiteDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing Then
            Me.FillPage(dataSet, fillDataParameters(0).Value.ToString, Boolean.Parse(fillDataParameters(1).Value.ToString), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
    ''' <summary>
    ''' Builds one of three SELECT forms from startRow and maxRows, runs it with the stored filter
    ''' values and appends each row to vwSiteSet. A negative maxRows means no limit, startRow 0 with
    ''' a limit uses a plain TOP, and a nonzero startRow uses the nested subquery form.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        Dim readerIndexptSite As Integer
        If daCurrentTransaction IsNot Nothing Then
            connptSiteSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptSiteSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        m_WhereString = " WHERE " + filterString + "  (TM1.[SiteDescription] like '%' + @strSiteDescription + '%') AND (TM1.[SiteIsActive] = @boolIsActive)"

        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " +
                          maxRows.ToString() +
                          "  TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive] FROM [ptSite] TM1" +
                          m_WhereString +
                          "" +
                          orderString +
                          ""
            Else
                ' m_WhereString always begins with " WHERE ", so this comparison against empty
                ' text never matches and the separator is always " AND ".
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Total matching rows, used only to decide whether the requested page is empty.
                Dim recordCount As Integer = GetInternalRecordCount(Me.strSite, Me.boolIsA)
                ' Rows available on the page: maxRows if the page fits, the remainder if it is
                ' partial, otherwise 0. With 25 matches, startRow 20 and maxRows 10 give 5;
                ' startRow 30 gives 0, and the method returns without querying.
                m_TopRowCount = IIf(recordCount >= (startRow + maxRows), maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
                If m_TopRowCount = 0 Then Exit Sub
                ' The innermost query takes the first startRow IDs in sort order, the middle one
                ' takes the next maxRows IDs not among them, and the outer query returns those
                ' rows sorted again. This relies on orderString ending in SiteID, so ties split
                ' the same way in every subquery.
                scmdbuf = "SELECT TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive] FROM [ptSite] TM1 WHERE TM1.[SiteID] IN ( SELECT TOP " +
                          maxRows.ToString() +
                          " TM1.[SiteID]  FROM [ptSite] TM1" +
                          m_WhereString +
                          "" +
                          sWhereSep +
                          "TM1.[SiteID] NOT IN ( SELECT TOP " +
                          startRow.ToString() +
                          " TM1.[SiteID]  FROM [ptSite] TM1" +
                          m_WhereString +
                          "" +
                          orderString +
                          ")" +
                          orderString +
                          ")" +
                          orderString +
                          ""
            End If
        Else
            scmdbuf = "SELECT TM1.[SiteID], TM1.[SiteDescription], TM1.[SiteIsActive] FROM [ptSite] TM1" +
                      m_WhereString +
                      "" +
                      orderString +
                      " "
        End If
        cmptSiteSelect2 = connptSiteSelect2.GetCommand(scmdbuf, False)
        If cmptSiteSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptSiteSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSiteDescription", DbType.AnsiString, 50))
            cmptSiteSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
        End If

        ' Same padding as the count query, applied to the description that Fill saved.
        lV8strSite = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strSite), 50, "%")
        cmptSiteSelect2.SetParameter(0, lV8strSite)
        cmptSiteSelect2.SetParameter(1, boolIsA)
        cmptSiteSelect2.ErrorMask = cmptSiteSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NoError
        ptSiteSelect2 = cmptSiteSelect2.FetchData()
        readerIndexptSite = 0
        ' The current row is copied before Read advances, and the counter stops the loop at
        ' maxRows. When maxRows is -1 the counter never equals it, so only the end of the results
        ' stops the loop.
        Do While cmptSiteSelect2.HasMoreRows AndAlso readerIndexptSite <> maxRows
            m_SiteID = dsDefault.Db.GetInt64(ptSiteSelect2, 0, m__SiteIDIsNull)
            m_SiteDescription = dsDefault.Db.GetString(ptSiteSelect2, 1, m__SiteDescriptionIsNull)
            m_SiteIsActive = dsDefault.Db.GetBoolean(ptSiteSelect2, 2, m__SiteIsActiveIsNull)

            rowptSite = vwSiteSet.ptSite.NewptSiteRow
            ' Each Get call reports a NULL through its flag argument, and the flag puts DBNull in
            ' the column instead of the default value.
            rowptSite("SiteID") = IIf(m__SiteIDIsNull, DBNull.Value, m_SiteID)
            rowptSite("SiteDescription") = IIf(m__SiteDescriptionIsNull, DBNull.Value, m_SiteDescription)
            rowptSite("SiteIsActive") = IIf(m__SiteIsActiveIsNull, DBNull.Value, m_SiteIsActive)
            addRowPtsite()
            readerIndexptSite = readerIndexptSite + 1

            cmptSiteSelect2.HasMoreRows = ptSiteSelect2.Read()
        Loop
        ptSiteSelect2.Close()
        dsDefault.CloseConnection(connptSiteSelect2)
        ' Disposes the data store here as well; Fill and FillPage call Cleanup again in their
        ' Finally blocks.
        Cleanup()
    End Sub
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub
    Private Sub addRowPtsite()
        vwSiteSet.ptSite.AddptSiteRow(rowptSite)
        ' Marks the row Unchanged so the data set does not treat loaded rows as pending inserts.
        rowptSite.AcceptChanges()
    End Sub
    Public Property Filter() As String Implements IvwSiteDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            ' Keeps the raw condition for the getter and stores its converted form, which the next
            ' count or row query inserts into its WHERE clause.
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' Values are positions in attributeNames, so their order must match that array.
    ''' </summary>
    Public Enum Attribute
        SiteID
        SiteDescription
        SiteIsActive
    End Enum

    Private Shared attributeNames() As String = New String() {"TM1.[SiteID]", "TM1.[SiteDescription]", "TM1.[SiteIsActive]"}
    Private Sub Init_order_Ptsite()
        Order = New ArrayList()
        Order.Add(New OrderAttribute(Attribute.SiteDescription, True))
    End Sub
    ''' <summary>
    ''' One sort key: a column and whether it sorts ascending. The constructor looks up the column's
    ''' SQL text in attributeNames when the key is created.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public OrderAttributeName As Attribute
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property
    ''' <summary>
    ''' Clears every per-call field so nothing from an earlier fill carries into the next query. It
    ''' then adopts the transaction stored in the thread's named data slot when no usable one is
    ''' set.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New ResourceManager("Tables", Assembly.GetExecutingAssembly())
        strSite = ""
        boolIsA = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strSite = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0

        m__SiteIDIsNull = False
        m_SiteID = 0
        m__SiteDescriptionIsNull = False
        m_SiteDescription = ""
        m__SiteIsActiveIsNull = False
        m_SiteIsActive = False
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
