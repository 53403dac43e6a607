' Reads the therapy-information rows of one patient from the ptPatientTherapyInfo table into the
' ptPatientTherapyInfo table of a typed vwPatientTherapyInfoDataSet, either all at once or one
' page at a time. Each typed Fill or FillPage that takes a patient ID runs Initialize to reset the
' per-row buffers, stores the patient ID and rebuilds the ORDER BY tails from Order. It then calls
' executePrivate, which builds the SQL text, reads each row into the m_ fields and copies them
' into a new, accepted DataRow. The Filter text, the Order list and the Transaction persist
' between calls and feed every query, including the COUNT(*) used for record counts and page
' bounds. Nothing is written back, because Update always throws.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Deklarit.Data
Imports System.Resources
Imports System.Reflection

''' <summary>
''' Every fill goes through the same buffer fields, connections, commands and readers, so each call
''' overwrites the state left by the previous one.
''' </summary>
Public Class vwPatientTherapyInfoDataAdapter

    Implements System.Data.IDataAdapter, IvwPatientTherapyInfoDataAdapter


#Region "Global Vars"

    ''' <summary>
    ''' The typed set that receives rows. Each fill assigns it before executePrivate runs, and
    ''' AddRowPtpatienttherapyinfo reads it.
    ''' </summary>
    Private vwPatientTherapyInfoSet As vwPatientTherapyInfoDataSet
    ''' <summary>
    ''' When this is set, every query reuses its Connection through GetReadOnlyExternalConnection.
    ''' When it is Nothing, a new read-only connection is opened from dsDefault.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' Holds the raw text given to Filter. The derived filterString is placed directly after "
    ''' WHERE " and before the patient condition in both the count query and the row query.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String

    ''' <summary>
    ''' The ascending and the reversed ORDER BY tails. They are rebuilt from orderArray in the
    ''' constructor and on each typed fill that takes a patient ID.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    ''' <summary>
    ''' A one-element parameter array for longPatientID, created on first use. Its Value is also
    ''' what the Fill and FillPage overloads without a patient ID read back.
    ''' </summary>
    Private fillDataParameters() As DbParameter

    ''' <summary>
    ''' The row being built inside the read loop. AddRowPtpatienttherapyinfo adds this field to the
    ''' table, so it must be set before that call.
    ''' </summary>
    Private rowptPatientTherapyInfo As vwPatientTherapyInfoDataSet.ptPatientTherapyInfoRow

    ''' <summary>
    ''' m_RecordCount holds the last COUNT(*) result. m_TopRowCount is the number of rows that the
    ''' requested page can still contain.
    ''' </summary>
    Private m_RecordCount As Int32
    Private m_TopRowCount As Int32

    ''' <summary>
    ''' Per-row read buffers. Each value field is paired with an IsNull flag that decides whether
    ''' DBNull.Value or the value goes into the DataRow.
    ''' </summary>
    Private m_PatientTherapyInfoESS As Int32
    Private m_PatientTherapyInfoAHI As Int32
    Private m_PatientTherapyInfoCompliance As Int32
    Private AV8longPat As Int64
    Private m_PatientTherapyInfoID As Int64
    Private m_PatientID As Int64
    Private m_MachineID As Int64
    Private m_HumidifierID As Int64
    Private m_PatientTherapyPercentNights As Decimal
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m_PatientTherapyInfoDate As Date
    Private m_PatientTherapyEquipmentDueDate As Date
    Private m__PatientTherapyInfoIDIsNull As Boolean
    Private m__PatientIDIsNull As Boolean
    Private m__PatientTherapyInfoDateIsNull As Boolean
    Private m__PatientTherapyInfoESSIsNull As Boolean
    Private m__PatientTherapyInfoAHIIsNull As Boolean
    Private m__PatientTherapyBloodPressureIsNull As Boolean
    Private m__PatientTherapyInfoPressureIsNull As Boolean
    Private m__PatientTherapyPercentNightsIsNull As Boolean
    Private m__PatientTherapyInfoComplianceIsNull As Boolean
    Private m__PatientTherapyInfoProblemLeakIsNull As Boolean
    Private m_PatientTherapyInfoProblemLeak As Boolean
    Private m__PatientTherapyInfoSymptomReportIsNull As Boolean
    Private m__PatientTherapyCPAPSideEffectsIsNull As Boolean
    Private m__PatientTherapyTechnicalCommentIsNull As Boolean
    Private m__PatientTherapyPrescribedPressureIsNull As Boolean
    Private m__PatientTherapyMaskIsNull As Boolean
    Private m__PatientTherapyChinstrapIsNull As Boolean
    Private m__MachineIDIsNull As Boolean
    Private m__PatientTherapyMachineSerialIsNull As Boolean
    Private m__PatientTherapyEquipmentDueDateIsNull As Boolean
    Private m__HumidifierIDIsNull As Boolean
    Private m__PatientTherapyOutcomeIsNull As Boolean
    Private m__PatientTherapyReviewingClinicianIsNull As Boolean
    Private m_PatientTherapyBloodPressure As String
    Private m_PatientTherapyInfoPressure As String
    Private m_PatientTherapyInfoSymptomReport As String
    Private m_PatientTherapyCPAPSideEffects As String
    Private m_PatientTherapyTechnicalComment As String
    Private m_PatientTherapyPrescribedPressure As String
    Private m_PatientTherapyMask As String
    Private m_PatientTherapyChinstrap As String
    Private m_PatientTherapyMachineSerial As String
    Private m_PatientTherapyOutcome As String
    Private m_PatientTherapyReviewingClinician As String
    ''' <summary>
    ''' The data store behind every connection, parameter and typed column read in this class. The
    ''' constructor builds it once.
    ''' </summary>
    Private dsDefault As DataStore
    Private resourceManager As ResourceManager
    Private resourceManagerTables As ResourceManager

    ''' <summary>
    ''' The Select1 members serve the COUNT(*) query and the Select2 members serve the row query.
    ''' They are kept separate because executePrivate runs the count while its own row connection is
    ''' already open.
    ''' </summary>
    Private connptPatientTherapyInfoSelect1 As ReadOnlyConnection
    Private cmptPatientTherapyInfoSelect1 As ReadOnlyCommand
    Private ptPatientTherapyInfoSelect1 As IDataReader

    Private connptPatientTherapyInfoSelect2 As ReadOnlyConnection
    Private cmptPatientTherapyInfoSelect2 As ReadOnlyCommand
    Private ptPatientTherapyInfoSelect2 As IDataReader
#End Region

#Region "Attributes"

    ''' <summary>
    ''' Column expressions indexed by the Attribute enum. The two must stay in the same order,
    ''' because OrderAttribute and GetAttributeName look names up by the enum's numeric value.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {
"TM1.[PatientTherapyInfoID]",
"TM1.[PatientID]",
"TM1.[PatientTherapyInfoDate]",
"TM1.[PatientTherapyInfoESS]",
"TM1.[PatientTherapyInfoAHI]",
"TM1.[PatientTherapyBloodPressure]",
"TM1.[PatientTherapyInfoPressure]",
"TM1.[PatientTherapyPercentNights]",
"TM1.[PatientTherapyInfoCompliance]",
"TM1.[PatientTherapyInfoProblemLeak]",
"TM1.[PatientTherapyInfoSymptomReport]",
"TM1.[PatientTherapyCPAPSideEffects]",
"TM1.[PatientTherapyTechnicalComment]",
"TM1.[PatientTherapyPrescribedPressure]",
"TM1.[PatientTherapyMask]",
"TM1.[PatientTherapyChinstrap]",
"TM1.[MachineID]",
"TM1.[PatientTherapyMachineSerial]",
"TM1.[PatientTherapyEquipmentDueDate]",
"TM1.[HumidifierID]",
"TM1.[PatientTherapyOutcome]",
"TM1.[PatientTherapyReviewingClinician]"
}

    ''' <summary>
    ''' Values start at 0 and match attributeNames position for position. For example,
    ''' PatientTherapyInfoDate is 2 and maps to "TM1.[PatientTherapyInfoDate]".
    ''' </summary>
    Public Enum Attribute
        PatientTherapyInfoID
        PatientID
        PatientTherapyInfoDate
        PatientTherapyInfoESS
        PatientTherapyInfoAHI
        PatientTherapyBloodPressure
        PatientTherapyInfoPressure
        PatientTherapyPercentNights
        PatientTherapyInfoCompliance
        PatientTherapyInfoProblemLeak
        PatientTherapyInfoSymptomReport
        PatientTherapyCPAPSideEffects
        PatientTherapyTechnicalComment
        PatientTherapyPrescribedPressure
        PatientTherapyMask
        PatientTherapyChinstrap
        MachineID
        PatientTherapyMachineSerial
        PatientTherapyEquipmentDueDate
        HumidifierID
        PatientTherapyOutcome
        PatientTherapyReviewingClinician
    End Enum

    ''' <summary>
    ''' One sort key for the Order list. OrderAttributeString is copied from attributeNames when the
    ''' key is built, so changing OrderAttributeName later does not change the SQL that
    ''' GetOrderString produces.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        ''' <summary>
        ''' Shorthand for a key with ascending direction.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

#End Region


#Region "Constructors, Initializers and IDataAdapter Properties"

    ''' <summary>
    ''' Each instance targets SQL Server through System.Data.SqlClient with the configured
    ''' connection string. It passes the DataStore the same thread-slot name that Initialize later
    ''' reads a transaction from. With the default order the tails become " ORDER BY
    ''' TM1.[PatientID], TM1.[PatientTherapyInfoID]" and " ORDER BY  TM1.[PatientID] DESC,
    ''' TM1.[PatientTherapyInfoID]".
    ''' </summary>
    Public Sub New()
        MyBase.New()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        Init_order_Ptpatienttherapyinfo()

        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Set this before a fill to run every query of that fill on the transaction's connection. If
    ''' it is left Nothing, Initialize may take one from the thread slot.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal value As IDbTransaction)
            daCurrentTransaction = value
        End Set
    End Property

    ''' <summary>
    ''' A replaced list takes effect on the next typed fill that takes a patient ID, because that
    ''' fill rebuilds both ORDER BY tails. Every item must be an OrderAttribute, since
    ''' GetOrderString treats each element as one.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal value As ArrayList)
            orderArray = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the ORDER BY tail from OrderAttribute items. An empty list gives " ORDER BY TM1.[PatientTherapyInfoID]". With
    ''' AscendingOrder False every direction is flipped. For example, [PatientID ascending]
    ''' gives " ORDER BY  TM1.[PatientID]" for True and " ORDER BY  TM1.[PatientID] DESC" for
    ''' False. ListOrder must not be Nothing.
    ''' TM1.[PatientTherapyInfoID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim orderString As String
        Dim sep As String

        orderString = ""
        sep = ""

        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If

        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderString = orderString & sep & " " & orderAttr.OrderAttributeString
            Else
                orderString = orderString & sep & " " & orderAttr.OrderAttributeString & " DESC"
            End If
            sep = ", "
        Next
        ' Contains matches the column text anywhere in the string, so the tiebreak is skipped
        ' whenever the ID already appears, in either direction. The appended key never gets DESC,
        ' even in the reversed string.
        If Not orderString.Contains("TM1.[PatientTherapyInfoID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[PatientTherapyInfoID]"
        Return orderString
    End Function

    ''' <summary>
    ''' The getter returns a fixed value and the setter discards what it is given. Columns are
    ''' copied one by one in executePrivate rather than through mappings.
    ''' </summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal value As MissingMappingAction)

        End Set
    End Property

    ''' <summary>
    ''' The getter returns a fixed value and the setter discards what it is given. Rows are written
    ''' into the typed table's existing columns, so no schema is added here.
    ''' </summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal value As MissingSchemaAction)

        End Set
    End Property

    ''' <summary>
    ''' Returns a new, empty collection on every read, so mappings added to it are not kept.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim mappings As New DataTableMappingCollection
            Return mappings
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the tables the set already holds and ignores schemaType. No schema is read from the
    ''' database.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

    ''' <summary>
    ''' The adapter only reads data, so this call always fails with InvalidOperationException.
    ''' </summary>
    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update
        Throw New InvalidOperationException()
    End Function

    ''' <summary>
    ''' Creates the parameter through the SqlClient factory on the first call and returns the same
    ''' array on later calls. A caller can set its Value so that the Fill and FillPage overloads
    ''' without a patient ID have an ID to use.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        If fillDataParameters Is Nothing Then
            Dim dbProviderFac As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param As DbParameter = dbProviderFac.CreateParameter
            param.ParameterName = "longPatientID"
            param.DbType = DbType.Int64

            fillDataParameters = New DbParameter() {param}
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Stores the patient ID in the shared parameter so that later calls without an ID reuse it.
    ''' </summary>
    Private Sub SetFillParameters(ByVal longPatientID As Int64)

        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = longPatientID
    End Sub

    ''' <summary>
    ''' The order of steps matters. Initialize sets AV8longPat to 0 and may set Transaction, so the
    ''' target set and the patient ID are assigned after it. A startRow of 0 with a maxRows of -1
    ''' makes executePrivate read every matching row.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As vwPatientTherapyInfoDataSet, ByVal longPatientID As Int64) As Integer Implements IvwPatientTherapyInfoDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwPatientTherapyInfoSet = dataSet
        SetFillParameters(longPatientID)

        AV8longPat = longPatientID
        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' startRow is the number of rows to skip and maxRows the number to return, both in Order's
    ''' sort. For example, startRow 20 with maxRows 10 asks for the 21st to the 30th rows. A
    ''' negative maxRows reads every row.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As vwPatientTherapyInfoDataSet, ByVal longPatientID As Int64, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientTherapyInfoDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwPatientTherapyInfoSet = dataSet
        SetFillParameters(longPatientID)

        AV8longPat = longPatientID
        Me.orderString = GetOrderString(Order, True)
        Me.reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(startRow, maxRows)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Counts the rows of the patient that Filter lets through. It does not call Initialize; a
    ''' Transaction already set is used.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal longPatientID As Int64) As Integer Implements IvwPatientTherapyInfoDataAdapter.GetRecordCount
        Try
            SetFillParameters(longPatientID)
            ' The count uses the current Filter and the same patient condition as the row query,
            ' so it matches the number of rows Fill would load.
            Return GetInternalRecordCount(longPatientID)
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection, runs SELECT COUNT(*), and closes both the reader and the connection
    ''' before returning. GetRecordCount calls it, and so does executePrivate for any page after the
    ''' first.
    ''' </summary>
    Private Function GetInternalRecordCount(ByVal longPatientID As Int64) As Integer
        If Not daCurrentTransaction Is Nothing Then
            connptPatientTherapyInfoSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientTherapyInfoSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        Dim sWhere As String = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        scmdbuf = "SELECT COUNT(*) FROM [ptPatientTherapyInfo] TM1" & sWhere & "  "
        cmptPatientTherapyInfoSelect1 = connptPatientTherapyInfoSelect1.GetCommand(scmdbuf, False)
        ' The command returned by GetCommand may already carry the parameter, so it is added only
        ' when missing. It is then bound by position 0.
        If cmptPatientTherapyInfoSelect1.IDbCommand.Parameters.Count = 0 Then
            cmptPatientTherapyInfoSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        cmptPatientTherapyInfoSelect1.SetParameter(0, longPatientID)
        cmptPatientTherapyInfoSelect1.ErrorMask = cmptPatientTherapyInfoSelect1.ErrorMask Or ErrorMask.RecordNotFound
        ptPatientTherapyInfoSelect1 = cmptPatientTherapyInfoSelect1.FetchData

        ' A NULL count is read as 0.
        If ptPatientTherapyInfoSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptPatientTherapyInfoSelect1.GetInt32(0)
        End If

        ptPatientTherapyInfoSelect1.Close()
        dsDefault.CloseConnection(connptPatientTherapyInfoSelect1)
        Return m_RecordCount
    End Function

    ''' <summary>
    ''' A DataSet of another type is filled through a typed copy that is merged into it.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwPatientTherapyInfoDataAdapter.Fill
        ' A typed set goes straight to the typed overload. Any other set gets a fresh typed set
        ' that is merged into it afterwards. In that branch the result is the row count of the
        ' fresh set, which equals the number of rows read.
        vwPatientTherapyInfoSet = TryCast(dataSet, vwPatientTherapyInfoDataSet)
        If Not vwPatientTherapyInfoSet Is Nothing Then
            Return Fill(vwPatientTherapyInfoSet)
        Else
            vwPatientTherapyInfoSet = New vwPatientTherapyInfoDataSet
            Fill(vwPatientTherapyInfoSet)

            dataSet.Merge(vwPatientTherapyInfoSet)
            Return vwPatientTherapyInfoSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Same split as the untyped Fill. The patient ID comes from the stored fill parameter, so it
    ''' must have been set earlier.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientTherapyInfoDataAdapter.FillPage
        vwPatientTherapyInfoSet = TryCast(dataSet, vwPatientTherapyInfoDataSet)
        If Not vwPatientTherapyInfoSet Is Nothing Then
            Return FillPage(vwPatientTherapyInfoSet, startRow, maxRows)
        Else
            vwPatientTherapyInfoSet = New vwPatientTherapyInfoDataSet
            FillPage(vwPatientTherapyInfoSet, startRow, maxRows)

            dataSet.Merge(vwPatientTherapyInfoSet)
            Return vwPatientTherapyInfoSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Uses the patient ID last stored in fillDataParameters. If no array exists, or its Value is
    ''' Nothing (as GetFillParameters leaves it), ArgumentException is thrown. The value passes
    ''' through ToString and Int64.Parse, so any value whose text is a whole number is accepted.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As vwPatientTherapyInfoDataSet) As Integer Implements IvwPatientTherapyInfoDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not Me.fillDataParameters Is Nothing AndAlso Not Me.fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Int64.Parse(Me.fillDataParameters(0).Value.ToString))
        Else
            Throw New ArgumentException
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Paging version of the overload above, with the same stored-ID rule and the same
    ''' ArgumentException when no ID is stored.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As vwPatientTherapyInfoDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientTherapyInfoDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not Me.fillDataParameters Is Nothing AndAlso Not Me.fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Int64.Parse(Me.fillDataParameters(0).Value.ToString), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

#End Region

#Region "Execute"

    ''' <summary>
    ''' Picks one of three query shapes from startRow and maxRows, binds the patient ID, and copies
    ''' rows into vwPatientTherapyInfoSet until the reader ends or maxRows rows are read.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        If Not daCurrentTransaction Is Nothing Then
            connptPatientTherapyInfoSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientTherapyInfoSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' The filter text is joined unchanged in front of the patient condition. This same string
        ' is reused by every subquery of the paging query.
        m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"

        ' A negative maxRows skips TOP and reads all rows. A startRow of 0 needs only a plain TOP
        ' maxRows on the sorted query.
        If maxRows >= 0 Then
            If startRow = 0 Then

                scmdbuf = "SELECT TOP " & maxRows.ToString & _
"  TM1.[PatientTherapyInfoID], TM1.[PatientID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS]," & _
    " TM1.[PatientTherapyInfoAHI], TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure]," & _
    " TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[MachineID], TM1.[PatientTherapyMachineSerial], TM1.[PatientTherapyEquipmentDueDate]," & _
    " TM1.[HumidifierID], TM1.[PatientTherapyOutcome], TM1.[PatientTherapyReviewingClinician] FROM [ptPatientTherapyInfo] TM1" & _
m_WhereString & "" & orderString & ""
            Else
                ' At this point m_WhereString always begins with " WHERE ", so the comparison with
                ' the empty string fails and sWhereSep becomes " AND ".
                If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                Dim recCount As Integer
                ' This count uses the patient condition and Filter, inside the current
                ' transaction.
                recCount = GetInternalRecordCount(AV8longPat)
                ' Option Strict Off lets the Object returned by IIf go into an Int32. For example,
                ' recCount 25, startRow 20 and maxRows 10 give 25 < 30 but 25 >= 20, so 5 rows. A
                ' recCount of 15 gives 0.
                m_TopRowCount = IIf(recCount >= startRow + maxRows, maxRows, IIf(recCount >= startRow, recCount - startRow, 0))

                ' A page that starts past the last row returns here, with no row query run and no
                ' rows added.
                If m_TopRowCount = 0 Then
                    Exit Sub
                End If

                ' Skips and takes rows without OFFSET. The innermost subquery picks the first
                ' startRow IDs in sort order, the middle one picks the next maxRows IDs not among
                ' them, and the outer query reads those rows sorted again. This depends on the ID
                ' tiebreak in orderString, which gives each ID a single fixed position.
                scmdbuf = "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS]," & _
" TM1.[PatientTherapyInfoAHI], TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure]," & _
" TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[MachineID], TM1.[PatientTherapyMachineSerial], TM1.[PatientTherapyEquipmentDueDate]," & _
" TM1.[HumidifierID], TM1.[PatientTherapyOutcome], TM1.[PatientTherapyReviewingClinician] FROM [ptPatientTherapyInfo] TM1" & _
" WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " & maxRows.ToString & _
" TM1.[PatientTherapyInfoID]  FROM [ptPatientTherapyInfo] TM1" _
& m_WhereString & "" & sWhereSep & "TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " & _
startRow.ToString & " TM1.[PatientTherapyInfoID]  FROM [ptPatientTherapyInfo] TM1" & _
m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            ' With no paging, every row of the patient that passes the filter is read in sort
            ' order.
            scmdbuf = "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientID], TM1.[PatientTherapyInfoDate], TM1.[PatientTherapyInfoESS]," & _
" TM1.[PatientTherapyInfoAHI], TM1.[PatientTherapyBloodPressure], TM1.[PatientTherapyInfoPressure]," & _
" TM1.[PatientTherapyPercentNights], TM1.[PatientTherapyInfoCompliance], TM1.[PatientTherapyInfoProblemLeak], TM1.[PatientTherapyInfoSymptomReport], TM1.[PatientTherapyCPAPSideEffects], TM1.[PatientTherapyTechnicalComment], TM1.[PatientTherapyPrescribedPressure], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[MachineID], TM1.[PatientTherapyMachineSerial], TM1.[PatientTherapyEquipmentDueDate]," & _
" TM1.[HumidifierID], TM1.[PatientTherapyOutcome], TM1.[PatientTherapyReviewingClinician] FROM [ptPatientTherapyInfo] TM1" _
& m_WhereString & "" & orderString & " "
        End If

        cmptPatientTherapyInfoSelect2 = connptPatientTherapyInfoSelect2.GetCommand(scmdbuf, False)
        ' Adds the parameter only if the command does not already carry it, then binds it by
        ' position 0.
        If cmptPatientTherapyInfoSelect2.IDbCommand.Parameters.Count = 0 Then
            cmptPatientTherapyInfoSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        End If
        ' AV8longPat is bound here, not a method argument, so callers must set it before calling
        ' executePrivate.
        cmptPatientTherapyInfoSelect2.SetParameter(0, AV8longPat)
        cmptPatientTherapyInfoSelect2.ErrorMask = cmptPatientTherapyInfoSelect2.ErrorMask Or ErrorMask.RecordNotFound
        ptPatientTherapyInfoSelect2 = cmptPatientTherapyInfoSelect2.FetchData

        Dim rowsRead As Integer
        rowsRead = 0
        ' With a maxRows of -1, rowsRead never equals it, so the loop ends only when the rows run
        ' out. Otherwise it stops after maxRows rows even if the reader holds more.
        While (cmptPatientTherapyInfoSelect2.HasMoreRows) AndAlso (rowsRead <> maxRows)
            ' Indexes 0 to 21 follow the SELECT column list. The flag passed with each read is
            ' what later chooses DBNull.Value for the row.
            m_PatientTherapyInfoID = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect2, 0, m__PatientTherapyInfoIDIsNull)
            m_PatientID = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect2, 1, m__PatientIDIsNull)
            m_PatientTherapyInfoDate = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect2, 2, m__PatientTherapyInfoDateIsNull)
            m_PatientTherapyInfoESS = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect2, 3, m__PatientTherapyInfoESSIsNull)
            m_PatientTherapyInfoAHI = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect2, 4, m__PatientTherapyInfoAHIIsNull)
            m_PatientTherapyBloodPressure = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 5, m__PatientTherapyBloodPressureIsNull)
            m_PatientTherapyInfoPressure = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 6, m__PatientTherapyInfoPressureIsNull)
            m_PatientTherapyPercentNights = dsDefault.Db.GetDecimal(ptPatientTherapyInfoSelect2, 7, m__PatientTherapyPercentNightsIsNull)
            m_PatientTherapyInfoCompliance = dsDefault.Db.GetInt32(ptPatientTherapyInfoSelect2, 8, m__PatientTherapyInfoComplianceIsNull)
            m_PatientTherapyInfoProblemLeak = dsDefault.Db.GetBoolean(ptPatientTherapyInfoSelect2, 9, m__PatientTherapyInfoProblemLeakIsNull)
            m_PatientTherapyInfoSymptomReport = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 10, m__PatientTherapyInfoSymptomReportIsNull)
            m_PatientTherapyCPAPSideEffects = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 11, m__PatientTherapyCPAPSideEffectsIsNull)
            m_PatientTherapyTechnicalComment = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 12, m__PatientTherapyTechnicalCommentIsNull)
            m_PatientTherapyPrescribedPressure = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 13, m__PatientTherapyPrescribedPressureIsNull)
            m_PatientTherapyMask = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 14, m__PatientTherapyMaskIsNull)
            m_PatientTherapyChinstrap = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 15, m__PatientTherapyChinstrapIsNull)
            m_MachineID = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect2, 16, m__MachineIDIsNull)
            m_PatientTherapyMachineSerial = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 17, m__PatientTherapyMachineSerialIsNull)
            m_PatientTherapyEquipmentDueDate = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect2, 18, m__PatientTherapyEquipmentDueDateIsNull)
            m_HumidifierID = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect2, 19, m__HumidifierIDIsNull)
            m_PatientTherapyOutcome = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 20, m__PatientTherapyOutcomeIsNull)
            m_PatientTherapyReviewingClinician = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 21, m__PatientTherapyReviewingClinicianIsNull)

            ' Create the row for the table.
            rowptPatientTherapyInfo = vwPatientTherapyInfoSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow

            ' Populate the row with the proper values.
            rowptPatientTherapyInfo.Item("PatientTherapyInfoID") = IIf(m__PatientTherapyInfoIDIsNull, DBNull.Value, m_PatientTherapyInfoID)
            rowptPatientTherapyInfo.Item("PatientID") = IIf(m__PatientIDIsNull, DBNull.Value, m_PatientID)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoDate") = IIf(m__PatientTherapyInfoDateIsNull, DBNull.Value, m_PatientTherapyInfoDate)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoESS") = IIf(m__PatientTherapyInfoESSIsNull, DBNull.Value, m_PatientTherapyInfoESS)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoAHI") = IIf(m__PatientTherapyInfoAHIIsNull, DBNull.Value, m_PatientTherapyInfoAHI)
            rowptPatientTherapyInfo.Item("PatientTherapyBloodPressure") = IIf(m__PatientTherapyBloodPressureIsNull, DBNull.Value, m_PatientTherapyBloodPressure)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoPressure") = IIf(m__PatientTherapyInfoPressureIsNull, DBNull.Value, m_PatientTherapyInfoPressure)
            rowptPatientTherapyInfo.Item("PatientTherapyPercentNights") = IIf(m__PatientTherapyPercentNightsIsNull, DBNull.Value, m_PatientTherapyPercentNights)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoCompliance") = IIf(m__PatientTherapyInfoComplianceIsNull, DBNull.Value, m_PatientTherapyInfoCompliance)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoProblemLeak") = IIf(m__PatientTherapyInfoProblemLeakIsNull, DBNull.Value, m_PatientTherapyInfoProblemLeak)
            rowptPatientTherapyInfo.Item("PatientTherapyInfoSymptomReport") = IIf(m__PatientTherapyInfoSymptomReportIsNull, DBNull.Value, m_PatientTherapyInfoSymptomReport)
            rowptPatientTherapyInfo.Item("PatientTherapyCPAPSideEffects") = IIf(m__PatientTherapyCPAPSideEffectsIsNull, DBNull.Value, m_PatientTherapyCPAPSideEffects)
            rowptPatientTherapyInfo.Item("PatientTherapyTechnicalComment") = IIf(m__PatientTherapyTechnicalCommentIsNull, DBNull.Value, m_PatientTherapyTechnicalComment)
            rowptPatientTherapyInfo.Item("PatientTherapyPrescribedPressure") = IIf(m__PatientTherapyPrescribedPressureIsNull, DBNull.Value, m_PatientTherapyPrescribedPressure)
            rowptPatientTherapyInfo.Item("PatientTherapyMask") = IIf(m__PatientTherapyMaskIsNull, DBNull.Value, m_PatientTherapyMask)
            rowptPatientTherapyInfo.Item("PatientTherapyChinstrap") = IIf(m__PatientTherapyChinstrapIsNull, DBNull.Value, m_PatientTherapyChinstrap)
            rowptPatientTherapyInfo.Item("MachineID") = IIf(m__MachineIDIsNull, DBNull.Value, m_MachineID)
            rowptPatientTherapyInfo.Item("PatientTherapyMachineSerial") = IIf(m__PatientTherapyMachineSerialIsNull, DBNull.Value, m_PatientTherapyMachineSerial)
            rowptPatientTherapyInfo.Item("PatientTherapyEquipmentDueDate") = IIf(m__PatientTherapyEquipmentDueDateIsNull, DBNull.Value, m_PatientTherapyEquipmentDueDate)
            rowptPatientTherapyInfo.Item("HumidifierID") = IIf(m__HumidifierIDIsNull, DBNull.Value, m_HumidifierID)
            rowptPatientTherapyInfo.Item("PatientTherapyOutcome") = IIf(m__PatientTherapyOutcomeIsNull, DBNull.Value, m_PatientTherapyOutcome)
            rowptPatientTherapyInfo.Item("PatientTherapyReviewingClinician") = IIf(m__PatientTherapyReviewingClinicianIsNull, DBNull.Value, m_PatientTherapyReviewingClinician)
            ' Add the row to the table.
            AddRowPtpatienttherapyinfo()
            ' Increase the number of rows read.
            rowsRead = rowsRead + 1
            ' Read advances to the next record, and a False result ends the loop.
            cmptPatientTherapyInfoSelect2.HasMoreRows = ptPatientTherapyInfoSelect2.Read
        End While
        ' The reader and the connection are closed before dsDefault is disposed.
        ptPatientTherapyInfoSelect2.Close()
        dsDefault.CloseConnection(connptPatientTherapyInfoSelect2)
        Cleanup()
    End Sub

#End Region

#Region "Cleanup"

    ''' <summary>
    ''' Disposes dsDefault. It runs at the end of executePrivate and again in the Finally block of
    ''' Fill, FillPage and GetRecordCount.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

#End Region

#Region "AddRow"

    ''' <summary>
    ''' AcceptChanges marks the new row as Unchanged, so the set does not report loaded rows as
    ''' pending inserts.
    ''' </summary>
    Private Sub AddRowPtpatienttherapyinfo()
        vwPatientTherapyInfoSet.ptPatientTherapyInfo.AddptPatientTherapyInfoRow(rowptPatientTherapyInfo)
        rowptPatientTherapyInfo.AcceptChanges()
    End Sub

#End Region

#Region "SQL Filters"

    ''' <summary>
    ''' The setter rebuilds filterString immediately. The new text applies to the next count or
    ''' fill, and the getter returns the raw text.
    ''' </summary>
    Public Property Filter() As String Implements IvwPatientTherapyInfoDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal value As String)
            filterCondition = value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

#End Region

#Region "Default Sort Criteria"
    ''' <summary>
    ''' The default sort is PatientID ascending. GetOrderString then appends the ID tiebreak.
    ''' </summary>
    Private Sub Init_order_Ptpatienttherapyinfo()
        Order = New ArrayList
        Order.Add(New OrderAttribute(Attribute.PatientID, True))
    End Sub

    ''' <summary>
    ''' Returns the column expression for an enum value. For example, Attribute.MachineID gives
    ''' "TM1.[MachineID]".
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

#End Region

#Region "Initialize and Declare Variables"

    ''' <summary>
    ''' Resets every buffer and flag so that a fill starts from known values, and loads both
    ''' resource managers.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())

        AV8longPat = 0
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__PatientTherapyInfoIDIsNull = False
        m_PatientTherapyInfoID = 0
        m__PatientIDIsNull = False
        m_PatientID = 0
        m__PatientTherapyInfoDateIsNull = False
        m_PatientTherapyInfoDate = Date.MinValue
        m__PatientTherapyInfoESSIsNull = False
        m_PatientTherapyInfoESS = 0
        m__PatientTherapyInfoAHIIsNull = False
        m_PatientTherapyInfoAHI = 0
        m__PatientTherapyBloodPressureIsNull = False
        m_PatientTherapyBloodPressure = ""
        m__PatientTherapyInfoPressureIsNull = False
        m_PatientTherapyInfoPressure = ""
        m__PatientTherapyPercentNightsIsNull = False
        m_PatientTherapyPercentNights = 0
        m__PatientTherapyInfoComplianceIsNull = False
        m_PatientTherapyInfoCompliance = 0
        m__PatientTherapyInfoProblemLeakIsNull = False
        m_PatientTherapyInfoProblemLeak = False
        m__PatientTherapyInfoSymptomReportIsNull = False
        m_PatientTherapyInfoSymptomReport = ""
        m__PatientTherapyCPAPSideEffectsIsNull = False
        m_PatientTherapyCPAPSideEffects = ""
        m__PatientTherapyTechnicalCommentIsNull = False
        m_PatientTherapyTechnicalComment = ""
        m__PatientTherapyPrescribedPressureIsNull = False
        m_PatientTherapyPrescribedPressure = ""
        m__PatientTherapyMaskIsNull = False
        m_PatientTherapyMask = ""
        m__PatientTherapyChinstrapIsNull = False
        m_PatientTherapyChinstrap = ""
        m__MachineIDIsNull = False
        m_MachineID = 0
        m__PatientTherapyMachineSerialIsNull = False
        m_PatientTherapyMachineSerial = ""
        m__PatientTherapyEquipmentDueDateIsNull = False
        m_PatientTherapyEquipmentDueDate = Date.MinValue
        m__HumidifierIDIsNull = False
        m_HumidifierID = 0
        m__PatientTherapyOutcomeIsNull = False
        m_PatientTherapyOutcome = ""
        m__PatientTherapyReviewingClinicianIsNull = False
        m_PatientTherapyReviewingClinician = ""

        ' A transaction is picked up from the thread slot only when none is set. Once assigned
        ' it stays on this adapter for later fills until it completes.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            ' Option Strict Off converts the Object read from the slot without a cast. If the slot
            ' is empty, Transaction stays Nothing and each query opens its own connection.
            Me.Transaction = Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

#End Region

End Class
