' Loads therapy-info rows whose equipment due date is before a given date, joined with machine and
' patient names, into the ptPatientTherapyInfo table of a vwPatientLostEquipmentDataSet; it only
' reads, and Update always throws. A dated Fill or FillPage runs Initialize, stores the date in
' fillDataParameters, stores its time-reset form in AV8dCurren and rebuilds the ORDER BY text from
' Order; it then calls executePrivate, which builds the SQL, reads each row into the field buffers
' and adds a typed row. The overloads that take only a dataset reuse the date stored by an earlier
' dated call and throw ArgumentException when none exists. Paging by start row first runs the
' COUNT(*) query in GetInternalRecordCount. Cleanup disposes the shared DataStore after every
' fill.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Text
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Deklarit.Data
Imports Deklarit.Utils


''' <summary>
''' Implements IDataAdapter for reading only: the mapping and schema members return fixed values,
''' and the real work goes through the typed Fill and FillPage overloads.
''' </summary>
Public Class vwPatientLostEquipmentDataAdapter
    Implements IDataAdapter
    Implements IvwPatientLostEquipmentDataAdapter

    ' Every complex type parameter (such as datasets, dataadapters, etc) has a typed
    ' value, but for primitive value types System.Data.DbParameter objects are used.

    Private vwPatientLostEquipmentSet As vwPatientLostEquipmentDataSet
    ''' <summary>
    ''' When set, both the count query and the row query run on this transaction's connection;
    ''' otherwise each opens a read-only connection from dsDefault.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    ''' <summary>
    ''' Raw text given to Filter; filterString is the form from QueryHelper.AddFilterString that is
    ''' pasted straight after " WHERE " and before the due-date test, with no separator added here.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    ''' <summary>
    ''' Built by GetOrderString(Order, True) and appended to every SELECT, including the inner
    ''' subqueries used for paging.
    ''' </summary>
    Private orderString As String
    Private reverseOrderString As String
    ''' <summary>
    ''' List of OrderAttribute terms; it starts empty from the constructor, so only the
    ''' PatientTherapyInfoID tie-breaker sorts rows.
    ''' </summary>
    Private orderArray As ArrayList
    ''' <summary>
    ''' Single-element array holding the dCurrentDate parameter; its Value lives on between calls
    ''' and is what the dataset-only overloads parse back.
    ''' </summary>
    Private fillDataParameters As DbParameter()
    ''' <summary>
    ''' Row being built inside the read loop, handed to AddRowPtpatienttherapyinfo.
    ''' </summary>
    Private rowptPatientTherapyInfo As vwPatientLostEquipmentDataSet.ptPatientTherapyInfoRow
    ''' <summary>
    ''' Result of the last COUNT(*) query; m_TopRowCount is how many rows the requested page can
    ''' hold.
    ''' </summary>
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    ''' <summary>
    ''' Buffers filled per column by dsDefault.Db getters; each m__...IsNull flag set by the same
    ''' getter decides whether DBNull goes into the row.
    ''' </summary>
    Private m_PatientID As Long
    Private m_MachineID As Long
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private AV8dCurren As Date
    Private m_PatientDOB As Date
    Private m_PatientTherapyInfoDate As Date
    Private m_PatientTherapyEquipmentDueDate As Date
    Private m__PatientIDIsNull As Boolean
    Private m__PatientFirstNameIsNull As Boolean
    Private m__PatientLastNameIsNull As Boolean
    Private m__PatientDOBIsNull As Boolean
    Private m__MachineNameIsNull As Boolean
    Private m__PatientTherapyMaskIsNull As Boolean
    Private m__PatientTherapyChinstrapIsNull As Boolean
    Private m__PatientTherapyInfoDateIsNull As Boolean
    Private m__MachineIDIsNull As Boolean
    Private m__PatientTherapyEquipmentDueDateIsNull As Boolean
    Private m_PatientFirstName As String
    Private m_PatientLastName As String
    Private m_MachineName As String
    Private m_PatientTherapyMask As String
    Private m_PatientTherapyChinstrap As String
    ''' <summary>
    ''' SQL Server DataStore from Configuration.ConnectionString; it supplies connections,
    ''' parameters and typed reads, and Cleanup disposes it.
    ''' </summary>
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    ''' <summary>
    ''' The Select1 connection, command and reader serve the COUNT(*) query; the Select2 trio serves
    ''' the row query.
    ''' </summary>
    Private connptPatientTherapyInfoSelect1 As ReadOnlyConnection
    Private cmptPatientTherapyInfoSelect1 As ReadOnlyCommand
    Private ptPatientTherapyInfoSelect1 As IDataReader
    Private connptPatientTherapyInfoSelect2 As ReadOnlyConnection
    Private cmptPatientTherapyInfoSelect2 As ReadOnlyCommand
    Private ptPatientTherapyInfoSelect2 As IDataReader
    ''' <summary>
    ''' Indexed by the Attribute enum value, so entry order must match the enum's member order.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PatientID]","T3.[PatientFirstName]","T3.[PatientLastName]","T3.[PatientDOB]","T2.[MachineName]","TM1.[PatientTherapyMask]","TM1.[PatientTherapyChinstrap]","TM1.[PatientTherapyInfoDate]"}

    ''' <summary>
    ''' One ORDER BY term; the SQL column text is looked up from attributeNames at construction, so
    ''' a later change to OrderAttributeName leaves OrderAttributeString unchanged.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New (ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            MyBase.New() 
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
        
        ''' <summary>
        ''' Same as the two-argument constructor with ascending order.
        ''' </summary>
        Public Sub New (ByVal orderAttributeName As Attribute)
            MyBase.New() 
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
    End Class

    ''' <summary>
    ''' Each value is an index into attributeNames; PatientTherapyInfoID has no member and is added
    ''' by GetOrderString instead.
    ''' </summary>
    Public Enum Attribute
        PatientID
        PatientFirstName
        PatientLastName
        PatientDOB
        MachineName
        PatientTherapyMask
        PatientTherapyChinstrap
        PatientTherapyInfoDate
    End Enum

    ''' <summary>
    ''' With Order empty, both orderString and reverseOrderString come out as " ORDER BY
    ''' TM1.[PatientTherapyInfoID]", because the tie-breaker is appended to the empty clause.
    ''' </summary>
    Public Sub New ()
        MyBase.New()
        ' The transaction slot name given here is the same one Initialize reads from the current
        ' thread.
        dsDefault=New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Ptpatienttherapyinfo()
        orderString = GetOrderString(Order, true)
        reverseOrderString = GetOrderString(Order, false)
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set
            daCurrentTransaction = value
        End Set
    End Property

    ''' <summary>
    ''' A new list takes effect at the next Fill or FillPage, which rebuild both order strings from
    ''' it.
    ''' </summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get

        Set
            orderArray = value
        End Set
    End Property

    ''' <summary>
    ''' Each attribute keeps its own direction when AscendingOrder is True and flips it when False.
    ''' For last name ascending then birth date descending, True gives " ORDER BY
    ''' T3.[PatientLastName],  T3.[PatientDOB] DESC" and False gives the opposite directions; an
    ''' empty list gives "".
    ''' TM1.[PatientTherapyInfoID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim s As String
        Dim sCommand As String
        Dim sOrderAttrName As OrderAttribute

        sCommand = ""
        ' s is " ORDER BY " only before the first term and ", " after it; for PatientID ascending
        ' with AscendingOrder True the result is " ORDER BY  TM1.[PatientID],
        ' TM1.[PatientTherapyInfoID]".
        s = if (ListOrder.Count > 0, " ORDER BY ", "")
        For Each sOrderAttrName In ListOrder
            if sOrderAttrName.OrderAttributeAscending=AscendingOrder then
                sCommand = sCommand  & s & " " & sOrderAttrName.OrderAttributeString
            Else
                sCommand = sCommand  & s & " " & sOrderAttrName.OrderAttributeString & " DESC"
            End if
            s = ", "
        Next
        ' No attributeNames entry holds this column, so it is appended whenever the list comes
        ' from OrderAttribute terms.
        If Not sCommand.Contains("TM1.[PatientTherapyInfoID]") Then sCommand = sCommand & If(sCommand = "", " ORDER BY ", ", ") & "TM1.[PatientTherapyInfoID]"
        Return sCommand
    End Function

    ''' <summary>
    ''' The getter always returns Passthrough and the setter ignores its value.
    ''' </summary>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Ignore and the setter ignores its value.
    ''' </summary>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' A new empty collection is returned on each call, so mappings added to it are lost.
    ''' </summary>
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            Dim mappings As New DataTableMappingCollection()
            Return mappings
        End Get
    End Property

    ''' <summary>
    ''' Copies the dataset's existing tables into an array without reading the database; schemaType
    ''' is ignored, and a dataset with no tables gives an empty array.
    ''' </summary>
    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim tablas(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(tablas, 0)
        Return tablas
    End Function

        ''' <summary>
        ''' The adapter is read-only, so every Update call throws.
        ''' </summary>
        Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
            Throw New InvalidOperationException()
        End Function

        ''' <summary>
        ''' Built lazily with the SqlClient factory as one Date parameter named dCurrentDate; the
        ''' same array is returned on later calls, so a Value set on it is kept.
        ''' </summary>
        Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
            if fillDataParameters Is Nothing then
                Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
                Dim par1 As DbParameter = factory.CreateParameter()
                par1.ParameterName = "dCurrentDate"
                par1.DbType = DbType.Date
                fillDataParameters = New DbParameter () {par1}
            End If

            return fillDataParameters
        End Function

        Private Sub SetFillParameters(ByVal dCurrentDate As Date)
            ' For every field parameter (scalar type parameters) we add that
            ' parameter to the fillDataParameters array. For the other datatypes (enterprise library
            ' Data Access Block does not specify a dbtype for those types, so we can simple pass them
            ' as arguments.
            if fillDataParameters Is Nothing then
                ' Makes sure element 0 exists before its Value is set.
                GetFillParameters()
            End If
            ' The latest date is stored, and that stored value is what the dataset-only Fill and
            ' FillPage read back.
            fillDataParameters(0).Value=dCurrentDate
        End Sub

        ' strongly typed Fill method. used by stored procs and other DA's
        Public Overridable Function Fill(ByVal dataSet As vwPatientLostEquipmentDataSet, ByVal dCurrentDate As Date) As Integer Implements IvwPatientLostEquipmentDataAdapter.Fill
            ' Counting rows first lets the result be the number added, even when the dataset
            ' already held rows.
            Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
            ' Initialize resets AV8dCurren to MinValue, so it must run before the date is stored
            ' at the next steps or the query would compare against MinValue.
            Initialize()
            vwPatientLostEquipmentSet=dataSet
            SetFillParameters(dCurrentDate)
            ' executePrivate binds AV8dCurren, not dCurrentDate itself.
            AV8dCurren = DateTimeUtil.ResetTime(dCurrentDate)
            orderString = GetOrderString(Order, true)
            reverseOrderString = GetOrderString(Order, false)
            Try
                ' A maxRows of -1 selects the unpaged query and never stops the read loop early.
                executePrivate(0, -1)
            Finally
                ' Runs even when the query throws; executePrivate also calls Cleanup on its normal
                ' path.
                Cleanup()
            End Try
            ' The number of rows loaded.
            Return dataSet.Tables(0).Rows.Count - rowsBefore
        End Function

        ' strongly typed Fill method. used by stored procs and other DA's
        Public Overridable Function FillPage(ByVal dataSet As vwPatientLostEquipmentDataSet, ByVal dCurrentDate As Date, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientLostEquipmentDataAdapter.FillPage
            Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
            Initialize()
            vwPatientLostEquipmentSet=dataSet
            SetFillParameters(dCurrentDate)
            AV8dCurren = DateTimeUtil.ResetTime(dCurrentDate)
            orderString = GetOrderString(Order, true)
            reverseOrderString = GetOrderString(Order, false)
            Try
                ' startRow 0 uses a plain TOP; a larger startRow goes through the count and the
                ' nested NOT IN query.
                executePrivate(startRow, maxRows)
            Finally
                Cleanup()
            End Try
            Return dataSet.Tables(0).Rows.Count - rowsBefore
        End Function

        'this method is used to make a select count(*) statement on the main data reader to get the
        ' amount of rows in the result set before fetching all of them, possibly, only to release them
        ' right away 
        Public Overridable Function GetRecordCount(ByVal dCurrentDate As Date) As Integer Implements IvwPatientLostEquipmentDataAdapter.GetRecordCount
            Try
                ' Initialize is not called here, so the current filterString and transaction are
                ' used as they stand.
                SetFillParameters(dCurrentDate)
                ' The date is passed as given, while the paging path in executePrivate passes the
                ' time-reset AV8dCurren.
                GetRecordCount = GetInternalRecordCount(dCurrentDate)
            Finally
                Cleanup()
            End Try
        End Function

        'method useful during normal fill operations for those adapter having paging enabled.
        Private Function GetInternalRecordCount(ByVal dCurrentDate As Date) As Integer
            ' The same connection choice as executePrivate, so count and rows see the same
            ' transaction.
            If Not daCurrentTransaction Is Nothing Then 
                connptPatientTherapyInfoSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
            Else
                connptPatientTherapyInfoSelect1 = dsDefault.GetReadOnlyConnection()
            End If
            Dim CondGeneric As String
            ' Same WHERE text as the row query, so the count matches the rows that the paging can
            ' select.
            CondGeneric = " WHERE " +  filterString + "  TM1.[PatientTherapyEquipmentDueDate] < @dCurrentDate"
            scmdbuf = "SELECT COUNT(*) FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID])" + CondGeneric + "  "
            cmptPatientTherapyInfoSelect1 = connptPatientTherapyInfoSelect1.GetCommand(scmdbuf, false)
            ' The parameter is added only when the command has none; index 0 is then set.
            if cmptPatientTherapyInfoSelect1.IDbCommand.Parameters.Count=0 Then
                cmptPatientTherapyInfoSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@dCurrentDate",DbType.Date))
            End If
            cmptPatientTherapyInfoSelect1.SetParameterDateObject(0,dCurrentDate)
            cmptPatientTherapyInfoSelect1.ErrorMask = cmptPatientTherapyInfoSelect1.ErrorMask or Deklarit.Data.ErrorMask.NorowFetched
            ptPatientTherapyInfoSelect1 = cmptPatientTherapyInfoSelect1.FetchData()
            ' A DBNull result is treated as a count of 0.
            if ptPatientTherapyInfoSelect1.IsDBNull(0) = true then
                m_RecordCount=0
            Else
                m_RecordCount = ptPatientTherapyInfoSelect1.GetInt32(0)
            End If
            ' The reader and connection are released before returning so executePrivate can open
            ' its own.
            ptPatientTherapyInfoSelect1.Close()
            dsDefault.CloseConnection(connptPatientTherapyInfoSelect1)
            Return m_RecordCount
        End Function
                                      
        ' IDataAdapter method
        Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwPatientLostEquipmentDataAdapter.Fill
            ' A plain DataSet is filled through a temporary typed set and merged; the return is
            ' then the temporary table's full row count.
            vwPatientLostEquipmentSet=TryCast(dataSet, vwPatientLostEquipmentDataSet)
            If vwPatientLostEquipmentSet Is Nothing Then
                vwPatientLostEquipmentSet =  new vwPatientLostEquipmentDataSet()
                Fill(vwPatientLostEquipmentSet)
                dataSet.Merge(vwPatientLostEquipmentSet)
                Return vwPatientLostEquipmentSet.Tables(0).Rows.Count
            Else
                Return Fill(vwPatientLostEquipmentSet)
            End If
        End Function

        ' only fetches a data page
        Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientLostEquipmentDataAdapter.FillPage
            ' Same pattern as Fill(DataSet), with the page limits passed through.
            vwPatientLostEquipmentSet=TryCast(dataSet, vwPatientLostEquipmentDataSet)
            If vwPatientLostEquipmentSet Is Nothing Then
                vwPatientLostEquipmentSet =  new vwPatientLostEquipmentDataSet()
                FillPage(vwPatientLostEquipmentSet, startRow, maxRows)
                dataSet.Merge(vwPatientLostEquipmentSet)
                Return vwPatientLostEquipmentSet.Tables(0).Rows.Count
            Else
                Return FillPage(vwPatientLostEquipmentSet, startRow, maxRows)
            End If
        End Function

        ' strongly typed Fill method. used by objects
        Public Overridable Function Fill(ByVal dataSet As vwPatientLostEquipmentDataSet ) As Integer Implements IvwPatientLostEquipmentDataAdapter.Fill
            Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
            ' Needs the date stored by an earlier dated call; it round-trips through ToString and
            ' Date.Parse. Without one, fillDataParameters or its Value is Nothing and
            ' ArgumentException is thrown.
            If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
                Fill(dataSet, Date.Parse(fillDataParameters(0).Value.ToString()))
            Else
                Throw New ArgumentException()
            End If
            ' The inner dated Fill returns the same difference; it is recomputed here from this
            ' method's own starting count.
            Return dataSet.Tables(0).Rows.Count - rowsBefore
        End Function

        ' strongly typed Fill page method. used by objects
        Public Overridable Function FillPage(ByVal dataSet As vwPatientLostEquipmentDataSet, ByVal startRow as Integer, ByVal maxRows as Integer) As Integer Implements IvwPatientLostEquipmentDataAdapter.FillPage
            Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
            ' Same stored-date rule as the dataset-only Fill: with no earlier dated call,
            ' ArgumentException.
            If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
                FillPage(dataSet, Date.Parse(fillDataParameters(0).Value.ToString), startRow, maxRows)
            Else
                Throw New ArgumentException()
            End If
            Return dataSet.Tables(0).Rows.Count - rowsBefore
        End Function

    ' used for paging during the first select 
    Public Sub executePrivate( ByVal startRow As Integer, ByVal maxRows As Integer)
        If Not daCurrentTransaction Is Nothing Then 
            connptPatientTherapyInfoSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connptPatientTherapyInfoSelect2 = dsDefault.GetReadOnlyConnection()
        End If
        Dim recordCount As Integer
        ' The same WHERE text is reused at every nesting level of the paging query.
        m_WhereString = " WHERE " +  filterString + "  TM1.[PatientTherapyEquipmentDueDate] < @dCurrentDate"
        ' Three shapes: maxRows below 0 reads everything; startRow 0 uses TOP maxRows; otherwise a
        ' nested ID query skips the first startRow rows.
        If maxRows>=0 Then
            If startRow=0 Then
                ' maxRows 0 gives TOP 0, so no rows come back.
                scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[PatientTherapyInfoID], TM1.[PatientID], T3.[PatientFirstName], T3.[PatientLastName], T3.[PatientDOB], T2.[MachineName], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyInfoDate], TM1.[MachineID], TM1.[PatientTherapyEquipmentDueDate] FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID])" + m_WhereString +"" + orderString + ""
            Else
                ' m_WhereString always begins with " WHERE ", so this comparison never matches and
                ' sWhereSep is always " AND ".
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End if
                ' Counts the matching rows with the time-reset date to size the page.
                recordCount = GetInternalRecordCount(AV8dCurren)
                ' With 25 matching rows, startRow 20 and maxRows 10: 25 < 30 but 25 >= 20, so 5
                ' rows; with 15 rows the result is 0.
                m_TopRowCount = CInt(IIf((recordCount>=startRow+maxRows), maxRows, IIf((recordCount>=startRow), recordCount-startRow, 0)))
                ' An empty page returns before any row query runs, so nothing is added to the
                ' dataset.
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' The innermost query takes the first startRow IDs in orderString order, the
                ' middle one the next maxRows IDs not among them, and the outer one loads those
                ' rows sorted again. Startrow 20 with maxRows 10 gives rows 21 to 30. The
                ' PatientTherapyInfoID tie-breaker keeps the inner orderings consistent.
                scmdbuf = "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientID], T3.[PatientFirstName], T3.[PatientLastName], T3.[PatientDOB], T2.[MachineName], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyInfoDate], TM1.[MachineID], TM1.[PatientTherapyEquipmentDueDate] FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID]) WHERE TM1.[PatientTherapyInfoID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientTherapyInfoID]  FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID])" + m_WhereString + "" + sWhereSep + "TM1.[PatientTherapyInfoID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientTherapyInfoID]  FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID])" + m_WhereString + "" +  orderString + ")" +  orderString + ")" +  orderString + ""
            End If
        Else
            ' Unpaged: every row matching the filter and the due date.
            scmdbuf = "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientID], T3.[PatientFirstName], T3.[PatientLastName], T3.[PatientDOB], T2.[MachineName], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyInfoDate], TM1.[MachineID], TM1.[PatientTherapyEquipmentDueDate] FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID])" + m_WhereString + "" + orderString + " "
        End If
        cmptPatientTherapyInfoSelect2 = connptPatientTherapyInfoSelect2.GetCommand(scmdbuf, false)
        if cmptPatientTherapyInfoSelect2.IDbCommand.Parameters.Count=0 Then
            cmptPatientTherapyInfoSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@dCurrentDate",DbType.Date))
        End If
        ' All @dCurrentDate references in the nested query share this one parameter.
        cmptPatientTherapyInfoSelect2.SetParameterDateObject(0,AV8dCurren)
        cmptPatientTherapyInfoSelect2.ErrorMask = cmptPatientTherapyInfoSelect2.ErrorMask or Deklarit.Data.ErrorMask.NorowFetched
        ptPatientTherapyInfoSelect2 = cmptPatientTherapyInfoSelect2.FetchData()
        Dim i As Integer = 0
        ' The loop also stops when i reaches maxRows; with maxRows -1, i starts at 0 and only
        ' grows, so only the end of the rows stops it.
        While cmptPatientTherapyInfoSelect2.HasMoreRows AndAlso Not ((i = maxRows))
            ' Ordinals follow the SELECT list; ordinal 0, PatientTherapyInfoID, is not read into a
            ' buffer.
            m_PatientID = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect2, 1, m__PatientIDIsNull)
            m_PatientFirstName = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 2, m__PatientFirstNameIsNull)
            m_PatientLastName = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 3, m__PatientLastNameIsNull)
            m_PatientDOB = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect2, 4, m__PatientDOBIsNull)
            m_MachineName = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 5, m__MachineNameIsNull)
            m_PatientTherapyMask = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 6, m__PatientTherapyMaskIsNull)
            m_PatientTherapyChinstrap = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 7, m__PatientTherapyChinstrapIsNull)
            m_PatientTherapyInfoDate = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect2, 8, m__PatientTherapyInfoDateIsNull)
            m_MachineID = dsDefault.Db.GetInt64(ptPatientTherapyInfoSelect2, 9, m__MachineIDIsNull)
            m_PatientTherapyEquipmentDueDate = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect2, 10, m__PatientTherapyEquipmentDueDateIsNull)
            m_MachineName = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 5, m__MachineNameIsNull)
            m_PatientFirstName = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 2, m__PatientFirstNameIsNull)
            m_PatientLastName = dsDefault.Db.GetString(ptPatientTherapyInfoSelect2, 3, m__PatientLastNameIsNull)
            m_PatientDOB = dsDefault.Db.GetDateTime(ptPatientTherapyInfoSelect2, 4, m__PatientDOBIsNull)
            ' The row gets eight columns, the same ones listed in attributeNames.
            rowptPatientTherapyInfo = vwPatientLostEquipmentSet.ptPatientTherapyInfo.NewptPatientTherapyInfoRow()
            ' IIf evaluates both branches; the null flag only picks which value is stored.
            rowptPatientTherapyInfo.Item("PatientID") = IIf(m__PatientIDIsNull, DBNull.Value, CType(m_PatientID, Object) )
            rowptPatientTherapyInfo.Item("PatientFirstName") = IIf(m__PatientFirstNameIsNull, DBNull.Value, CType(m_PatientFirstName, Object) )
            rowptPatientTherapyInfo.Item("PatientLastName") = IIf(m__PatientLastNameIsNull, DBNull.Value, CType(m_PatientLastName, Object) )
            rowptPatientTherapyInfo.Item("PatientDOB") = IIf(m__PatientDOBIsNull, DBNull.Value, CType(m_PatientDOB, Object) )
            rowptPatientTherapyInfo.Item("MachineName") = IIf(m__MachineNameIsNull, DBNull.Value, CType(m_MachineName, Object) )
            rowptPatientTherapyInfo.Item("PatientTherapyMask") = IIf(m__PatientTherapyMaskIsNull, DBNull.Value, CType(m_PatientTherapyMask, Object) )
            rowptPatientTherapyInfo.Item("PatientTherapyChinstrap") = IIf(m__PatientTherapyChinstrapIsNull, DBNull.Value, CType(m_PatientTherapyChinstrap, Object) )
            rowptPatientTherapyInfo.Item("PatientTherapyInfoDate") = IIf(m__PatientTherapyInfoDateIsNull, DBNull.Value, CType(m_PatientTherapyInfoDate, Object) )
            ' The row is added and then accepted, so it is in the Unchanged state after the fill.
            AddRowPtpatienttherapyinfo()
            i += 1
            ' HasMoreRows is reset from the reader after each row, which drives the loop
            ' condition.
            cmptPatientTherapyInfoSelect2.HasMoreRows = ptPatientTherapyInfoSelect2.Read
        End While
        ' Reader and connection are released before Cleanup disposes the data store.
        ptPatientTherapyInfoSelect2.Close()
        dsDefault.CloseConnection(connptPatientTherapyInfoSelect2)
        Cleanup()
    End Sub

    ''' <summary>
    ''' Disposes the DataStore shared by the count and row queries; every public fill path reaches
    ''' it.
    ''' </summary>
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowPtpatienttherapyinfo()
        vwPatientLostEquipmentSet.ptPatientTherapyInfo.AddptPatientTherapyInfoRow(rowptPatientTherapyInfo)
        ' After a fill, the new rows show no pending changes.
        rowptPatientTherapyInfo.AcceptChanges()
    End Sub

    Public Property Filter() As String Implements IvwPatientLostEquipmentDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set
            ' The getter returns the raw text, while queries use the derived filterString set
            ' next.
            filterCondition = value
            filterString=Deklarit.Data.QueryHelper.AddFilterString(filterCondition) 
        End Set
    End Property

    Private Sub Init_order_Ptpatienttherapyinfo()
        ' Starts with no sort terms, so only the tie-breaker orders rows.
        Order = new ArrayList()
    End Sub

    Public shared Function GetAttributeName(ByVal attribute As Attribute) As String
        ' Values outside the eight enum members fall outside the array and throw.
        Return attributeNames(attribute)
    End Function

    ''' <summary>
    ''' Resets all per-fill buffers so values from an earlier fill do not carry over.
    ''' </summary>
    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = new System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
        AV8dCurren = DateTime.MinValue
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0
        m__PatientIDIsNull=false
        m_PatientID=0
        m__PatientFirstNameIsNull=false
        m_PatientFirstName=""
        m__PatientLastNameIsNull=false
        m_PatientLastName=""
        m__PatientDOBIsNull=false
        m_PatientDOB=DateTime.MinValue
        m__MachineNameIsNull=false
        m_MachineName=""
        m__PatientTherapyMaskIsNull=false
        m_PatientTherapyMask=""
        m__PatientTherapyChinstrapIsNull=false
        m_PatientTherapyChinstrap=""
        m__PatientTherapyInfoDateIsNull=false
        m_PatientTherapyInfoDate=DateTime.MinValue
        m__MachineIDIsNull=false
        m_MachineID=0
        m__PatientTherapyEquipmentDueDateIsNull=false
        m_PatientTherapyEquipmentDueDate=DateTime.MinValue
        ' With no transaction set, one is taken from the thread's named data slot; it then stays
        ' on the adapter for later fills until it completes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction=Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

End Class
