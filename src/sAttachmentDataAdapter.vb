' Loads attachment rows for one foreign ID from xAttachment, joined to xAttachmentType, into the
' xAttachment table of an sAttachmentDataSet, as a read-only IDataAdapter. Every fill path ends in
' the Fill or FillPage that takes an ID. That method resets state with Initialize, stores the ID,
' rebuilds the ORDER BY strings from Order, runs executePrivate and then Cleanup. Filter and Order
' persist between calls and shape every query. A set Transaction, or one found in the thread's
' named data slot, makes queries run on that transaction's connection.
Option Explicit On 

Imports System.Text
Imports System.Data
Imports System.Data.Common
Imports System.Resources
Imports System.Reflection
Imports System.Threading
Imports Deklarit.Utils
Imports Deklarit.Data
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection


Public Class sAttachmentDataAdapter
    Implements IDataAdapter
    Implements IsAttachmentDataAdapter

    ''' <summary>
    ''' Target of the current fill; executePrivate and AddRowXattachment write into its xAttachment
    ''' table.
    ''' </summary>
    Private sAttachmentSet As sAttachmentDataSet
    ''' <summary>
    ''' When set, the count and select queries run on this transaction's connection; Initialize
    ''' replaces it from the thread's named data slot when it is Nothing or has no connection.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    ''' <summary>
    ''' SQL produced by QueryHelper.AddFilterString from the Filter value; it is placed directly
    ''' before the ForeignID condition in each WHERE clause.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' Built by GetOrderString from Order; executePrivate appends it to every select, including
    ''' both nested paging subqueries.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    ''' <summary>
    ''' Single-element array holding the foreign ID; the Fill and FillPage overloads without an ID
    ''' read its Value back.
    ''' </summary>
    Private fillDataParameters() As DbParameter

    Private rowxAttachment As sAttachmentDataSet.xAttachmentRow
    Private m_ForeignID As Int16
    Private AV8intFore As Int32
    Private m_RecordCount As Int32
    ''' <summary>
    ''' Rows left after startRow, capped at maxRows; only its zero case is acted on.
    ''' </summary>
    Private m_TopRowCount As Int32
    Private m_AttachmentID As Int64
    Private m_AttachmentTypeID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String

    ''' <summary>
    ''' Null flags filled by the dsDefault.Db getters for each column read; a True flag makes
    ''' executePrivate write DBNull into the row.
    ''' </summary>
    Private m__AttachmentIDIsNull As Boolean
    Private m__AttachmentFileNameIsNull As Boolean
    Private m__AttachmentTypeDescriptionIsNull As Boolean
    Private m__AttachmentTypeIDIsNull As Boolean
    Private m__ForeignIDIsNull As Boolean
    Private m_AttachmentFileName As String
    Private m_AttachmentTypeDescription As String

    ''' <summary>
    ''' One DataStore for the adapter's lifetime, on the SQL Server provider with the configured
    ''' connection string and transaction slot; Cleanup calls its Dispose after each fill and count.
    ''' </summary>
    Private dsDefault As DataStore = New DataStore(New SqlServerHandler(), _
        "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ''' <summary>
    ''' The Select1 objects serve the COUNT query and the Select2 objects serve the row query.
    ''' </summary>
    Private connxAttachmentSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmxAttachmentSelect1 As Deklarit.Data.ReadOnlyCommand
    Private xAttachmentSelect1 As IDataReader
    Private connxAttachmentSelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmxAttachmentSelect2 As Deklarit.Data.ReadOnlyCommand
    Private xAttachmentSelect2 As IDataReader


    ''' <summary>
    ''' Order starts as an empty list, so both order strings start as " ORDER BY
    ''' TM1.[AttachmentID]".
    ''' </summary>
    Public Sub New()
        init_order_xattachment()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub


    '
    ' Public
    '

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


    ''' <summary>
    ''' Holds OrderAttribute items; a change takes effect at the next Fill or FillPage with an ID,
    ''' which rebuild the order strings from this list.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property


    ''' <summary>
    ''' Builds the ORDER BY clause from Order. An empty list gives " ORDER BY TM1.[AttachmentID]". With AscendingOrder False
    ''' every direction is flipped, which gives the reverse order. Example: [AttachmentFileName asc,
    ''' AttachmentID desc] gives " ORDER BY  TM1.[AttachmentFileName],  TM1.[AttachmentID] DESC" for
    ''' True and " ORDER BY  TM1.[AttachmentFileName] DESC,  TM1.[AttachmentID]" for False.
    ''' TM1.[AttachmentID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim stringOrder As String = ""
        Dim sep As String = ""

        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If

        Dim oa As OrderAttribute

        For Each oa In ListOrder
            If oa.OrderAttributeAscending = AscendingOrder Then
                stringOrder = stringOrder & sep & " " & oa.OrderAttributeString
            Else
                stringOrder = stringOrder & sep & " " & oa.OrderAttributeString & " DESC"
            End If
            sep = ", "
        Next

        ' This is a plain substring test, so an AttachmentID entry in either direction already
        ' contains the text and no second key is added.
        If Not stringOrder.Contains("TM1.[AttachmentID]") Then stringOrder = stringOrder & If(stringOrder = "", " ORDER BY ", ", ") & "TM1.[AttachmentID]"
        Return stringOrder

    End Function


    ''' <summary>
    ''' The setter ignores its value; the getter always gives Passthrough.
    ''' </summary>
    Public Shadows Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property


    ''' <summary>
    ''' The setter ignores its value; the getter always gives Ignore.
    ''' </summary>
    Public Shadows Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property


    ''' <summary>
    ''' Returns a new, empty collection on each call, so mappings added to it are not kept.
    ''' </summary>
    Public Shadows ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim dtmp As New DataTableMappingCollection
            Return dtmp
        End Get
    End Property


    ''' <summary>
    ''' Does no schema work: returns the tables already in dataSet whatever schemaType is, and an
    ''' empty set gives an empty array.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function


    ''' <summary>
    ''' The adapter only reads, so any call throws InvalidOperationException.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        Throw New InvalidOperationException
    End Function


    ''' <summary>
    ''' Creates the parameter once through the SqlClient provider factory, named intForeignID, typed
    ''' Int32 and without a value. Later calls return the same array, so a caller may set Value here
    ''' for the Fill overloads that take no ID.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then

            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param As DbParameter = factory.CreateParameter
            param.ParameterName = "intForeignID"
            param.DbType = DbType.Int32
            fillDataParameters = New DbParameter() {param}
        End If

        Return fillDataParameters
    End Function


    Private Sub SetFillParameters(ByVal intForeignID As Int32)
        ' The array is created here on first use, and every call writes its value.
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = intForeignID
    End Sub


    'Filling by Condition
    '--------------------
    Public Overridable Function Fill(ByVal dataSet As sAttachmentDataSet, ByVal intForeignID As Int32) As Int32 Implements IsAttachmentDataAdapter.Fill
        ' Row count before the fill, so the result counts only the rows this call adds to a table
        ' that may already hold rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Clears the per-row fields and picks up a thread-slot transaction before any query runs.
        Initialize()

        sAttachmentSet = dataSet

        ' Also keeps the ID in the parameter, so later Fill or FillPage calls without an ID reuse
        ' it.
        SetFillParameters(intForeignID)
        AV8intFore = intForeignID

        ' This needs to be done immediately due to name resolution of ORDER BY clause
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 selects every matching row in one query, with no paging.
            executePrivate(0, -1)
        Finally
            ' Runs even when the query throws.
            Cleanup()
        End Try

        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    'Filling by Page by Condition
    '----------------------------
    Public Overridable Function FillPage(ByVal dataSet As sAttachmentDataSet, ByVal intForeignID As Int32, ByVal startRow As Int32, ByVal maxRows As Int32) As Int32 Implements IsAttachmentDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()

        sAttachmentSet = dataSet

        SetFillParameters(intForeignID)
        AV8intFore = intForeignID

        ' This needs to be done immediately due to name resolution of ORDER BY clause
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' Paging is by row position in orderString order: startRow rows are skipped and at
            ' most maxRows rows are loaded.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    ''' <summary>
    ''' Counts the attachments of the ID that Filter lets through.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal intForeignID As Int32) As Int32 Implements IsAttachmentDataAdapter.GetRecordCount

        ' Unlike Fill, this path runs no Initialize, so Transaction is used as it stands and is
        ' not taken from the thread slot.
        Try
            SetFillParameters(intForeignID)
            Return GetInternalRecordCount(intForeignID)
        Finally
            Cleanup()
        End Try

    End Function


    ''' <summary>
    ''' Counts the rows that pass the same join, filter and ID condition as executePrivate;
    ''' executePrivate calls it to size a page before building the NOT IN query.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal intForeignID As Int32) As Int32

        ' Inside a transaction the count runs on the transaction's connection.
        If Not (daCurrentTransaction Is Nothing) Then
            connxAttachmentSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxAttachmentSelect1 = dsDefault.GetReadOnlyConnection()
        End If

        Dim WhereStringCount As String = " WHERE " & filterString & "  TM1.[ForeignID] = @intForeignID"

        scmdbuf = "SELECT COUNT(*) FROM (" & _
                "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                ")" & WhereStringCount & "  "
        cmxAttachmentSelect1 = connxAttachmentSelect1.GetCommand(scmdbuf, False)
        ' The parameter is added only to a command that has none; SetParameter then fills index 0.
        If (cmxAttachmentSelect1.IDbCommand.Parameters.Count = 0) Then
            cmxAttachmentSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intForeignID", DbType.Int32))
        End If

        cmxAttachmentSelect1.SetParameter(0, intForeignID)
        cmxAttachmentSelect1.ErrorMask = cmxAttachmentSelect1.ErrorMask Or ErrorMask.IgnoreConstraints

        xAttachmentSelect1 = cmxAttachmentSelect1.FetchData()

        ' A NULL count is read as 0.
        If xAttachmentSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xAttachmentSelect1.GetInt32(0)
        End If

        xAttachmentSelect1.Close()
        dsDefault.CloseConnection(connxAttachmentSelect1)

        Return m_RecordCount

    End Function


    ''' <summary>
    ''' A typed set is filled directly. Any other DataSet is filled through a new typed set that is
    ''' then merged in, and the result is that set's row count rather than the change in dataSet.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Fill, IsAttachmentDataAdapter.Fill

        sAttachmentSet = TryCast(dataSet, sAttachmentDataSet)

        If sAttachmentSet Is Nothing Then
            sAttachmentSet = New sAttachmentDataSet()
            Fill(sAttachmentSet)
            dataSet.Merge(sAttachmentSet)
            Return sAttachmentSet.Tables(0).Rows.Count
        Else
            Return Fill(sAttachmentSet)
        End If

    End Function


    ''' <summary>
    ''' Routes like the untyped Fill, passing the paging values on.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IsAttachmentDataAdapter.FillPage

        sAttachmentSet = TryCast(dataSet, sAttachmentDataSet)
        If Not sAttachmentSet Is Nothing Then
            Return FillPage(sAttachmentSet, startRow, maxRows)
        End If

        sAttachmentSet = New sAttachmentDataSet()
        Call FillPage(sAttachmentSet, startRow, maxRows)
        dataSet.Merge(sAttachmentSet)
        Return sAttachmentSet.Tables(0).Rows.Count

    End Function


    ''' <summary>
    ''' Needs an ID in the fill parameter, left by an earlier ID fill or count or set through
    ''' GetFillParameters; otherwise it throws ArgumentException. The value is parsed from its text,
    ''' so it must read as an Int32.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As sAttachmentDataSet) As Int32 Implements IsAttachmentDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Int32.Parse(fillDataParameters(0).Value.ToString))
        Else
            Throw New ArgumentException
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    ''' <summary>
    ''' Same ID rule as the Fill above, passing startRow and maxRows through.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As sAttachmentDataSet, ByVal startRow As Int32, ByVal maxRows As Int32) As Int32 Implements IsAttachmentDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Int32.Parse(fillDataParameters(0).Value.ToString), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    ''' <summary>
    ''' maxRows below 0 loads every row, startRow 0 uses TOP maxRows, and any other startRow uses a
    ''' nested NOT IN query. Callers must first set sAttachmentSet, AV8intFore and orderString, as
    ''' the Fill and FillPage that take an ID do.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Int32, ByVal maxRows As Int32)

        If Not (daCurrentTransaction Is Nothing) Then
            connxAttachmentSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxAttachmentSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        m_WhereString = " WHERE " & filterString & "  TM1.[ForeignID] = @intForeignID"
        If (maxRows < 0) Then
            ' No effective paging
            scmdbuf = "SELECT TM1.[AttachmentID], TM1.[AttachmentFileName], T2.[AttachmentTypeDescription], TM1.[AttachmentTypeID], TM1.[ForeignID] FROM (" & _
                    "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                    ")" & m_WhereString & "" & orderString & " "
        Else
            If (startRow = 0) Then
                ' Return first page by using "TOP"
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[AttachmentID], TM1.[AttachmentFileName], T2.[AttachmentTypeDescription], TM1.[AttachmentTypeID], TM1.[ForeignID] FROM (" & _
                        "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                        ")" & m_WhereString & "" & orderString & ""
            Else
                ' Return other than first page by using "NOT IN"
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim RecordCount As Int32 = GetInternalRecordCount(AV8intFore)
                ' Example: with 25 matching rows, startRow 20 and maxRows 10, 25 < 30 but 25 >=
                ' 20, so m_TopRowCount is 5. With only 15 rows it is 0, and nothing is loaded.
                m_TopRowCount = IIf(RecordCount >= startRow + maxRows, maxRows, IIf(RecordCount >= startRow, RecordCount - startRow, 0))
                ' Check if we are trying to read more rows than we actually have, return empty recordset in this case.
                If (m_TopRowCount = 0) Then Return

                ' The inner TOP startRow picks the IDs to skip, the middle TOP maxRows picks the
                ' next IDs in the same order, and the outer query loads those rows sorted again,
                ' since IN keeps no order. With startRow 20 and maxRows 10 this loads rows 21 to
                ' 30. The AttachmentID key that orderString always contains keeps the positions
                ' equal across the subqueries.
                scmdbuf = "SELECT TM1.[AttachmentID], TM1.[AttachmentFileName], T2.[AttachmentTypeDescription], TM1.[AttachmentTypeID], TM1.[ForeignID] FROM (" & _
                        "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                        ") WHERE TM1.[AttachmentID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AttachmentID]  FROM (" & _
                        "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                        ")" & m_WhereString & "" & sWhereSep & "TM1.[AttachmentID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AttachmentID]  FROM (" & _
                        "[xAttachment] TM1 INNER JOIN [xAttachmentType] T2 ON T2.[AttachmentTypeID] = TM1.[AttachmentTypeID]" & _
                        ")" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        End If

        cmxAttachmentSelect2 = connxAttachmentSelect2.GetCommand(scmdbuf, False)
        If (cmxAttachmentSelect2.IDbCommand.Parameters.Count = 0) Then
            cmxAttachmentSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intForeignID", DbType.Int32))
        End If

        cmxAttachmentSelect2.SetParameter(0, AV8intFore)
        cmxAttachmentSelect2.ErrorMask = cmxAttachmentSelect2.ErrorMask Or ErrorMask.IgnoreConstraints

        xAttachmentSelect2 = cmxAttachmentSelect2.FetchData

        Dim x As Int32 = 0

        ' The loop ends when HasMoreRows is False or x reaches maxRows; with maxRows -1, x never
        ' equals it, so only HasMoreRows ends the loop.
        While cmxAttachmentSelect2.HasMoreRows And x <> maxRows

            ' All five columns are read, but only AttachmentID, AttachmentFileName and
            ' AttachmentTypeDescription are written into the row below.
            m_AttachmentID = dsDefault.Db.GetInt64(xAttachmentSelect2, 0, m__AttachmentIDIsNull)
            m_AttachmentFileName = dsDefault.Db.GetString(xAttachmentSelect2, 1, m__AttachmentFileNameIsNull)
            m_AttachmentTypeDescription = dsDefault.Db.GetString(xAttachmentSelect2, 2, m__AttachmentTypeDescriptionIsNull)
            m_AttachmentTypeID = dsDefault.Db.GetInt64(xAttachmentSelect2, 3, m__AttachmentTypeIDIsNull)
            m_ForeignID = dsDefault.Db.GetInt16(xAttachmentSelect2, 4, m__ForeignIDIsNull)

            m_AttachmentTypeDescription = dsDefault.Db.GetString(xAttachmentSelect2, 2, m__AttachmentTypeDescriptionIsNull)

            rowxAttachment = sAttachmentSet.xAttachment.NewxAttachmentRow

            ' A True null flag writes DBNull instead of the value read.
            rowxAttachment("AttachmentID") = IIf(m__AttachmentIDIsNull, Convert.DBNull, m_AttachmentID)
            rowxAttachment("AttachmentFileName") = IIf(m__AttachmentFileNameIsNull, Convert.DBNull, m_AttachmentFileName)
            rowxAttachment("AttachmentTypeDescription") = IIf(m__AttachmentTypeDescriptionIsNull, Convert.DBNull, m_AttachmentTypeDescription)

            AddRowxattachment()
            x += 1
            ' The next Read decides whether the loop continues.
            cmxAttachmentSelect2.HasMoreRows = xAttachmentSelect2.Read()

        End While

        xAttachmentSelect2.Close()

        dsDefault.CloseConnection(connxAttachmentSelect2)
        Cleanup()

    End Sub


    '
    ' Protected
    '

    Protected Sub Cleanup()

        dsDefault.Dispose()

    End Sub

    ''' <summary>
    ''' AcceptChanges marks the new row Unchanged, so fetched rows do not show as added in the data
    ''' set's changes.
    ''' </summary>
    Private Sub AddRowXattachment()

        sAttachmentSet.xAttachment.AddxAttachmentRow(rowxAttachment)
        rowxAttachment.AcceptChanges()

    End Sub


    ''' <summary>
    ''' Setting this rebuilds filterString at once, and the next query uses the new filter.
    ''' </summary>
    Public Property Filter() As String Implements IsAttachmentDataAdapter.Filter

        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    Private Sub Init_order_Xattachment()
        Order = New ArrayList
    End Sub


    ''' <summary>
    ''' OrderAttributeString is looked up in attributeNames at construction, by the enum's numeric
    ''' value.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String


        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        ''' <summary>
        ''' The one-argument form sorts ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
    End Class


    ''' <summary>
    ''' Values index attributeNames, so the member order here must match that array.
    ''' </summary>
    Public Enum Attribute
        AttachmentID
        AttachmentFileName
        AttachmentTypeDescription
    End Enum


    ''' <summary>
    ''' Column expressions with the TM1 and T2 aliases that every query's FROM clause defines.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[AttachmentID]", "TM1.[AttachmentFileName]", "T2.[AttachmentTypeDescription]"}


    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function


    ''' <summary>
    ''' Resets the ID and every per-row field before a fill.
    ''' </summary>
    Private Sub Initialize()

        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", [Assembly].GetExecutingAssembly())

        AV8intFore = 0

        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__AttachmentIDIsNull = False
        m_AttachmentID = 0
        m__AttachmentFileNameIsNull = False
        m_AttachmentFileName = ""
        m__AttachmentTypeDescriptionIsNull = False
        m_AttachmentTypeDescription = ""
        m__AttachmentTypeIDIsNull = False
        m_AttachmentTypeID = 0
        m__ForeignIDIsNull = False
        m_ForeignID = 0

        ' An explicit transaction with a live connection is kept; otherwise the one stored in the
        ' thread's named slot is used, which may be Nothing.
        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

End Class
