Option Explicit On

Imports System.Data.Common
Imports System.Resources

Imports Configuration = DeKlaritPatientTracking.Configuration
Imports DeklaritTransaction = DeKlaritPatientTracking.DeklaritTransaction
Imports Deklarit.Data

''' <summary>
''' Fills the ptPatientBerlinPos table of a vwPatientBerlinPosDataSet with the rows for one patient
''' ID, either all at once or one page at a time, and can count those rows; saving changes back is
''' not supported.
''' </summary>
Public Class vwPatientBerlinPosDataAdapter
    Implements IDataAdapter, IvwPatientBerlinPosDataAdapter

    ' Private
#Region "Private"

    ''' <summary>
    ''' Typed dataset being filled; it is set at the start of each Fill or FillPage, and
    ''' AddRowPtpatientberlinpos adds rows to it.
    ''' </summary>
    Private vwPatientBerlinPosSet As vwPatientBerlinPosDataSet
    ' Data Command
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' filterCondition keeps the caller's text from Filter; filterString is the form returned by
    ''' QueryHelper.AddFilterString, and it is spliced into every WHERE clause.
    ''' </summary>
    Private filterCondition, filterString, filterStringCond As String
    ''' <summary>
    ''' orderString is rebuilt from Order before every fill and appended to every row query.
    ''' </summary>
    Private orderString, reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Single-element array holding the last patient ID passed to Fill, FillPage or GetRecordCount;
    ''' the parameterless Fill and FillPage overloads read it back.
    ''' </summary>
    Private fillDataParameters As DbParameter()
    Private rowptPatientBerlinPos As vwPatientBerlinPosDataSet.ptPatientBerlinPosRow
    ''' <summary>
    ''' m_RecordCount holds the last COUNT(*) result; m_TopRowCount holds how many rows the
    ''' requested page can still hold.
    ''' </summary>
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_BerlinPos As Int32
    Private AV8longPat As Int64
    Private m_PatientBerlinPosID As Int64
    Private m_PatientID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m_PatientBerlinPosDate As DateTime
    ''' <summary>
    ''' These four flags are passed ByRef to the dsDefault.Db getters in executePrivate and report
    ''' whether the matching column was NULL, so the row gets DBNull instead of the zeroed value.
    ''' </summary>
    Private m__PatientBerlinPosIDIsNull As Boolean
    Private m__PatientIDIsNull As Boolean
    Private m__BerlinPosIsNull As Boolean
    Private m__PatientBerlinPosDateIsNull As Boolean
    ''' <summary>
    ''' Created once in the constructor and passed to Cleanup after each fill or count.
    ''' </summary>
    Private dsDefault As DataStore
    Private resourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager
    ' Select command for ptPatientBerlinPos
    Private connptPatientBerlinPosSelect1 As ReadOnlyConnection
    ''' <summary>
    ''' The Select1 objects serve the COUNT(*) query; the Select2 objects serve the row query.
    ''' </summary>
    Private cmptPatientBerlinPosSelect1 As ReadOnlyCommand
    Private ptPatientBerlinPosSelect1 As IDataReader
    Private connptPatientBerlinPosSelect2 As ReadOnlyConnection
    Private cmptPatientBerlinPosSelect2 As ReadOnlyCommand
    Private ptPatientBerlinPosSelect2 As IDataReader
#End Region

    ' Public
#Region "Public"

    ''' <summary>
    ''' Builds the SQL Server data store from the configured connection string and sets the default
    ''' order before any fill.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Initalizations
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        'Initialization of ordering
        Init_order_Ptpatientberlinpos()

        ' Precomputes the order strings; Fill and FillPage recompute them, so changes made to
        ' Order later still take effect.
        Me.orderString = Me.GetOrderString(Order, True)
        Me.reverseOrderString = Me.GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' When this is left empty, Initialize replaces it with the transaction stored in the thread's
    ''' named data slot.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return Me.daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the ORDER BY clause. An attribute whose Ascending flag equals AscendingOrder is
    ''' written plainly and any other gets DESC, so passing False flips every direction. For the
    ''' default order (PatientBerlinPosID, Ascending False), True gives " ORDER BY
    ''' TM1.[PatientBerlinPosID] DESC" and False gives the same without DESC.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim OrderAttribute As vwPatientBerlinPosDataAdapter.OrderAttribute
        Dim strResult As String = ""
        Dim addString As String = ""
        ' With an empty list addString stays empty, and the tiebreaker below supplies the ORDER BY
        ' keyword instead.
        If ListOrder.Count > 0 Then
            addString = " ORDER BY "
        End If
        For Each OrderAttribute In ListOrder
            If OrderAttribute.OrderAttributeAscending = AscendingOrder Then
                strResult = strResult & addString & " " & OrderAttribute.OrderAttributeString
            Else
                strResult = strResult & addString & " " & OrderAttribute.OrderAttributeString & " DESC"
            End If
            ' Every attribute after the first is joined with a comma.
            addString = ", "
        Next
        ' Appends TM1.[PatientBerlinPosID], ascending, as a final sort key when it is missing, so
        ' the order is total and the TOP/NOT IN paging in executePrivate picks a stable set; an
        ' empty list yields " ORDER BY TM1.[PatientBerlinPosID]".
        If Not strResult.Contains("TM1.[PatientBerlinPosID]") Then strResult = strResult & If(strResult = "", " ORDER BY ", ", ") & "TM1.[PatientBerlinPosID]"
        Return strResult
    End Function

    ''' <summary>
    ''' Always reports Passthrough; assigned values are ignored.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Always reports Ignore; assigned values are ignored.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new empty collection is returned on every call, so mappings added to it are not
            ' kept.
            Dim tableMappingCollection As New System.Data.Common.DataTableMappingCollection()
            Return tableMappingCollection
        End Get
    End Property

    ' FillSchema not implemented
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        ' Sizes the array to the table count and copies the existing tables into it without
        ' reading any schema; an empty dataset gives an empty array.
        Dim dataTableArray As DataTable()
        ReDim dataTableArray(dataSet.Tables.Count - 1)
        dataSet.Tables.CopyTo(dataTableArray, 0)
        Return dataTableArray
    End Function

    ' Write not implemented
    Public Overridable Function [Update](ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        ' Any attempt to save changes through this adapter fails with InvalidOperationException.
        Throw New InvalidOperationException()
    End Function

    ' Get the Fill parameters
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        ' The parameter is created once, on first use, through the SqlClient provider factory; its
        ' Value stays unset until SetFillParameters runs.
        If (Me.fillDataParameters Is Nothing) Then
            Dim factory As DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param1 As DbParameter = factory.CreateParameter

            param1.ParameterName = "longPatientID"
            param1.DbType = DbType.Int64

            Me.fillDataParameters = New DbParameter() {param1}
        End If
        Return (Me.fillDataParameters)
    End Function

    ''' <summary>
    ''' Records the patient ID in the fill parameter so that later parameterless Fill and FillPage
    ''' calls can reuse it.
    ''' </summary>
    Private Sub SetFillParameters(ByVal longPatientID As Int64)
        If (Me.fillDataParameters Is Nothing) Then
            GetFillParameters()
        End If
        Me.fillDataParameters(0).Value = longPatientID
    End Sub

    ' Fill Method of the DataAdapter, calls the select statement of the handled tables, 
    ' loads the datas to the corresponding DataSet and returns the number of the selected rows
    Public Overridable Function Fill(ByVal dataSet As vwPatientBerlinPosDataSet, ByVal longPatientID As Int64) As Integer Implements IvwPatientBerlinPosDataAdapter.Fill
        ' Rows already in the table are kept; the return value counts only the rows added by this
        ' call.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize resets the working fields, including AV8longPat, and may pick up the thread's
        ' transaction, so it must run before the patient ID is stored.
        Initialize()

        Me.vwPatientBerlinPosSet = dataSet

        ' Feed Parameters
        SetFillParameters(longPatientID)
        Me.AV8longPat = longPatientID

        Me.orderString = Me.GetOrderString(Order, True)
        Me.reverseOrderString = Me.GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 reads every matching row.
            Call executePrivate(0, -1)

        Finally
            ' Runs even when the query throws.
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Same sequence as Fill, but executePrivate receives the page bounds; startRow is zero-based
    ''' and counts the rows to skip.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientBerlinPosDataSet, ByVal longPatientID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientBerlinPosDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()

        Me.vwPatientBerlinPosSet = dataSet

        ' Feed Parameters
        SetFillParameters(longPatientID)
        Me.AV8longPat = longPatientID

        Me.orderString = Me.GetOrderString(Order, True)
        Me.reverseOrderString = Me.GetOrderString(Order, False)

        Try
            Call executePrivate(startRow, maxRows)

        Finally
            Cleanup()
        End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function

    ''' <summary>
    ''' Returns how many rows the patient has that match the current filter. It does not call
    ''' Initialize, so only a Transaction that is already set is used.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal longPatientID As Int64) As Integer Implements IvwPatientBerlinPosDataAdapter.GetRecordCount
        Try
            ' Feed Parameters
            SetFillParameters(longPatientID)
            Return GetInternalRecordCount(longPatientID)
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Runs SELECT COUNT(*) with the same filter and patient condition as the row query;
    ''' executePrivate also calls it to size the last page.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal longPatientID As Int64) As Integer
        ' Uses the caller's transaction connection when one is set; otherwise opens a read-only
        ' connection of its own.
        If Not daCurrentTransaction Is Nothing Then
            connptPatientBerlinPosSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientBerlinPosSelect1 = dsDefault.GetReadOnlyConnection
        End If

        Dim sWhere As String
        ' The filter text is placed between WHERE and the patient test; if Filter was never set,
        ' filterString is Nothing and adds nothing.
        sWhere = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        scmdbuf = "SELECT COUNT(*) FROM [ptPatientBerlinPos] TM1" & sWhere & "  "
        cmptPatientBerlinPosSelect1 = connptPatientBerlinPosSelect1.GetCommand(scmdbuf, False)

        ' Adds @longPatientID only when the command has no parameters yet, so the single parameter
        ' always sits at index 0 for SetParameter.
        If cmptPatientBerlinPosSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptPatientBerlinPosSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        cmptPatientBerlinPosSelect1.SetParameter(0, longPatientID)

        ' Adds IgnoreNotFound to whatever error flags the command already has.
        cmptPatientBerlinPosSelect1.ErrorMask = cmptPatientBerlinPosSelect1.ErrorMask Or ErrorMask.IgnoreNotFound

        ptPatientBerlinPosSelect1 = cmptPatientBerlinPosSelect1.FetchData
        ' A NULL count is read as 0.
        If ptPatientBerlinPosSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptPatientBerlinPosSelect1.GetInt32(0)
        End If

        ' The reader and connection are closed here; disposing the data store is left to the
        ' caller's Cleanup.
        ptPatientBerlinPosSelect1.Close()
        dsDefault.CloseConnection(connptPatientBerlinPosSelect1)

        Return m_RecordCount
    End Function

    ''' <summary>
    ''' A typed dataset is passed to Fill(typed), which reuses the last stored patient ID. Any other
    ''' DataSet gets a fresh typed set merged into it, and the result is the row count of that fresh
    ''' set.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwPatientBerlinPosDataAdapter.Fill
        Me.vwPatientBerlinPosSet = TryCast(dataSet, vwPatientBerlinPosDataSet)
        If Not Me.vwPatientBerlinPosSet Is Nothing Then
            ' Throws ArgumentException if no earlier call has stored a patient ID.
            Return Fill(Me.vwPatientBerlinPosSet)
        Else
            Me.vwPatientBerlinPosSet = New vwPatientBerlinPosDataSet
            Fill(Me.vwPatientBerlinPosSet)
            dataSet.Merge(Me.vwPatientBerlinPosSet)
            Return vwPatientBerlinPosSet.Tables(0).Rows.Count
        End If

    End Function

    ''' <summary>
    ''' Same conversion as Fill(DataSet), but it pages through FillPage.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientBerlinPosDataAdapter.FillPage
        Me.vwPatientBerlinPosSet = TryCast(dataSet, vwPatientBerlinPosDataSet)
        If Not Me.vwPatientBerlinPosSet Is Nothing Then
            Return FillPage(Me.vwPatientBerlinPosSet, startRow, maxRows)
        Else
            Me.vwPatientBerlinPosSet = New vwPatientBerlinPosDataSet
            FillPage(Me.vwPatientBerlinPosSet, startRow, maxRows)
            dataSet.Merge(Me.vwPatientBerlinPosSet)
            Return vwPatientBerlinPosSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Repeats the fill with the last patient ID held in fillDataParameters; GetFillParameters
    ''' alone leaves the value unset, which leads to the ArgumentException.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientBerlinPosDataSet) As Integer Implements IvwPatientBerlinPosDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            ' The stored value is converted to its string form and parsed back to Int64.
            Fill(dataSet, Int64.Parse(Me.fillDataParameters(0).Value.ToString))
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Paged counterpart of Fill(vwPatientBerlinPosDataSet), with the same need for a stored
    ''' patient ID.
    ''' </summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientBerlinPosDataSet, ByVal startRow As Int32, ByVal maxRows As Int32) As Int32 Implements IvwPatientBerlinPosDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Int64.Parse(Me.fillDataParameters(0).Value.ToString), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

#End Region

    ' Internal
#Region "Internal"

    ''' <summary>
    ''' Builds the row query for the current filter, order and patient, reads it, and adds each row
    ''' to vwPatientBerlinPosSet. A maxRows below 0 means no limit; otherwise startRow rows are
    ''' skipped and at most maxRows rows are read.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Int32, ByVal maxRows As Int32)
        Dim i As Integer
        Dim MaxRecords As Integer

        ' Same connection choice as in GetInternalRecordCount.
        If Not daCurrentTransaction Is Nothing Then
            connptPatientBerlinPosSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientBerlinPosSelect2 = dsDefault.GetReadOnlyConnection
        End If

        m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        ' Tables TM1 WHERE

        If maxRows >= 0 Then
            ' The first page needs no skipping, so a plain TOP maxRows is enough.
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[PatientBerlinPosID], TM1.[PatientID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate] FROM [ptPatientBerlinPos] TM1" _
                    & m_WhereString & "" & Me.orderString & ""
            Else
                ' m_WhereString always starts with " WHERE " here, so the comparison fails and
                ' sWhereSep becomes " AND ", which joins the NOT IN test to the patient condition.
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' Counts the matching rows first to learn how many remain past startRow.
                MaxRecords = Me.GetInternalRecordCount(Me.AV8longPat)
                ' The page holds maxRows rows if the count reaches startRow + maxRows; otherwise
                ' it holds what is left past startRow, or 0. With 25 rows, startRow 20 and maxRows
                ' 10: 25 < 30 but 25 >= 20, so the result is 5; with startRow 30 it is 0.
                Me.m_TopRowCount = CInt(IIf((MaxRecords >= (startRow + maxRows)), maxRows, IIf((MaxRecords >= startRow), (MaxRecords - startRow), 0)))

                ' A page that starts past the last row adds nothing and skips the query.
                If m_TopRowCount = 0 Then
                    Return
                End If

                ' The innermost SELECT takes the first startRow IDs in the current order. The
                ' middle one takes the next maxRows IDs that are not among them, and the outer
                ' query returns those rows, ordered again. This relies on the PatientBerlinPosID
                ' tiebreaker from GetOrderString.
                scmdbuf = "SELECT TM1.[PatientBerlinPosID], TM1.[PatientID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate] FROM [ptPatientBerlinPos] TM1" _
                    & " WHERE " & "TM1.[PatientBerlinPosID]" & " IN ( " _
                    & "SELECT TOP " & maxRows.ToString & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1" _
                    & m_WhereString & "" & sWhereSep _
                  & "TM1.[PatientBerlinPosID]" & " NOT IN ( " _
                  & "SELECT TOP " & startRow.ToString & " TM1.[PatientBerlinPosID] " & " FROM [ptPatientBerlinPos] TM1" _
                  & m_WhereString & "" & Me.orderString & ")" & Me.orderString & ")" & Me.orderString & ""
            End If
        Else
            ' With maxRows below 0, every matching row is read, in order.
            scmdbuf = "SELECT TM1.[PatientBerlinPosID], TM1.[PatientID], TM1.[BerlinPos], TM1.[PatientBerlinPosDate] FROM [ptPatientBerlinPos] TM1" & m_WhereString & "" & Me.orderString & " "
        End If


        cmptPatientBerlinPosSelect2 = connptPatientBerlinPosSelect2.GetCommand(scmdbuf, False)


        If cmptPatientBerlinPosSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientBerlinPosSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        ' Binds AV8longPat, which Fill and FillPage set after Initialize.
        cmptPatientBerlinPosSelect2.SetParameter(0, Me.AV8longPat)

        cmptPatientBerlinPosSelect2.ErrorMask = cmptPatientBerlinPosSelect2.ErrorMask Or ErrorMask.IgnoreNotFound


        ptPatientBerlinPosSelect2 = cmptPatientBerlinPosSelect2.FetchData

        i = 0
        ' The counter ends the loop after maxRows rows; with maxRows -1 it never matches, so the
        ' loop runs until the reader has no more rows.
        While cmptPatientBerlinPosSelect2.HasMoreRows And i <> maxRows
            ' Gets the PatientBerlinPosID value
            m_PatientBerlinPosID = dsDefault.Db.GetInt64(ptPatientBerlinPosSelect2, 0, Me.m__PatientBerlinPosIDIsNull)
            ' Gets the PatientID value
            m_PatientID = dsDefault.Db.GetInt64(ptPatientBerlinPosSelect2, 1, Me.m__PatientIDIsNull)
            ' Gets the BerlinPos value
            m_BerlinPos = dsDefault.Db.GetInt32(ptPatientBerlinPosSelect2, 2, Me.m__BerlinPosIsNull)
            ' Gets the PatientBerlinPosDate value
            m_PatientBerlinPosDate = dsDefault.Db.GetDateTime(ptPatientBerlinPosSelect2, 3, Me.m__PatientBerlinPosDateIsNull)
            ' Each new row takes its four columns from the values just read, and any value whose
            ' null flag is set becomes DBNull.
            rowptPatientBerlinPos = Me.vwPatientBerlinPosSet.ptPatientBerlinPos.NewptPatientBerlinPosRow()
            ' IIf evaluates both branches; when the flag is set, the zeroed field is evaluated but
            ' discarded.
            rowptPatientBerlinPos.Item("PatientBerlinPosID") = IIf(Me.m__PatientBerlinPosIDIsNull, DBNull.Value, Me.m_PatientBerlinPosID)
            rowptPatientBerlinPos.Item("PatientID") = IIf(Me.m__PatientIDIsNull, DBNull.Value, Me.m_PatientID)
            rowptPatientBerlinPos.Item("BerlinPos") = IIf(Me.m__BerlinPosIsNull, DBNull.Value, Me.m_BerlinPos)
            rowptPatientBerlinPos.Item("PatientBerlinPosDate") = IIf(Me.m__PatientBerlinPosDateIsNull, DBNull.Value, Me.m_PatientBerlinPosDate)
            AddRowPtpatientberlinpos()
            i = i + 1
            ' Read advances the reader, and its result decides whether the loop goes on.
            cmptPatientBerlinPosSelect2.HasMoreRows = ptPatientBerlinPosSelect2.Read
        End While

        ptPatientBerlinPosSelect2.Close()
        dsDefault.CloseConnection(connptPatientBerlinPosSelect2)

        ' The data store is disposed here and again in the Finally of the calling Fill or
        ' FillPage.
        Cleanup()

    End Sub

    ''' <summary>
    ''' Disposes the data store created in the constructor.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowPtpatientberlinpos()
        Me.vwPatientBerlinPosSet.ptPatientBerlinPos.AddptPatientBerlinPosRow(rowptPatientBerlinPos)
        ' Marks the row Unchanged so the dataset does not treat loaded rows as pending inserts.
        rowptPatientBerlinPos.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Setting a filter also rebuilds filterString, which every later count and row query places in
    ''' its WHERE clause.
    ''' </summary>
    Public Property Filter() As String Implements IvwPatientBerlinPosDataAdapter.Filter
        Get
            Return Me.filterCondition
        End Get
        Set(ByVal Value As String)
            Me.filterCondition = Value
            Me.filterString = QueryHelper.AddFilterString(Me.filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptpatientberlinpos()
        ' Initialization function for the default order (PatientBerlinPosID DESC)
        Me.Order = New ArrayList()
        ' Ascending is False, so GetOrderString(Order, True) writes this key with DESC.
        Me.Order.Add(New vwPatientBerlinPosDataAdapter.OrderAttribute(vwPatientBerlinPosDataAdapter.Attribute.PatientBerlinPosID, False))
    End Sub

    ''' <summary>
    ''' Maps an Attribute to its column expression by using the enum value as an index into
    ''' attributeNames.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As vwPatientBerlinPosDataAdapter.Attribute) As String
        Return vwPatientBerlinPosDataAdapter.attributeNames(CInt(attribute))
    End Function

    ''' <summary>
    ''' Entries follow the order of the Attribute enum, whose values serve as indexes, so a member
    ''' added to one needs the same position in the other.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PatientBerlinPosID]", "TM1.[PatientID]", "TM1.[BerlinPos]", "TM1.[PatientBerlinPosDate]"}

    ''' <summary>
    ''' Resets the per-fill state so that values from an earlier fill do not carry into this one.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)

        ' Feed Parameters
        Me.AV8longPat = 0

        scmdbuf = ""
        m_WhereString = ""


        m_RecordCount = 0

        'member variables
        sWhereSep = ""
        Me.m_TopRowCount = 0
        Me.m__PatientBerlinPosIDIsNull = False
        Me.m_PatientBerlinPosID = 0
        Me.m__PatientIDIsNull = False
        Me.m_PatientID = 0
        Me.m__BerlinPosIsNull = False
        Me.m_BerlinPos = 0
        Me.m__PatientBerlinPosDateIsNull = False
        Me.m_PatientBerlinPosDate = Nothing

        ' If there is no transaction, or its Connection is Nothing (as after commit or rollback),
        ' the transaction kept in the thread's named data slot is used instead; that one may also
        ' be Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If

    End Sub

#End Region

    ' Order Attribute
#Region "OrderAttribute"

    ''' <summary>
    ''' The members are numbered 0 to 3 and index attributeNames.
    ''' </summary>
    Enum Attribute
        PatientBerlinPosID
        PatientID
        BerlinPos
        PatientBerlinPosDate
    End Enum

    ''' <summary>
    ''' One sort key: its column, its direction, and the column expression taken from
    ''' attributeNames.
    ''' </summary>
    Class OrderAttribute

        Public OrderAttributeName As vwPatientBerlinPosDataAdapter.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Sub New(ByVal orderAttributeName As vwPatientBerlinPosDataAdapter.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        ''' <summary>
        ''' Without a direction argument, the key sorts ascending.
        ''' </summary>
        Sub New(ByVal orderAttributeName As vwPatientBerlinPosDataAdapter.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub

    End Class

#End Region

End Class
