' Loads one company's contacts, filtered by their active flag, from xContacts joined to
' xSalutation into the xContacts table of a vwCompanyInfoContactsDataSet, either all at once or
' one page at a time. Each Fill or FillPage resets the instance with Initialize, stores the
' company and flag, and rebuilds the ORDER BY text from Order. executePrivate then builds the SQL,
' runs it on a read-only connection (the current transaction's connection when one is set) and
' copies each row into the dataset. Paging uses nested TOP and NOT IN subqueries, after a COUNT
' from GetInternalRecordCount that uses the same WHERE text. Overloads without a company and flag
' reuse the values a previous Fill or GetRecordCount stored in fillDataParameters. Update always
' throws, so the adapter only reads, and every call works through shared instance fields.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Collections
Imports System.Configuration
Imports Deklarit.Data
Imports System.Reflection
Imports System.Resources

''' <summary>
''' IDataAdapter lets this class be passed where a general adapter is expected, while the typed
''' overloads with company and flag come through IvwCompanyInfoContactsDataAdapter.
''' </summary>
Public Class vwCompanyInfoContactsDataAdapter

    Implements IDataAdapter
    Implements IvwCompanyInfoContactsDataAdapter
    '========================== Global Definitions ==========================
    Private dsDefault As New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

    Dim resourceManager As ResourceManager
    Dim resourceManagerTables As ResourceManager
    ''' <summary>
    ''' Each Fill and FillPage overload overwrites this, and executePrivate and AddRowXcontacts add
    ''' the new rows to it.
    ''' </summary>
    Private vwCompanyInfoContactsSet As vwCompanyInfoContactsDataSet '  User fills in the DataSet to use
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' filterCondition keeps the text exactly as Filter received it, while filterString keeps
    ''' QueryHelper's version of it, which both queries place straight after " WHERE ".
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Created lazily by GetFillParameters. Index 0 holds the company and index 1 the active flag,
    ''' and the parameterless Fill and FillPage read them back from here.
    ''' </summary>
    Dim fillDataParameters() As DbParameter

    ''' <summary>
    ''' Sets up the default order, CompanyID ascending. With the ContactID tiebreak added,
    ''' orderString becomes " ORDER BY  TM1.[CompanyID], TM1.[ContactID]".
    ''' </summary>
    Public Sub New()
        Init_order_Xcontacts()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property
    ''' <summary>
    ''' A replaced list takes effect at the next Fill or FillPage, because both rebuild orderString
    ''' from it before they query.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property
    ''' <summary>
    ''' Turns the order list into an ORDER BY clause that ends with the contact key, so no two
    ''' rows tie. AscendingOrder False flips every item's direction. Example: [CompanyID asc,
    ''' ContactLastName desc] gives " ORDER BY  TM1.[CompanyID],  TM1.[ContactLastName] DESC,
    ''' TM1.[ContactID]" with True. ListOrder must not be Nothing, and every item must be an
    ''' OrderAttribute.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderstr, commandstr As String
        orderstr = ""
        commandstr = ""
        If ListOrder.Count > 0 Then
            commandstr = " ORDER BY "
        End If
        For Each orderitem As vwCompanyInfoContactsDataAdapter.OrderAttribute In ListOrder
            If orderitem.OrderAttributeAscending = AscendingOrder Then
                orderstr &= commandstr & " " & orderitem.OrderAttributeString
            Else
                orderstr &= commandstr & " " & orderitem.OrderAttributeString & " DESC"
            End If
            commandstr = ", "
        Next
        ' The test looks for the column text, so an item that already sorts by ContactID, in
        ' either direction, is not added a second time. An empty list gives " ORDER BY
        ' TM1.[ContactID]". The appended key has no DESC, even when AscendingOrder is False.
        If Not orderstr.Contains("TM1.[ContactID]") Then orderstr = orderstr & If(orderstr = "", " ORDER BY ", ", ") & "TM1.[ContactID]"
        Return orderstr
    End Function

    ''' <summary>
    ''' The getter always returns Passthrough, and the setter discards the value it is given.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Ignore, and the setter discards the value it is given.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' executePrivate writes columns by name, so a new empty collection is returned on every call
    ''' and nothing added to it is kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Return New System.Data.Common.DataTableMappingCollection
        End Get
    End Property

    ''' <summary>
    ''' Returns the tables the dataset already has, as an array, without querying the database. A
    ''' dataset with no tables gives a zero-length array.
    ''' </summary>
    Public Overridable Overloads Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)

        Return dataTables
    End Function

    Public Overridable Overloads Function Update( _
        ByVal dataSet As System.Data.DataSet) As Integer _
        Implements System.Data.IDataAdapter.Update
        ' The adapter only reads, so writing changes back always fails.
        Throw New InvalidOperationException()
    End Function

    ''' <summary>
    ''' The array is built once with the SqlClient factory, and later calls return that same array.
    ''' Values set on it by a caller are what the parameterless Fill and FillPage read.
    ''' </summary>
    Public Overridable Overloads Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim oProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory(("System.Data.SqlClient"))
            Dim parameter1 As DbParameter = oProviderFactory.CreateParameter
            parameter1.ParameterName = "intCompanyID"
            parameter1.DbType = DbType.Int32
            Dim parameter2 As DbParameter = oProviderFactory.CreateParameter
            parameter2.ParameterName = "blnActive"
            parameter2.DbType = DbType.Boolean
            fillDataParameters = New DbParameter() {parameter1, parameter2}
        End If
        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal intCompanyID As Integer, ByVal blnActive As Boolean)
        ' SetFillParameters can run before anyone has asked for the parameters, so it creates them
        ' on demand before writing both values by position.
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = intCompanyID
        fillDataParameters(1).Value = blnActive
    End Sub


    Public Overridable Overloads Function Fill( _
    ByVal dataSet As vwCompanyInfoContactsDataSet, _
                ByVal intCompanyID As System.Int32, ByVal blnActive As System.Boolean) As Integer Implements IvwCompanyInfoContactsDataAdapter.Fill

        ' Rows already in the table stay there. The result counts only the rows this call adds: 5
        ' rows before and 12 after returns 7.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()

        '========== Set parameters in Dataset ==========
        Me.vwCompanyInfoContactsSet = dataSet
        ' The values are kept in two places. fillDataParameters lets later parameterless fills
        ' reuse them, and AV8intComp and AV9blnActi are what executePrivate binds into the SQL.
        SetFillParameters(intCompanyID, blnActive)
        AV8intComp = intCompanyID
        AV9blnActi = blnActive

        '========== Call private execute ==========
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' A maxRows of -1 selects the branch with no TOP, and the read loop then never reaches
            ' its count limit, so every matching row is loaded.
            Me.executePrivate(0, -1)
        Finally
            Cleanup()
        End Try

        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' startRow is how many ordered rows to skip and maxRows is the page size. Example: startRow 0
    ''' and maxRows 10 runs a single TOP 10 query.
    ''' </summary>
    Public Overridable Overloads Function FillPage( _
    ByVal dataSet As vwCompanyInfoContactsDataSet, _
                ByVal intCompanyID As System.Int32, ByVal blnActive As System.Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompanyInfoContactsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        Initialize()

        '========== Set parameters in Dataset ==========
        Me.vwCompanyInfoContactsSet = dataSet
        SetFillParameters(intCompanyID, blnActive)
        AV8intComp = intCompanyID
        AV9blnActi = blnActive


        '========== Call private execute ==========
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            Me.executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Stores the arguments for later parameterless Fill calls. The count runs inside Transaction
    ''' when one is set, and applies Filter.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCount(ByVal intCompanyID As System.Int32, ByVal blnActive As System.Boolean) As Integer Implements IvwCompanyInfoContactsDataAdapter.GetRecordCount
        Try
            SetFillParameters(intCompanyID, blnActive)
            ' Counts every row that matches the company, flag and filter, without any paging.
            Return GetInternalRecordCount(intCompanyID, blnActive)
        Finally
            Cleanup()
        End Try
    End Function

    Dim m_RecordCount As Integer
    Dim m_TopRowCount As Integer
    ''' <summary>
    ''' Runs SELECT COUNT(*) over the same join and WHERE text that executePrivate uses, so the
    ''' paging clamp and the data query see the same set of rows.
    ''' </summary>
    Private Overloads Function GetInternalRecordCount(ByVal intCompanyID As System.Int32, ByVal blnActive As System.Boolean) As Integer
        ' Inside a transaction, the count must use that transaction's connection so it sees rows
        ' the transaction has not yet committed.
        If Not (daCurrentTransaction Is Nothing) Then
            connxContactsSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxContactsSelect1 = dsDefault.GetReadOnlyConnection
        End If
        Dim queryString As String = " WHERE " + filterString + "  (TM1.[CompanyID] = @intCompanyID) AND (TM1.[ContactIsActive] = @blnActive)"
        scmdbuf = "SELECT COUNT(*) FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" + queryString + "  "

        cmxContactsSelect1 = connxContactsSelect1.GetCommand(scmdbuf, False)
        ' The two parameters are added only when the command has none. They are then set by
        ' position: 0 is the company and 1 is the active flag.
        If cmxContactsSelect1.IDbCommand.Parameters.Count() = 0 Then
            cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int32))
            cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnActive", DbType.Boolean))
        End If
        cmxContactsSelect1.SetParameter(0, intCompanyID)
        cmxContactsSelect1.SetParameter(1, blnActive)
        cmxContactsSelect1.ErrorMask = cmxContactsSelect1.ErrorMask Or ErrorMask.SqlError
        xContactsSelect1 = cmxContactsSelect1.FetchData
        Dim sign As Boolean
        ' A NULL result is treated as zero rows.
        sign = xContactsSelect1.IsDBNull(0)
        If sign Then
            m_RecordCount = 0
        Else
            m_RecordCount = xContactsSelect1.GetInt32(0)
        End If

        ' The reader and connection are closed here, before returning, because executePrivate
        ' opens its own connection right after this when it pages.
        xContactsSelect1.Close()
        dsDefault.CloseConnection(connxContactsSelect1)
        Return Me.m_RecordCount
    End Function

    Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwCompanyInfoContactsDataAdapter.Fill
        ' A typed dataset goes straight to the typed overload. Any other DataSet is filled through
        ' a temporary typed set whose rows are then merged in.
        vwCompanyInfoContactsSet = TryCast(dataSet, vwCompanyInfoContactsDataSet)
        If Not vwCompanyInfoContactsSet Is Nothing Then
            Return Fill(vwCompanyInfoContactsSet)
        Else
            vwCompanyInfoContactsSet = New vwCompanyInfoContactsDataSet()
            Fill(vwCompanyInfoContactsSet)
            dataSet.Merge(vwCompanyInfoContactsSet)
            ' The temporary set started empty, so its row count equals the number of rows loaded.
            Return vwCompanyInfoContactsSet.Tables(0).Rows.Count
        End If
    End Function

    Overridable Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompanyInfoContactsDataAdapter.FillPage
        vwCompanyInfoContactsSet = TryCast(dataSet, vwCompanyInfoContactsDataSet)
        If Not vwCompanyInfoContactsSet Is Nothing Then
            Return FillPage(vwCompanyInfoContactsSet, startRow, maxRows)
        Else
            vwCompanyInfoContactsSet = New vwCompanyInfoContactsDataSet()
            FillPage(vwCompanyInfoContactsSet, startRow, maxRows)
            dataSet.Merge(vwCompanyInfoContactsSet)
            Return vwCompanyInfoContactsSet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Overloads Function Fill( _
    ByVal dataSet As vwCompanyInfoContactsDataSet) As Integer Implements IvwCompanyInfoContactsDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Needs company and flag values stored by an earlier Fill, FillPage, GetRecordCount or a
        ' caller of GetFillParameters. The stored values go back through ToString and Parse to get
        ' the typed arguments.
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Integer.Parse(fillDataParameters(0).Value.ToString), Boolean.Parse(fillDataParameters(1).Value.ToString))
        Else

            ' Thrown when no company or flag has ever been stored.
            Throw New ArgumentException
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Overloads Function FillPage( _
    ByVal dataSet As vwCompanyInfoContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompanyInfoContactsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Integer.Parse(fillDataParameters(0).Value.ToString), Boolean.Parse(fillDataParameters(1).Value.ToString), startRow, maxRows)
        Else

            Throw New ArgumentException
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Property Filter() As String Implements IvwCompanyInfoContactsDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' The processed text goes into the WHERE clause ahead of the company and flag
            ' conditions, so it narrows both the counts and the loaded rows.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Xcontacts()
        Order = New ArrayList
        Order.Add(New vwCompanyInfoContactsDataAdapter.OrderAttribute(vwCompanyInfoContactsDataAdapter.Attribute.CompanyID, True))
    End Sub

    ''' <summary>
    ''' Indexed by the Attribute value, so the order of these entries must match the enum. For
    ''' example, Attribute.SalutationName is 4, which gives "T2.[SalutationName]" from the joined
    ''' salutation table.
    ''' </summary>
    Private Shared attributeNames As String() = { _
    "TM1.[CompanyID]", _
    "TM1.[ContactID]", _
    "TM1.[ContactCode]", _
    "TM1.[ContactPosition]", _
    "T2.[SalutationName]", _
    "TM1.[ContactFirstName]", _
    "TM1.[ContactLastName]", _
    "TM1.[ContactPhone1]", _
    "TM1.[ContactPhone2]", _
    "TM1.[ContactMobile]", _
    "TM1.[ContactFax]", _
    "TM1.[ContactEmail]", _
    "TM1.[ContactNote]", _
    "TM1.[ContactIsActive]"}

    ''' <summary>
    ''' A value outside the enum's 0 to 13 range falls outside the array and throws.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
        Return attributeNames(attributeValue)
    End Function


    ''' <summary>
    ''' Holds the row being built. executePrivate fills it and AddRowXcontacts adds it to the
    ''' dataset.
    ''' </summary>
    Dim rowxContacts As vwCompanyInfoContactsDataSet.xContactsRow
    ''' <summary>
    ''' One ORDER BY item. The column text is looked up once, when the item is constructed, and
    ''' GetOrderString reads it later.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            Me.OrderAttributeString = vwCompanyInfoContactsDataAdapter.attributeNames(OrderAttributeName)
        End Sub

        ''' <summary>
        ''' Items built with this overload sort ascending.
        ''' </summary>
        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = vwCompanyInfoContactsDataAdapter.attributeNames(OrderAttributeName)
        End Sub
    End Class
    ''' <summary>
    ''' The members are numbered 0 to 13, matching the positions in attributeNames.
    ''' </summary>
    Public Enum Attribute As Integer
        CompanyID
        ContactID
        ContactCode
        ContactPosition
        SalutationName
        ContactFirstName
        ContactLastName
        ContactPhone1
        ContactPhone2
        ContactMobile
        ContactFax
        ContactEmail
        ContactNote
        ContactIsActive
    End Enum
    '------------------ Private Instance Variables ----------------
    Private AV8intComp As Integer
    ''' <summary>
    ''' Buffers for one fetched row. Each value has a flag that the Db getters set when the column
    ''' is NULL, and that flag is later turned into DBNull in the row. Initialize resets all of
    ''' them.
    ''' </summary>
    Private m__ContactIDIsNull As Boolean
    Private m_ContactID As Int64
    Private m__ContactCodeIsNull As Boolean
    Private m_ContactCode As System.String
    Private m__ContactPositionIsNull As Boolean
    Private m_ContactPosition As System.String
    Private m__SalutationNameIsNull As Boolean
    Private m_SalutationName As System.String
    Private m__ContactFirstNameIsNull As Boolean
    Private m_ContactFirstName As System.String
    Private m__ContactLastNameIsNull As Boolean
    Private m_ContactLastName As System.String
    Private m__ContactPhone1IsNull As Boolean
    Private m_ContactPhone1 As System.String
    Private m__ContactPhone2IsNull As Boolean
    Private m_ContactPhone2 As System.String
    Private m__ContactMobileIsNull As Boolean
    Private m_ContactMobile As System.String
    Private m__ContactFaxIsNull As Boolean
    Private m_ContactFax As System.String
    Private m__ContactEmailIsNull As Boolean
    Private m_ContactEmail As System.String
    Private m__ContactNoteIsNull As Boolean
    Private m_ContactNote As System.String
    Private m__ContactIsActiveIsNull As Boolean
    Private m_ContactIsActive As Boolean
    Private m__SalutationIDIsNull As Boolean
    Private m_SalutationID As Int64
    Private m__CompanyIDIsNull As Boolean
    Private m_CompanyID As Int64

    '------------------ Simple SQL operations ---------------------
    Private scmdbuf As String
    ''' <summary>
    ''' executePrivate rebuilds this WHERE text on every call and uses it in every query variant it
    ''' builds.
    ''' </summary>
    Private m_WhereString As String
    Private sWhereSep As String


    '------------------ Private selects part of the application ----------------
    Private connxContactsSelect1 As ReadOnlyConnection
    Private cmxContactsSelect1 As ReadOnlyCommand
    Private xContactsSelect1 As System.Data.IDataReader
    Private connxContactsSelect2 As ReadOnlyConnection
    Private cmxContactsSelect2 As ReadOnlyCommand
    Private xContactsSelect2 As System.Data.IDataReader
    Private AV9blnActi As Boolean

    ''' <summary>
    ''' Runs first in every typed fill. It clears the state left by the previous call and attaches a
    ''' thread transaction when needed.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New ResourceManager("Tables", Assembly.GetExecutingAssembly)

        AV8intComp = 0
        AV9blnActi = False
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__ContactIDIsNull = False
        m_ContactID = 0
        m__ContactCodeIsNull = False
        m_ContactCode = ""
        m__ContactPositionIsNull = False
        m_ContactPosition = ""
        m__SalutationNameIsNull = False
        m_SalutationName = ""
        m__ContactFirstNameIsNull = False
        m_ContactFirstName = ""
        m__ContactLastNameIsNull = False
        m_ContactLastName = ""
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
        m__SalutationIDIsNull = False
        m_SalutationID = 0
        m__CompanyIDIsNull = False
        m_CompanyID = 0

        ' Takes the transaction from the thread's named data slot only when none was set on
        ' this instance or the one set has completed. Once stored, it stays in use for later fills
        ' until it completes or Transaction is set back to Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType( _
             System.Threading.Thread.GetData( _
              System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)),  _
                  IDbTransaction)
        End If
    End Sub

    ''' <summary>
    ''' Chooses one of three SQL shapes: every row, the first maxRows rows, or a later page. It then
    ''' reads rows into the dataset until the reader ends or maxRows rows have been added.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' perform a few simple database operations
        If Not (daCurrentTransaction Is Nothing) Then
            ' Runs on the transaction's connection when one is set, the same way the count query
            ' does.
            connxContactsSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxContactsSelect2 = dsDefault.GetReadOnlyConnection
        End If
        ' filterString goes in front of the fixed conditions. When Filter was never set, it adds
        ' nothing to the text.
        m_WhereString = " WHERE " + filterString + "  (TM1.[CompanyID] = @intCompanyID) AND (TM1.[ContactIsActive] = @blnActive)"
        ' The {if/then/else} structure is necessary, as top does not work paramterized.
        If (maxRows >= 0) Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " + maxRows.ToString + "  TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], T2.[SalutationName], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID] FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString + "" & orderString + ""
            Else
                ' m_WhereString was built just above and always holds a WHERE clause here, so the
                ' separator comes out as " AND ". That joins the NOT IN test to the existing
                ' conditions.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim intRecordCount As Integer
                ' This count applies the company and active-flag conditions and Filter, so the
                ' clamp works from the same rows the query returns.
                intRecordCount = GetInternalRecordCount(AV8intComp, AV9blnActi)
                ' Works out how many rows the page can really return. Example: 25 matching rows
                ' with startRow 20 and maxRows 10 gives 25 - 20 = 5. With only 15 rows it gives 0,
                ' and no data query runs.
                m_TopRowCount = CInt(IIf(intRecordCount >= (startRow + maxRows), maxRows, IIf(intRecordCount >= startRow, intRecordCount - startRow, 0)))
                If m_TopRowCount = 0 Then
                    Return
                End If

                ' The innermost TOP startRow picks the ContactIDs to skip. The middle TOP maxRows
                ' picks the next ContactIDs from the rest, and the outer query loads those rows in
                ' order. Example: startRow 20 and maxRows 10 loads ordered rows 21 to 30. This
                ' works because orderString always ends with the unique ContactID.
                scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], T2.[SalutationName], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID] FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID]) WHERE TM1.[ContactID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[ContactID]  FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString + "" + sWhereSep + "TM1.[ContactID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[ContactID]  FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString + "" & orderString + ")" & orderString + ")" & orderString + ""
            End If 'startRow = 0
        Else
            scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], T2.[SalutationName], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], TM1.[SalutationID], TM1.[CompanyID] FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" & m_WhereString + "" & orderString & " "
        End If
        cmxContactsSelect2 = connxContactsSelect2.GetCommand(scmdbuf, False)
        If cmxContactsSelect2.IDbCommand.Parameters.Count() = 0 Then
            cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int32))
            cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnActive", DbType.Boolean))
        End If
        ' Binds the values that Fill and FillPage stored. Both parameters appear in every WHERE
        ' copy inside the nested page query.
        cmxContactsSelect2.SetParameter(0, AV8intComp)
        cmxContactsSelect2.SetParameter(1, AV9blnActi)
        cmxContactsSelect2.ErrorMask = cmxContactsSelect2.ErrorMask Or ErrorMask.SqlError
        xContactsSelect2 = cmxContactsSelect2.FetchData
        Dim nCount As Integer = 0

        ' The loop runs while the command reports more rows. With maxRows at -1, nCount never
        ' equals it, so only the end of the reader stops the loop.
        Do While (cmxContactsSelect2.HasMoreRows) AndAlso nCount <> maxRows
            m_ContactID = dsDefault.Db.GetInt64(xContactsSelect2, 0, m__ContactIDIsNull)
            m_ContactCode = dsDefault.Db.GetString(xContactsSelect2, 1, m__ContactCodeIsNull)
            m_ContactPosition = dsDefault.Db.GetString(xContactsSelect2, 2, m__ContactPositionIsNull)
            m_SalutationName = dsDefault.Db.GetString(xContactsSelect2, 3, m__SalutationNameIsNull)
            m_ContactFirstName = dsDefault.Db.GetString(xContactsSelect2, 4, m__ContactFirstNameIsNull)
            m_ContactLastName = dsDefault.Db.GetString(xContactsSelect2, 5, m__ContactLastNameIsNull)
            m_ContactPhone1 = dsDefault.Db.GetString(xContactsSelect2, 6, m__ContactPhone1IsNull)
            m_ContactPhone2 = dsDefault.Db.GetString(xContactsSelect2, 7, m__ContactPhone2IsNull)
            m_ContactMobile = dsDefault.Db.GetString(xContactsSelect2, 8, m__ContactMobileIsNull)
            m_ContactFax = dsDefault.Db.GetString(xContactsSelect2, 9, m__ContactFaxIsNull)
            m_ContactEmail = dsDefault.Db.GetString(xContactsSelect2, 10, m__ContactEmailIsNull)
            m_ContactNote = dsDefault.Db.GetString(xContactsSelect2, 11, m__ContactNoteIsNull)
            m_ContactIsActive = dsDefault.Db.GetBoolean(xContactsSelect2, 12, m__ContactIsActiveIsNull)
            m_SalutationID = dsDefault.Db.GetInt64(xContactsSelect2, 13, m__SalutationIDIsNull)
            m_CompanyID = dsDefault.Db.GetInt64(xContactsSelect2, 14, m__CompanyIDIsNull)
            ' May need to trim string values here
            m_SalutationName = dsDefault.Db.GetString(xContactsSelect2, 3, m__SalutationNameIsNull)
            ' Only the columns set below go into the dataset row. Nulls become DBNull through each
            ' IsNull flag.
            rowxContacts = Me.vwCompanyInfoContactsSet.xContacts.NewxContactsRow
            rowxContacts.Item("ContactID") = IIf(m__ContactIDIsNull, Convert.DBNull, m_ContactID)
            rowxContacts.Item("ContactCode") = IIf(m__ContactCodeIsNull, Convert.DBNull, m_ContactCode)
            rowxContacts.Item("ContactPosition") = IIf(m__ContactPositionIsNull, Convert.DBNull, m_ContactPosition)
            rowxContacts.Item("SalutationName") = IIf(m__SalutationNameIsNull, Convert.DBNull, m_SalutationName)
            rowxContacts.Item("ContactFirstName") = IIf(m__ContactFirstNameIsNull, Convert.DBNull, m_ContactFirstName)
            rowxContacts.Item("ContactLastName") = IIf(m__ContactLastNameIsNull, Convert.DBNull, m_ContactLastName)
            rowxContacts.Item("ContactPhone1") = IIf(m__ContactPhone1IsNull, Convert.DBNull, m_ContactPhone1)
            rowxContacts.Item("ContactPhone2") = IIf(m__ContactPhone2IsNull, Convert.DBNull, m_ContactPhone2)
            rowxContacts.Item("ContactMobile") = IIf(m__ContactMobileIsNull, Convert.DBNull, m_ContactMobile)
            rowxContacts.Item("ContactFax") = IIf(m__ContactFaxIsNull, Convert.DBNull, m_ContactFax)
            rowxContacts.Item("ContactEmail") = IIf(m__ContactEmailIsNull, Convert.DBNull, m_ContactEmail)
            rowxContacts.Item("ContactNote") = IIf(m__ContactNoteIsNull, Convert.DBNull, m_ContactNote)
            rowxContacts.Item("ContactIsActive") = IIf(m__ContactIsActiveIsNull, Convert.DBNull, m_ContactIsActive)
            Me.AddRowXcontacts()

            nCount = nCount + 1
            ' Advancing the reader and storing the result in HasMoreRows is what ends the loop.
            cmxContactsSelect2.HasMoreRows = xContactsSelect2.Read
        Loop
        xContactsSelect2.Close()
        dsDefault.CloseConnection(connxContactsSelect2)

        ' Fill and FillPage run Cleanup again in their Finally blocks, so it also runs when the
        ' query throws.
        Me.Cleanup()
    End Sub

    Protected Sub Cleanup()
        ' Releases the resources of the data store that every query here runs through.
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowXcontacts()
        Me.vwCompanyInfoContactsSet.xContacts.AddxContactsRow(Me.rowxContacts)
        ' Marks the row unchanged, so the loaded rows do not show up as pending inserts in the
        ' dataset.
        rowxContacts.AcceptChanges()
    End Sub


End Class
