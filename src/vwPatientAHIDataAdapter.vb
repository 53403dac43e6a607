' Loads one patient's rows from the ptPatientAHI table into a typed vwPatientAHIDataSet, either
' all at once or as one page, and counts them, behind the IDataAdapter contract. Each typed fill
' stores the patient id in a single fill parameter, resets the working fields in Initialize,
' rebuilds the ORDER BY text from Order, and then runs executePrivate. executePrivate builds the
' SQL, reads each record into the m_ fields and adds a row to the set. Filter and Order are shared
' state read by every query. The transaction comes from Transaction or, failing that, from the
' thread's named transaction slot. The untyped Fill and FillPage overloads reuse the id left by an
' earlier typed call, so one of those must run first.
Option Explicit On 

Imports System
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Resources
Imports System.Reflection
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwPatientAHIDataAdapter
    Implements IDataAdapter
    Implements IvwPatientAHIDataAdapter

    '------------------------------------------------------------
    ' ATTRIBUTES
    '------------------------------------------------------------

    ''' <summary>
    ''' Represents a DataSet whose schema matches the table over which
    ''' this adapter is intended.
    ''' </summary>
    Private vwPatientAHISet As vwPatientAHIDataSet
    ''' <summary>
    ''' The transaction that queries join. When it is Nothing, or its connection is Nothing,
    ''' Initialize replaces it from the thread slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' filterCondition keeps the text given to Filter. filterString is the form of that text that
    ''' is spliced into every WHERE clause.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' Rebuilt from Order before each fill, so changes made to Order after construction still take
    ''' effect.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' A one-element array holding the patient id of the last typed fill or count. The untyped
    ''' overloads read this id back.
    ''' </summary>
    Private fillDataParameters() As System.Data.Common.DbParameter
    Private rowptPatientAHI As vwPatientAHIDataSet.ptPatientAHIRow

    ''' <summary>
    ''' These hold the result of the count query and the page size worked out in executePrivate.
    ''' </summary>
    Dim m_RecordCount As Integer
    Dim m_TopRowCount As Integer
    ' Input parameters
    Dim AV8longPat As Long

    ' Selected columns
    Dim m_PatientAHIID As Long
    Dim m_PatientID As Long
    Dim m_AHI As Decimal
    ' Working variables
    Dim scmdbuf As String
    Dim m_WhereString As String
    Dim sWhereSep As String
    Dim m_PatientAHIDate As DateTime

    ''' <summary>
    ''' Each IsNull flag is set by the matching Db getter. It decides whether DBNull or the read
    ''' value goes into the new row.
    ''' </summary>
    Private m__PatientAHIIDIsNull As Boolean

    Private m__PatientIDIsNull As Boolean

    Private m__AHIIsNull As Boolean

    Private m__PatientAHIDateIsNull As Boolean

    ''' <summary>
    ''' Created once in the constructor and used by every query. Cleanup disposes it.
    ''' </summary>
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager ' Processing_Code_Using_Tables

    ' Conditions WHERE LIMIT TO ROWS
    Private connptPatientAHISelect1 As ReadOnlyConnection
    ''' <summary>
    ''' The Select1 fields serve the count query and the Select2 fields serve the row query. This
    ''' lets a count run in the middle of a paged fill.
    ''' </summary>
    Private cmptPatientAHISelect1 As ReadOnlyCommand
    Private ptPatientAHISelect1 As IDataReader
    ' Conditions ENDWHERE LIMIT TO ROWS
    ' Conditions WHERE LIMIT TO RANGE
    Private connptPatientAHISelect2 As ReadOnlyConnection
    Private cmptPatientAHISelect2 As ReadOnlyCommand
    Private ptPatientAHISelect2 As IDataReader
    ' Conditions ENDWHERE LIMIT TO RANGE

    Public Sub New()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        ' The default order is PatientAHIID descending.
        Init_order_Ptpatientahi()
    orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the ORDER BY clause, or " ORDER BY TM1.[PatientAHIID]" for an empty list. Passing False flips the
    ''' direction of every entry. With the default list (PatientAHIID, descending), True gives "
    ''' ORDER BY  TM1.[PatientAHIID] DESC" and False gives " ORDER BY  TM1.[PatientAHIID]".
    ''' TM1.[PatientAHIID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim objorder As vwPatientAHIDataAdapter.OrderAttribute
        Dim orderString As String = ""
        Dim comma As String = ""
        If ListOrder.Count > 0 Then comma = " ORDER BY "
        For Each objorder In ListOrder
            If objorder.OrderAttributeAscending = AscendingOrder Then
                orderString &= comma & " " & objorder.OrderAttributeString
            Else
                orderString &= comma & " " & objorder.OrderAttributeString & " DESC"
            End If
            comma = ", "
        Next
        If Not orderString.Contains("TM1.[PatientAHIID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[PatientAHIID]"
        Return orderString
End Function

#Region "IDataAdapter Implementation"
#Region "Properties"

    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        ' Not handled by this component
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        ' Not handled by this component
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        ' Not handled by this component
        Get
            Dim dtblMapColl As New System.Data.Common.DataTableMappingCollection()
            Return dtblMapColl
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Loads no schema. It returns the DataSet's existing tables unchanged, or an empty array when
    ''' the set has no tables.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' Not handled by this component
        Dim dtblSchema(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dtblSchema, 0)
        Return dtblSchema
    End Function

    ''' <summary>
    ''' Every call throws, so this adapter cannot write changes back.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' Not handled by this component
        Throw New InvalidOperationException
    End Function

    Public Overloads Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
       ' The parameter is created lazily, once: a single Int64 parameter built through the
       ' SqlClient provider factory.
       If fillDataParameters Is Nothing Then
            Dim fact As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim p1 As System.Data.Common.DbParameter = fact.CreateParameter()
            p1.ParameterName = "longPatientID"
            p1.DbType = DbType.Int64
            fillDataParameters = (New System.Data.Common.DbParameter() {p1})
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Makes sure the parameter array exists, then records the id so the untyped overloads can
    ''' replay it.
    ''' </summary>
    Private Overloads Sub SetFillParameters( _
ByVal longPatientID As Long)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
            End If
            fillDataParameters(0).Value = longPatientID
    End Sub

#End Region

#Region "IDbDataAdapter Implementation"
#Region "Methods"
    ''' <summary>
    ''' Loads all matching rows for the patient. It returns the number of rows loaded.
    ''' </summary>
    Public Overridable Overloads Function Fill( _
        ByVal dataSet As vwPatientAHIDataSet, _
        ByVal longPatientID As Long) As Integer Implements IvwPatientAHIDataAdapter.Fill

' Taking the count first means the return value counts only rows added by this call, not rows
' already in the table.
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
' Initialize zeroes AV8longPat, so the patient id must be assigned after this call, as it is
' below.
Initialize()

        ' Set the DataSet to be filled
        Me.vwPatientAHISet = dataSet

        Me.SetFillParameters(longPatientID)
        ' Input variables
        AV8longPat = longPatientID
    orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try

            ' A maxRows of -1 selects the unpaged query, and the row loop's counter never equals
            ' -1, so every matching row loads.
            executePrivate(0, -1)
        Finally
            ' Cleanup disposes the data store even when the query throws.
            Cleanup()
        End Try
        ' Fill with the parameters
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' startRow is the zero-based number of rows to skip in the current sort order, and maxRows is
    ''' the page size. It returns the number of rows loaded.
    ''' </summary>
    Public Overridable Overloads Function FillPage( _
        ByVal dataSet As vwPatientAHIDataSet, _
        ByVal longPatientID As Long, _
        ByVal startRow As Integer, _
        ByVal maxRows As Integer) As Integer Implements IvwPatientAHIDataAdapter.FillPage
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

Initialize()

        ' Set the DataSet to be filled
        Me.vwPatientAHISet = dataSet

        Me.SetFillParameters(longPatientID)
        ' Input variables
        AV8longPat = longPatientID
    orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try

            ' With startRow 0 a plain TOP query runs. Otherwise the nested NOT IN query in
            ' executePrivate skips the first startRow rows.
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        ' Fill with the parameters
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts the patient's rows that Filter lets through.
    ''' </summary>
    Public Overridable Overloads Function GetRecordCount(ByVal longPatientID As Long) As Integer Implements IvwPatientAHIDataAdapter.GetRecordCount
        ' Unlike the fills, this method does not call Initialize. It therefore uses Transaction
        ' exactly as it is set and does not read the thread slot.
        Dim internalCount As Integer
        Try
            SetFillParameters(longPatientID)
            internalCount = GetInternalRecordCount(longPatientID)
        Finally
            Cleanup()
        End Try
        Return internalCount
    End Function

    Private Function GetInternalRecordCount(ByVal longPatientID As Long) As Integer

        ' Conditions WHERE LIMIT TO ROWS
        If Not daCurrentTransaction Is Nothing Then
            connptPatientAHISelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientAHISelect1 = dsDefault.GetReadOnlyConnection
        End If
        ' This is the same WHERE text executePrivate builds, so the count agrees with the rows a
        ' page query can return.
        Dim sWhereStr As String = " WHERE " & Me.filterString & "  TM1.[PatientID] = @longPatientID"

        scmdbuf = "SELECT COUNT(*) FROM [ptPatientAHI] TM1" & sWhereStr & "  "
        cmptPatientAHISelect1 = connptPatientAHISelect1.GetCommand(scmdbuf, False)
        ' The @longPatientID parameter is added only when the command has none, so it is never
        ' attached twice.
        If cmptPatientAHISelect1.IDbCommand.Parameters.Count = 0 Then
            cmptPatientAHISelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        cmptPatientAHISelect1.SetParameter(0, longPatientID)
        cmptPatientAHISelect1.ErrorMask = cmptPatientAHISelect1.ErrorMask Or ErrorMask.IgnoreNoRowsChanged
        ptPatientAHISelect1 = cmptPatientAHISelect1.FetchData()
        ' COUNT(*) is read from the first column, and a null there is treated as 0.
        If ptPatientAHISelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptPatientAHISelect1.GetInt32(0)
        End If
        ptPatientAHISelect1.Close()

        dsDefault.CloseConnection(connptPatientAHISelect1)
        ' Conditions ENDWHERE
        Return m_RecordCount
    End Function

#End Region

#Region "ADO.NET Style Methods"

    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwPatientAHIDataAdapter.Fill
        ' A typed set is filled directly. Any other DataSet is filled through a temporary typed
        ' set that is then merged into it.
        Me.vwPatientAHISet = TryCast(dataSet, vwPatientAHIDataSet)
        If Not Me.vwPatientAHISet Is Nothing Then
            Return Fill(vwPatientAHISet)
        Else
            ' United code
            Me.vwPatientAHISet = New vwPatientAHIDataSet
            Me.Fill(vwPatientAHISet)
            dataSet.Merge(vwPatientAHISet)
            ' On the merge path, the result is the temporary set's row count.
            Return vwPatientAHISet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientAHIDataAdapter.FillPage
        Me.vwPatientAHISet = TryCast(dataSet, vwPatientAHIDataSet)
        If Not Me.vwPatientAHISet Is Nothing Then
            Return FillPage(vwPatientAHISet, startRow, maxRows)
        Else
            ' United code
            Me.vwPatientAHISet = New vwPatientAHIDataSet
            FillPage(vwPatientAHISet, startRow, maxRows)
            dataSet.Merge(vwPatientAHISet)
            Return vwPatientAHISet.Tables(0).Rows.Count
        End If
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As vwPatientAHIDataSet) As Integer Implements IvwPatientAHIDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Replays the id stored by SetFillParameters, and throws ArgumentException when none has
        ' been stored. For example, after Fill(ds, 42), a later Fill(ds2) loads patient 42 again.
        If fillDataParameters Is Nothing OrElse fillDataParameters(0).Value Is Nothing Then
            'throw exception - parameters set has not been define
            Throw New ArgumentException
        Else
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As vwPatientAHIDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientAHIDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If fillDataParameters Is Nothing OrElse fillDataParameters(0).Value Is Nothing Then
            'throw exception - parameters set has not been define
            Throw New ArgumentException
        Else
            FillPage(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()), startRow, maxRows)
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function
#End Region
#End Region
#End Region

'*******************************************************************************************
    '* Mandatory: True
    '*
    '* Target to Client: True
    '*******************************************************************************************
    '        <parm name="PatientID" type="Long" io="In" mandatory="True">Patient identification number</parm>
    '        <parm name="PatientAHIID" type="Long" io="Out" mandatory="True">Patient identification number</parm>
    '        <parm name="AHI" type="Decimal" io="Out">The average daily rate of difficulty breathing</parm>
    '        <parm name="PatientAHIDate" type="Date" io="Out" title="Date [1 SEPARATOR=;]">The date when the record was created</parm>
    '*
    '* Update/Insert Parms:
    '*
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim iRow As Integer
        Dim rcnt As Integer

        ' Picks the connection in the same way as GetInternalRecordCount.
        If Not daCurrentTransaction Is Nothing Then
            connptPatientAHISelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientAHISelect2 = dsDefault.GetReadOnlyConnection
        End If
        ' Filter text sits between WHERE and the patient test. When Filter was never set, the
        ' Nothing value concatenates as an empty string.
        m_WhereString = " WHERE " & Me.filterString & "  TM1.[PatientID] = @longPatientID"

        Dim sLimitToRows As Boolean
        ' Any negative maxRows turns off paging. Fill passes -1.
        sLimitToRows = maxRows >= 0

        If sLimitToRows = True Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[PatientAHIID], TM1.[PatientID], TM1.[AHI], TM1.[PatientAHIDate] FROM [ptPatientAHI] TM1" & m_WhereString & "" & orderString & ""
            Else

                ' m_WhereString always begins with " WHERE ", so this comparison never matches and
                ' the separator becomes " AND ".
                If (String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                'Get the number of rows that match the where statement
                rcnt = GetInternalRecordCount(AV8longPat)
                'Now set m_TopRowCount 
                m_TopRowCount = CInt(IIf(rcnt >= (startRow + maxRows), CInt(maxRows), IIf(rcnt >= (startRow), CInt((rcnt - startRow)), CInt(0))))
                ' For example, with 25 matching rows, startRow 20 and maxRows 10, the page holds 5
                ' rows. With startRow 30 it holds 0 and no query runs. The count applies Filter.
                If CInt(m_TopRowCount) = 0 Then
                    Exit Sub
                End If

                ' For startRow 20 and maxRows 10, the innermost NOT IN drops the first 20 ids in
                ' sort order. The middle TOP 10 takes the next ten ids, and the outer SELECT
                ' returns those rows in orderString order. The PatientAHIID term that
                ' GetOrderString always includes keeps both TOP subqueries in one deterministic
                ' order.
                scmdbuf = "SELECT TM1.[PatientAHIID], TM1.[PatientID], TM1.[AHI], TM1.[PatientAHIDate] FROM [ptPatientAHI] TM1 WHERE TM1.[PatientAHIID] IN ( SELECT TOP " & maxRows.ToString & " TM1.[PatientAHIID] " & " FROM [ptPatientAHI] TM1" & m_WhereString & "" & sWhereSep & "TM1.[PatientAHIID] NOT IN ( SELECT TOP " & startRow.ToString & " TM1.[PatientAHIID] " & " FROM [ptPatientAHI] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""

            End If 'startrow = 0
        Else 'limit to rows
            scmdbuf = "SELECT TM1.[PatientAHIID], TM1.[PatientID], TM1.[AHI], TM1.[PatientAHIDate] FROM [ptPatientAHI] TM1" & m_WhereString & "" & orderString & " "
        End If

        cmptPatientAHISelect2 = connptPatientAHISelect2.GetCommand(scmdbuf, False)
        If cmptPatientAHISelect2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientAHISelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        ' AV8longPat was set by the calling fill, after Initialize ran.
        cmptPatientAHISelect2.SetParameter(0, AV8longPat)
        cmptPatientAHISelect2.ErrorMask = cmptPatientAHISelect2.ErrorMask Or ErrorMask.IgnoreNoRowsChanged
        ptPatientAHISelect2 = cmptPatientAHISelect2.FetchData()

        iRow = 0

        ' The loop ends after maxRows rows or when the reader runs out, whichever comes first.
        Do While cmptPatientAHISelect2.HasMoreRows AndAlso iRow <> maxRows

            ' Loading data

            Me.m_PatientAHIID = dsDefault.Db.GetInt64(Me.ptPatientAHISelect2, 0, Me.m__PatientAHIIDIsNull)


            ' Loading data

            Me.m_PatientID = dsDefault.Db.GetInt64(Me.ptPatientAHISelect2, 1, Me.m__PatientIDIsNull)


            ' Loading data

            Me.m_AHI = dsDefault.Db.GetDecimal(Me.ptPatientAHISelect2, 2, Me.m__AHIIsNull)


            ' Loading data

            Me.m_PatientAHIDate = dsDefault.Db.GetDateTime(Me.ptPatientAHISelect2, 3, Me.m__PatientAHIDateIsNull)


            ' DV INSTRUCTION - BEGIN
            Me.rowptPatientAHI = Me.vwPatientAHISet.ptPatientAHI.NewptPatientAHIRow

            ' Loading data

            Me.rowptPatientAHI("PatientAHIID") = IIf(Me.m__PatientAHIIDIsNull, CType(System.Convert.DBNull, Object), Me.m_PatientAHIID)


            ' Loading data

            Me.rowptPatientAHI("PatientID") = IIf(Me.m__PatientIDIsNull, CType(System.Convert.DBNull, Object), Me.m_PatientID)


            ' Loading data

            Me.rowptPatientAHI("AHI") = IIf(Me.m__AHIIsNull, CType(System.Convert.DBNull, Object), Me.m_AHI)


            ' Loading data

            Me.rowptPatientAHI("PatientAHIDate") = IIf(Me.m__PatientAHIDateIsNull, CType(System.Convert.DBNull, Object), Me.m_PatientAHIDate)


            ' DV INSTRUCTION - END

            AddRowPtpatientahi()

            iRow = iRow + 1
            ' Advancing the reader updates HasMoreRows, and a False value there ends the loop.
            Me.cmptPatientAHISelect2.HasMoreRows = Me.ptPatientAHISelect2.Read()
            ' DV INSTRUCTION - START
        Loop


        ' The reader is closed before its connection.
        Me.ptPatientAHISelect2.Close()
        dsDefault.CloseConnection(connptPatientAHISelect2)
        ' DV INSTRUCTION - END

        Cleanup()
    End Sub

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowPtpatientahi()
        ' AcceptChanges marks the row Unchanged, so loaded rows do not show up as pending inserts.
        Me.vwPatientAHISet.ptPatientAHI.AddptPatientAHIRow(Me.rowptPatientAHI)
        rowptPatientAHI.AcceptChanges()
    End Sub

#Region "Properties"
    Public Property Filter() As String Implements IvwPatientAHIDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            ' The raw text is kept for the getter, while the AddFilterString result is what the
            ' next query uses.
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptpatientahi()
        Me.Order = New ArrayList
        Me.Order.Add(New OrderAttribute(Attribute.PatientAHIID, False))
    End Sub
#End Region

    Public Enum Attribute
        PatientAHIID
        PatientID
        AHI
        PatientAHIDate
    End Enum

    ''' <summary>
    ''' The enum value indexes attributeNames directly, so the array order must follow the enum.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As vwPatientAHIDataAdapter.Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function
    Private Shared attributeNames() As String = { _
                                                                      "TM1.[PatientAHIID]", _
                                                                      "TM1.[PatientID]", _
                                                                      "TM1.[AHI]", _
                                                                      "TM1.[PatientAHIDate]" _
                                                                    }

    Private Sub Initialize()

        resourceManager = Deklarit.Utils.ResourceManager.Instance
        ' Reloaded on every fill.
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly()) ' Processing_Code_Using_Tables

        AV8longPat = 0
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__PatientAHIIDIsNull = False
        m_PatientAHIID = 0
        m__PatientIDIsNull = False
        m_PatientID = 0
        m__AHIIsNull = False
        m_AHI = 0
        m__PatientAHIDateIsNull = False
        m_PatientAHIDate = DateTime.MinValue

        ' The thread's named slot supplies the transaction only when none is set or the set one
        ' has no connection. An empty slot leaves Transaction as Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub
#Region "Class OrderAttribute"

    ''' <summary>
    ''' The SQL column text is resolved once, at construction. Changing OrderAttributeName
    ''' afterwards does not change OrderAttributeString, which is the value GetOrderString uses.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        ' Constructor with an explicit sort direction
        Public Sub New(ByVal orderAttributeName As Attribute, _
            ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = vwPatientAHIDataAdapter.attributeNames(CInt(Me.OrderAttributeName))
        End Sub

        ' Constructor; default to ascending order
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = vwPatientAHIDataAdapter.attributeNames(CInt(Me.OrderAttributeName))
        End Sub
    End Class

#End Region

End Class
