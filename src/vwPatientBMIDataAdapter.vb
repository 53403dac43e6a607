' Loads ptPatientBMI rows for one PatientID into a vwPatientBMIDataSet, either all at once or one
' page at a time, and can count the matching rows. Every Fill and FillPage overload ends in the
' typed Fill or FillPage that takes a patient ID. Those reset state, store the ID, rebuild the
' ORDER BY text from Order and call executePrivate. executePrivate builds the SELECT from the
' Filter text, the PatientID condition and the order string, then copies each record into the
' typed table. A page that does not start at the first row first asks GetInternalRecordCount how
' many rows match. Patient ID, filter, order, transaction and command state live in instance
' fields shared by all these calls.
#If Not DEBUG Then
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42353 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42353 ' Function doesn't return a value on all code paths
#End If 
Option Strict On
Option Explicit On
Option Infer On

Imports System.Data.Common
Imports System.Threading

'------------------------------------------------------------------------------
'*** public class vwPatientBMIDataAdapter : Data adapter for the ptPatientBMI table
'------------------------------------------------------------------------------
Public Class vwPatientBMIDataAdapter
    Implements IDataAdapter, IvwPatientBMIDataAdapter


#Region "Parameter fields declaration"

    ''' <summary>
    ''' Typed dataset the current fill writes into; each Fill or FillPage sets it before
    ''' executePrivate runs.
    ''' </summary>
    Private vwPatientBMISet As vwPatientBMIDataSet
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Built on first use with a single element; element 0 holds the patient ID that the typed Fill
    ''' and FillPage without an ID argument read back.
    ''' </summary>
    Private fillDataParameters() As DbParameter
    Private rowptPatientBMI As vwPatientBMIDataSet.ptPatientBMIRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' Patient ID used by executePrivate for both the page query and the row count; Initialize
    ''' resets it to 0, so it has to be assigned after Initialize.
    ''' </summary>
    Private AV8longPat As Long
    ''' <summary>
    ''' Column values of the record being copied; each is paired with an IsNull flag that
    ''' dsDefault.Db sets, and the flag decides whether DBNull goes into the row.
    ''' </summary>
    Private m_PatientBMIID As Long
    Private m_PatientID As Long
    Private m_BMI As Decimal
    ''' <summary>
    ''' Command text, the shared WHERE clause, and the joiner placed between that clause and the
    ''' paging condition.
    ''' </summary>
    Private scmdbuf, m_WhereString, sWhereSep As String
    Private m_PatientBMIDate As Date
    Private m__PatientBMIIDIsNull As Boolean
    Private m__PatientIDIsNull As Boolean
    Private m__BMIIsNull As Boolean
    Private m__PatientBMIDateIsNull As Boolean
    ''' <summary>
    ''' Data store created once in the constructor from the configured connection string;
    ''' connections and parameters for every query come from it.
    ''' </summary>
    Private dsDefault As Deklarit.Data.DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

#End Region

#Region "Cursor ptPatientBMISelect1 variables"

    Private connptPatientBMISelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmptPatientBMISelect1 As Deklarit.Data.ReadOnlyCommand
    Private ptPatientBMISelect1 As System.Data.IDataReader

#End Region

#Region "Cursor ptPatientBMISelect2 variables"

    Private connptPatientBMISelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmptPatientBMISelect2 As Deklarit.Data.ReadOnlyCommand
    Private ptPatientBMISelect2 As System.Data.IDataReader

#End Region

    ''' <summary>
    ''' Column expressions indexed by the Attribute enum value, so the enum numbering 0 to 3 must
    ''' keep this order.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[PatientBMIID]", "TM1.[PatientID]", "TM1.[BMI]", "TM1.[PatientBMIDate]"}

    '''<summary>
    ''' Constructor
    '''</summary>
    Public Sub New()
        ' The default order is PatientBMIID descending, so orderString starts as " ORDER BY
        ' TM1.[PatientBMIID] DESC".
        Me.dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Ptpatientbmi()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' When set, queries run on this transaction's connection; when empty, Initialize falls back to
    ''' the transaction stored in the thread's named data slot.
    ''' </summary>
    Public Property Transaction() As System.Data.IDbTransaction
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
    ''' One ORDER BY entry: the chosen column, its direction, and the column text looked up from
    ''' attributeNames at construction.
    ''' </summary>
    Public Class OrderAttribute

        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub

        ''' <summary>
        ''' Without a direction argument the entry sorts ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub
    End Class

    Public Enum Attribute
        PatientBMIID = 0
        PatientID = 1
        BMI = 2
        PatientBMIDate = 3
    End Enum

    ''' <summary>
    ''' With AscendingOrder True each column keeps its own direction; with False each direction is
    ''' flipped. For a single PatientBMIID entry marked descending, True gives " ORDER BY
    ''' TM1.[PatientBMIID] DESC" and False gives " ORDER BY  TM1.[PatientBMIID]". An empty list
    ''' gives "".
    ''' TM1.[PatientBMIID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim Result As String = ""
        Dim Separador As String = ""
        If (ListOrder.Count > 0) Then Separador = " ORDER BY "
        For Each AttributeOrder As OrderAttribute In ListOrder

            ' An entry is written without DESC when its own direction equals AscendingOrder, so
            ' with AscendingOrder False an ascending entry gets DESC.
            If (AttributeOrder.OrderAttributeAscending = AscendingOrder) Then
                Result &= Separador & " " & AttributeOrder.OrderAttributeString
            Else
                Result &= Separador & " " & AttributeOrder.OrderAttributeString & " DESC"
            End If
            Separador = ", "
        Next
        ' The check is on the text, so a list that already names PatientBMIID in either direction
        ' adds nothing; with an empty list Result stays "" and becomes " ORDER BY
        ' TM1.[PatientBMIID]".
        If Not Result.Contains("TM1.[PatientBMIID]") Then Result = Result & If(Result = "", " ORDER BY ", ", ") & "TM1.[PatientBMIID]"
        Return Result
    End Function

#Region "Custom missing mapping action and schema action"

    '''<summary>
    ''' Return missing mapping action as Passthrough
    '''</summary>
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' The setter ignores its value, so the getter returns Passthrough whatever was
            ' assigned.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property

    '''<summary>
    ''' Return missing schema action as Ignore
    '''</summary>
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' As with the mapping action, assignments are ignored and Ignore is returned.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    '''<summary>
    ''' Return empty collection of table mappings
    '''</summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection is made on each read, so mappings added through it are not
            ' kept.
            Dim mappings As ITableMappingCollection
            mappings = New DataTableMappingCollection
            Return mappings
        End Get
    End Property

    '''<summary>
    ''' Fill schema of simple datatype
    '''</summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' Returns the tables already in dataSet; schemaType is not used and nothing is read from
        ' the database.
        Dim tables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(tables, 0)
        Return tables
    End Function

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' Changes cannot be written back through this adapter: calling Update always throws.
        Throw New InvalidOperationException
    End Function
#End Region

    '''<summary>
    ''' Get fill parameters
    '''</summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' Made with the SqlClient provider factory; the parameter has no value until
        ' SetFillParameters or a caller assigns one.
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory
            factory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim longPatientIDParam As DbParameter
            longPatientIDParam = factory.CreateParameter
            longPatientIDParam.ParameterName = "longPatientID"
            longPatientIDParam.DbType = DbType.Int64
            Me.fillDataParameters = New DbParameter() {longPatientIDParam}
        End If
        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal longPatientID As Long)
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        ' Storing the ID here lets the typed Fill and FillPage without an ID argument reuse the
        ' last patient ID.
        fillDataParameters(0).Value = longPatientID
    End Sub

    '''<summary>
    ''' Generated from procedure
    '''</summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientBMIDataSet, ByVal longPatientID As Long) As Integer Implements IvwPatientBMIDataAdapter.Fill
        ' Counting before and after makes the result the number of rows this call added, not the
        ' table's total.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize clears AV8longPat and the other work fields, so the patient ID is stored only
        ' after it.
        Me.Initialize()
        Me.vwPatientBMISet = dataSet
        SetFillParameters(longPatientID)
        ' Fill by parameters
        Me.AV8longPat = longPatientID
        ' Rebuilt on every fill so changes made to Order after construction take effect.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' maxRows -1 takes the unpaged query, and the read loop's row counter never equals -1,
            ' so every matching row is loaded.
            executePrivate(0, -1)
        Finally
            ' Cleanup runs even when executePrivate throws.
            Me.Cleanup()
        End Try
        ' Returns the number of rows loaded.
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '''<summary>
    ''' Generated from procedure
    '''</summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientBMIDataSet, ByVal longPatientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientBMIDataAdapter.FillPage
        ' For example startRow 20 and maxRows 10 asks for the 21st to 30th rows in the current
        ' order.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.Initialize()
        Me.vwPatientBMISet = dataSet
        SetFillParameters(longPatientID)
        ' Fill by parameters
        Me.AV8longPat = longPatientID
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            executePrivate(startRow, maxRows)
        Finally
            Me.Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' The count matches on PatientID and Filter, inside Transaction when one is set.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal longPatientID As Long) As Integer Implements IvwPatientBMIDataAdapter.GetRecordCount
        Dim result As Integer
        Try
            ' The patient ID is also stored as fill parameter 0, just as Fill does.
            SetFillParameters(longPatientID)
            result = GetInternalRecordCount(longPatientID)
        Finally
            Me.Cleanup()
        End Try
        Return result
    End Function

    Private Function GetInternalRecordCount(ByVal longPatientID As Long) As Integer
        ' With a transaction the count runs on its connection inside it; otherwise dsDefault
        ' supplies a read-only connection.
        If Not (daCurrentTransaction Is Nothing) Then
            connptPatientBMISelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientBMISelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' filterString goes ahead of the PatientID condition; while Filter has never been set it
        ' is Nothing, which concatenates as empty text.
        Dim sWhere As String = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        scmdbuf = "SELECT COUNT(*) FROM [ptPatientBMI] TM1" & sWhere & "  "
        cmptPatientBMISelect1 = connptPatientBMISelect1.GetCommand(scmdbuf, False)
        ' The parameter is added only when the command has none yet; SetParameter then fills index
        ' 0.
        If (cmptPatientBMISelect1.IDbCommand.Parameters.Count = 0) Then cmptPatientBMISelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        cmptPatientBMISelect1.SetParameter(0, longPatientID)
        ' The OR adds allowPartialKey while keeping any flags already on the mask.
        cmptPatientBMISelect1.ErrorMask = cmptPatientBMISelect1.ErrorMask Or Deklarit.Data.ErrorMask.allowPartialKey
        ptPatientBMISelect1 = cmptPatientBMISelect1.FetchData()
        ' The value is read without calling Read, so this relies on FetchData leaving the reader
        ' on the result row; a NULL count is taken as 0.
        If ptPatientBMISelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = ptPatientBMISelect1.GetInt32(0)
        End If
        ptPatientBMISelect1.Close()
        dsDefault.CloseConnection(connptPatientBMISelect1)
        Return m_RecordCount
    End Function

    '''<summary>
    ''' fill with DataSet as argument
    '''</summary>
    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer
        ' A typed set is filled directly; any other DataSet receives a temporary typed set through
        ' Merge, and the result is that temporary set's row count.
        vwPatientBMISet = TryCast(dataSet, vwPatientBMIDataSet)
        If Not (vwPatientBMISet Is Nothing) Then
            Return Fill(vwPatientBMISet)
        Else
            vwPatientBMISet = New vwPatientBMIDataSet
            Fill(vwPatientBMISet)
            dataSet.Merge(vwPatientBMISet)
            Return vwPatientBMISet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Private body behind both IDataAdapter.Fill and IvwPatientBMIDataAdapter.Fill; it forwards to
    ''' the public untyped Fill.
    ''' </summary>
    Private Function IDA_Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwPatientBMIDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function

    '''<summary>
    ''' fill with DataSet as argument
    '''</summary>
    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientBMIDataAdapter.FillPage
        vwPatientBMISet = TryCast(dataSet, vwPatientBMIDataSet)
        If Not (vwPatientBMISet Is Nothing) Then
            Return FillPage(vwPatientBMISet, startRow, maxRows)
        Else
            vwPatientBMISet = New vwPatientBMIDataSet
            FillPage(vwPatientBMISet, startRow, maxRows)
            dataSet.Merge(vwPatientBMISet)
            Return vwPatientBMISet.Tables(0).Rows.Count
        End If
    End Function

    '''<summary>
    ''' Generated from procedure
    '''</summary>
    Public Overridable Function Fill(ByVal dataSet As vwPatientBMIDataSet) As Integer Implements IvwPatientBMIDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' The patient ID comes from fill parameter 0, left there by an earlier Fill, FillPage or
        ' GetRecordCount or set by a caller through GetFillParameters. It is parsed from its text,
        ' and with no parameter or no value an ArgumentException is thrown.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString))
        Else
            Throw New System.ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    '''<summary>
    ''' Generated from procedure
    '''</summary>
    Public Overridable Function FillPage(ByVal dataSet As vwPatientBMIDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientBMIDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Same parameter lookup as the typed Fill, followed by the paged fill.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, Long.Parse(fillDataParameters(0).Value.ToString), startRow, maxRows)
        Else
            Throw New System.ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' A negative maxRows means no limit; maxRows 0 or more with startRow 0 uses SELECT TOP; any
    ''' later start uses nested subqueries.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Int32, ByVal maxRows As Int32)
        If Not (daCurrentTransaction Is Nothing) Then
            connptPatientBMISelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientBMISelect2 = dsDefault.GetReadOnlyConnection()
        End If
        ' Every branch shares this clause, so it always begins with " WHERE ".
        m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        If (maxRows >= 0) Then
            If (startRow = 0) Then
                Me.scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[PatientBMIID], TM1.[PatientID], TM1.[BMI], TM1.[PatientBMIDate] " & _
                "FROM [ptPatientBMI] TM1" & _
                 m_WhereString & "" & _
                orderString & ""
            Else
                ' m_WhereString always holds a WHERE clause at this point, so this picks " AND ".
                If m_WhereString.TrimEnd(CType(" ", Char())) = "".TrimEnd(CType(" ", Char())) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The count decides how many rows the page can hold: with 25 matching rows,
                ' startRow 20 and maxRows 10 give 5, while startRow 30 gives 0 and the method
                ' returns with nothing loaded.
                Dim recordCount As Integer = GetInternalRecordCount(AV8longPat)
                m_TopRowCount = CType(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)), Integer)
                If (m_TopRowCount = 0) Then Return
                ' The innermost query takes the first startRow IDs in order. The middle one takes
                ' the next maxRows IDs not among them. The outer one selects the full rows for
                ' those IDs, sorted again. With startRow 20 and maxRows 10 this is the 21st to
                ' 30th row. The PatientBMIID tiebreaker in orderString keeps all three orderings
                ' the same.
                Me.scmdbuf = "SELECT TM1.[PatientBMIID], TM1.[PatientID], TM1.[BMI], TM1.[PatientBMIDate] FROM [ptPatientBMI] TM1 WHERE " & _
                 "TM1.[PatientBMIID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[PatientBMIID] " & _
                 " FROM [ptPatientBMI] TM1" & m_WhereString & "" & sWhereSep & "TM1.[PatientBMIID] NOT IN " & _
                 "( SELECT TOP " & startRow.ToString() & " TM1.[PatientBMIID] " & _
                 " FROM [ptPatientBMI] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            ' Unpaged case: all matching rows in the current order.
            Me.scmdbuf = "SELECT TM1.[PatientBMIID], TM1.[PatientID], TM1.[BMI], TM1.[PatientBMIDate] " & _
            "FROM [ptPatientBMI] TM1" & _
             m_WhereString & "" & _
            orderString & " "
        End If
        cmptPatientBMISelect2 = connptPatientBMISelect2.GetCommand(scmdbuf, False)
        If (cmptPatientBMISelect2.IDbCommand.Parameters.Count = 0) Then cmptPatientBMISelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
        ' AV8longPat, not a method argument, supplies the patient ID here.
        cmptPatientBMISelect2.SetParameter(0, AV8longPat)
        cmptPatientBMISelect2.ErrorMask = cmptPatientBMISelect2.ErrorMask Or Deklarit.Data.ErrorMask.allowPartialKey
        ptPatientBMISelect2 = cmptPatientBMISelect2.FetchData()
        Dim row As Integer = 0
        ' Columns are read before the first Read call, so FetchData must leave the reader on the
        ' first row with HasMoreRows set; the counter stops the loop at maxRows.
        Do While (cmptPatientBMISelect2.HasMoreRows AndAlso (row <> maxRows))
            m_PatientBMIID = dsDefault.Db.GetInt64(ptPatientBMISelect2, 0, m__PatientBMIIDIsNull)
            m_PatientID = dsDefault.Db.GetInt64(ptPatientBMISelect2, 1, m__PatientIDIsNull)
            m_BMI = dsDefault.Db.GetDecimal(ptPatientBMISelect2, 2, m__BMIIsNull)
            m_PatientBMIDate = dsDefault.Db.GetDateTime(ptPatientBMISelect2, 3, m__PatientBMIDateIsNull)
            ' A new typed row is filled column by column; where the reader set an IsNull flag,
            ' DBNull is written instead of the value.
            Me.rowptPatientBMI = Me.vwPatientBMISet.ptPatientBMI.NewptPatientBMIRow
            Me.rowptPatientBMI("PatientBMIID") = IIf(Me.m__PatientBMIIDIsNull, System.Convert.DBNull, Me.m_PatientBMIID)
            Me.rowptPatientBMI("PatientID") = IIf(Me.m__PatientIDIsNull, System.Convert.DBNull, Me.m_PatientID)
            Me.rowptPatientBMI("BMI") = IIf(Me.m__BMIIsNull, System.Convert.DBNull, Me.m_BMI)
            Me.rowptPatientBMI("PatientBMIDate") = IIf(Me.m__PatientBMIDateIsNull, System.Convert.DBNull, Me.m_PatientBMIDate)
            AddRowPtpatientbmi()
            row = row + 1
            cmptPatientBMISelect2.HasMoreRows = ptPatientBMISelect2.Read()
        Loop
        ptPatientBMISelect2.Close()
        dsDefault.CloseConnection(connptPatientBMISelect2)
        ' Cleanup disposes dsDefault; the calling Fill or FillPage calls it again in its Finally
        ' block.
        Me.Cleanup()
    End Sub

    '''<summary>
    ''' Clean resources
    '''</summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub


    Private Sub AddRowPtpatientbmi()
        vwPatientBMISet.ptPatientBMI.AddptPatientBMIRow(rowptPatientBMI)
        ' AcceptChanges marks the row Unchanged, so loaded rows do not show up as pending inserts.
        rowptPatientBMI.AcceptChanges()
    End Sub

    Public Property Filter() As String Implements IvwPatientBMIDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' The raw condition is kept for the getter; the text from QueryHelper is what every
            ' query inserts before the PatientID condition.
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptpatientbmi()
        Me.Order = New ArrayList
        ' Default order: PatientBMIID descending, highest IDs first.
        Me.Order.Add(New vwPatientBMIDataAdapter.OrderAttribute(Attribute.PatientBMIID, False))
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function

    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
        AV8longPat = 0
        scmdbuf = ""
        m_WhereString = ""
        ' Variable for record count
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__PatientBMIIDIsNull = False
        m_PatientBMIID = 0
        m__PatientIDIsNull = False
        m_PatientID = 0
        m__BMIIsNull = False
        m_BMI = 0
        m__PatientBMIDateIsNull = False
        m_PatientBMIDate = Date.MinValue
        ' When no usable transaction is set, the value in the thread's named slot is taken, which
        ' may itself be Nothing.
        If (Transaction Is Nothing OrElse Transaction.Connection Is Nothing) Then Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
    End Sub
End Class
