' Reads the rows of the xAttachment table whose AttachmentID equals a given key, optionally
' narrowed by a caller filter, in two ways. vwAttachmentDataAdapter copies the rows into the
' xAttachment table of a vwAttachmentDataSet. Fill and FillPage reset state in Initialize, store
' the key in the fill parameter and in AV8intAtta, and rebuild the ORDER BY text from Order.
' executePrivate then builds the SELECT, adding a TOP and NOT IN subquery for pages sized by
' GetInternalRecordCount, and adds each row as unchanged. vwAttachmentDataReader builds the same
' SELECT in Open and hands back a live IDataReader, whose reader, connection and DataStore are
' released by Dispose or Close. Both use the transaction stored in a named thread data slot when
' none usable is set.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.ComponentModel
Imports System.Resources
Imports System.Reflection
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' Only reads: Update throws, and the IDataAdapter settings ignore what they are given. Per-call
''' state lives in instance fields (key, SQL text, current row, open connections), so calls on one
''' instance must not overlap.
''' </summary>
Public Class vwAttachmentDataAdapter
    Implements IDataAdapter, IvwAttachmentDataAdapter


#Region " Constructor "

    Public Sub New()
        ' The DataStore is built once here, and Cleanup disposes it at the end of each Fill,
        ' FillPage and GetRecordCount.
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        ' Deklarit constant ORDER BY clause
        Init_order_xAttachment()
        
        ' Deklarit order string method for Fill
        Me.orderString = vwAttachmentDataAdapter.GetOrderString(Me.Order, True)

        ' Deklarit order string method for GetRecordCount
        Me.reverseOrderString = GetOrderString(Me.Order, False)
    End Sub
#End Region





    ''' <summary>
    ''' When set, queries run on this transaction's connection instead of a separate read-only one.
    ''' Initialize replaces it from the thread slot when it is Nothing or has no connection.
    ''' </summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set (Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ' Dynamic orders
    Public Property Order() As Collections.ArrayList
        Get
            ' The list is read again on every Fill and FillPage, so changes take effect on the
            ' next call. Every entry must be an OrderAttribute, or the For Each in GetOrderString
            ' fails its cast.
            Return orderArray
        End Get
        Set (Value As Collections.ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' AscendingOrder selects which entries get no suffix. For [AttachmentID asc, ForeignID desc],
    ''' True gives " ORDER BY  TM1.[AttachmentID],  TM1.[ForeignID] DESC" and False flips both,
    ''' giving "... TM1.[AttachmentID] DESC,  TM1.[ForeignID]". An empty list gives " ORDER BY TM1.[AttachmentID]".
    ''' TM1.[AttachmentID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Overloads Shared Function GetOrderString(ByVal ListOrder As Collections.ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim s As String = ""
        Dim CommaString As String = ""
        ' A non-empty list opens the clause with ORDER BY, and each later entry is joined with a
        ' comma.
        If ListOrder.Count > 0 Then
            CommaString = " ORDER BY "
        End If

        For Each Attrib As OrderAttribute In ListOrder
            If Attrib.OrderAttributeAscending = AscendingOrder Then
                s = s + CommaString + " " + Attrib.OrderAttributeString
            Else
                s = s + CommaString + " " + Attrib.OrderAttributeString + " DESC"
            End If
            CommaString = ", "
        Next
        ' Contains matches the column text anywhere in the clause, so an AttachmentID entry in
        ' either direction suppresses the extra key.
        If Not s.Contains("TM1.[AttachmentID]") Then s = s & If(s = "", " ORDER BY ", ", ") & "TM1.[AttachmentID]"
        Return s
    End Function
#Region " xAttachment table "

    ' IDataAdapter
    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' The setter discards its value, so Passthrough is always reported.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set (Value As MissingMappingAction)
        End Set
    End Property


    ' IDataAdapter
    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' As with MissingMappingAction, the setter discards its value and Ignore is always
            ' reported.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set (Value As MissingSchemaAction)
        End Set
    End Property


    ' IDataAdapter
    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection is returned on every get, and nothing added to it is kept.
            Dim TableMappings1 As New DataTableMappingCollection
            Return TableMappings1
        End Get
    End Property


    ' IDataAdapter
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        ' The array is sized with Count - 1 as its upper bound, so a DataSet with no tables gives
        ' an empty array. The existing tables are returned as they are, and schemaType is not
        ' used.
        Dim list() As DataTable = New DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(list, 0)
        Return list
    End Function


    ' IDataAdapter
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Update
        ' Writing changes back is not supported; every call throws.
        Throw New InvalidOperationException()
    End Function


    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' The one-element parameter array is created once and then reused. A value put on it by a
        ' caller or by SetFillParameters therefore stays until overwritten, and the parameterless
        ' Fill and FillPage overloads read it back.
        If (Not Me.fillDataParameters Is Nothing) Then
        Else
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parametre8 As DbParameter = factory.CreateParameter
            parametre8.ParameterName = "intAttachmentID"
            parametre8.DbType = DbType.Int32
            Me.fillDataParameters = New DbParameter() {parametre8}
        End If

        Return Me.fillDataParameters

    End Function


    Private Sub SetFillParameters(ByVal intAttachmentID As Integer)
        If (Me.fillDataParameters Is Nothing) Then
            Me.GetFillParameters()
        End If
        ' Element 0 is the only parameter. Its value is what Fill(vwAttachmentDataSet) and
        ' FillPage(vwAttachmentDataSet, ...) later parse as the key.
        Me.fillDataParameters(0).Value = intAttachmentID
    End Sub


    ' Fill / FillPage using SearchKey
    Public Overridable Overloads Function Fill(ByVal dataSet As vwAttachmentDataSet, ByVal intAttachmentID As Integer) As Integer Implements IvwAttachmentDataAdapter.Fill
        ' Initialization (if necessary)
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Initialize clears AV8intAtta along with the other per-call fields, so it must run before
        ' the key is stored below. The row count taken just before is subtracted at the end, so
        ' the result is the number of rows this call added, not the table's total.
        Me.Initialize()

        ' Set vwAttachmentSet
        vwAttachmentSet = DataSet

        ' Deklarit parameters
        Me.SetFillParameters(intAttachmentID)

        ' executePrivate reads the key from this field, not from the parameter array.
        AV8intAtta = intAttachmentID
        ' Deklarit order string method for Fill
        Me.orderString = vwAttachmentDataAdapter.GetOrderString(Me.Order, True)

        ' Deklarit order string method for GetRecordCount
        Me.reverseOrderString = GetOrderString(Me.Order, False)
        ' Execute SQL SELECT
        Try
            ' startRow 0 with maxRows -1 takes the unpaged branch in executePrivate and lets its
            ' read loop run to the end. Cleanup runs even if the query throws.
            executePrivate(0, -1)
        Finally
            ' Cleanup
            Me.Cleanup()
        End Try

        ' Deklarit Fill return value
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>
    ''' Skips startRow rows in the current order and adds at most maxRows. For example, startRow 20
    ''' with maxRows 10 adds rows 21 to 30. A negative maxRows reads every matching row and ignores
    ''' startRow, as Fill does.
    ''' </summary>
    Public Overridable Overloads Function FillPage(ByVal dataSet As vwAttachmentDataSet, ByVal intAttachmentID As Integer, startRow As Integer, maxRows As Integer) As Integer Implements IvwAttachmentDataAdapter.FillPage
        ' Initialization (if necessary)
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.Initialize()

        ' Set vwAttachmentSet
        vwAttachmentSet = DataSet

        ' Deklarit parameters
        Me.SetFillParameters(intAttachmentID)

        AV8intAtta = intAttachmentID
        ' Deklarit order string method for Fill
        Me.orderString = vwAttachmentDataAdapter.GetOrderString(Me.Order, True)

        ' Deklarit order string method for GetRecordCount
        Me.reverseOrderString = GetOrderString(Me.Order, False)
        ' Execute SQL SELECT
        Try
            ' Cleanup runs even if executePrivate throws.
            executePrivate(startRow, maxRows)
        Finally
            ' Cleanup
            Me.Cleanup()
        End Try

        ' Deklarit Fill return value
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Setting the fill parameter here also makes intAttachmentID the key for a later parameterless
    ''' Fill or FillPage.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal intAttachmentID As Integer) As Integer Implements IvwAttachmentDataAdapter.GetRecordCount
        Try
            Me.SetFillParameters(intAttachmentID)
            Return GetInternalRecordCount(intAttachmentID)

        Finally
            Me.Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal intAttachmentID As Integer) As Integer
        ' A caller's transaction is joined on its own connection; otherwise the DataStore supplies
        ' a read-only connection.
        If (Not Me.daCurrentTransaction Is Nothing) Then
            connxAttachmentSelect1 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connxAttachmentSelect1 = dsDefault.GetReadOnlyConnection()
        End If

        ' The text produced by the Filter setter goes verbatim before the key test. If Filter was
        ' never set, filterString is Nothing and adds nothing to the concatenation.
        Dim swhereCount As String = " WHERE " + Me.filterString + "  TM1.[AttachmentID] = @intAttachmentID"

        Me.scmdbuf = "SELECT COUNT(*) FROM [xAttachment] TM1" + swhereCount + "  "

        cmxAttachmentSelect1 = connxAttachmentSelect1.GetCommand(scmdbuf, False)

        ' The parameter is added only when the command has none, so a command returned with it
        ' already present does not get a second one. It is then set by position 0.
        If cmxAttachmentSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intAttachmentID", DbType.Int32))
        End If
        cmxAttachmentSelect1.SetParameter(0, intAttachmentID)
        cmxAttachmentSelect1.ErrorMask = cmxAttachmentSelect1.ErrorMask Or ErrorMask.IgnoreRowAlreadyExists
        xAttachmentSelect1 = cmxAttachmentSelect1.FetchData()
        ' A NULL result is counted as 0 rows.
        If xAttachmentSelect1.IsDBNull(0) Then
            Me.m_RecordCount = 0
        Else
            Me.m_RecordCount = xAttachmentSelect1.GetInt32(0)
        End If
        ' This method opens and closes its own connection on each call, which lets executePrivate
        ' call it while its own row-query connection is open.
        xAttachmentSelect1.Close()
        dsDefault.CloseConnection(connxAttachmentSelect1)

        Return m_RecordCount
    End Function


    ''' <summary>
    ''' A DataSet of any other type than vwAttachmentDataSet is filled through a typed copy that
    ''' is merged into it.
    ''' </summary>
    Public Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements IDataAdapter.Fill, IvwAttachmentDataAdapter.Fill
        vwAttachmentSet = TryCast(dataSet, vwAttachmentDataSet)
        If vwAttachmentSet Is Nothing Then
            vwAttachmentSet = New vwAttachmentDataSet()
            ' The typed overload reads the key from the fill parameter, so that parameter must
            ' already hold a value or ArgumentException is thrown.
            Me.Fill(vwAttachmentSet)
            dataSet.Merge(vwAttachmentSet)
            ' The count is of the temporary typed set, not of the rows the merge added to the
            ' caller's DataSet.
            Return vwAttachmentSet.Tables(0).Rows.Count
        End If
        Return Me.Fill(vwAttachmentSet)
    End Function

    Public Overridable Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, startRow As Integer, maxRows As Integer) As Integer Implements IvwAttachmentDataAdapter.FillPage
        vwAttachmentSet = TryCast(dataSet, vwAttachmentDataSet)
        If vwAttachmentSet Is Nothing Then
            vwAttachmentSet = New vwAttachmentDataSet()
            ' vwAttachmentSet is typed here, so this resolves to the typed three-argument FillPage
            ' rather than recursing into this method.
            Me.FillPage(vwAttachmentSet, startRow, maxRows)
            dataSet.Merge(vwAttachmentSet)
            Return vwAttachmentSet.Tables(0).Rows.Count
        End If
        Return Me.FillPage(vwAttachmentSet, startRow, maxRows)
    End Function


    Public Overridable Overloads Function Fill(ByVal dataSet As vwAttachmentDataSet) As Integer Implements IvwAttachmentDataAdapter.Fill
        ' The key is the shared fill parameter's value, set by an earlier keyed Fill, FillPage or
        ' GetRecordCount, or by a caller through GetFillParameters. It passes through ToString and
        ' Int32.Parse, so a non-integer value throws.
        If (Not Me.fillDataParameters Is Nothing AndAlso Not Me.fillDataParameters(0).Value Is Nothing) Then
            Return Me.Fill(dataSet, Int32.Parse(Me.fillDataParameters(0).Value.ToString()))
        End If
        ' With no parameter value there is no key to query by.
        Throw New ArgumentException()
    End Function


    Public Overridable Overloads Function FillPage(ByVal dataSet As vwAttachmentDataSet, startRow As Integer, maxRows As Integer) As Integer Implements IvwAttachmentDataAdapter.FillPage
        ' Same key lookup as the parameterless Fill, then the keyed FillPage does the work.
        If (Not Me.fillDataParameters Is Nothing AndAlso Not Me.fillDataParameters(0).Value Is Nothing) Then
            Return Me.FillPage(dataSet, Int32.Parse(Me.fillDataParameters(0).Value.ToString()), startRow, maxRows)
        End If
        Throw New ArgumentException()
    End Function


    ''' <summary>
    ''' Builds one of three SELECTs over xAttachment and appends each fetched row to
    ''' vwAttachmentSet, which the caller must have set first. A negative maxRows fetches
    ''' everything. A non-negative maxRows with startRow 0 uses a plain TOP. Any other page uses
    ''' nested TOP and NOT IN subqueries.
    ''' </summary>
    Public Sub executePrivate(startRow As Integer, maxRows As Integer)
        ' Deklarit SQL variables
        Dim I As Integer
        Dim Count8 As Integer

        If (Not Me.daCurrentTransaction Is Nothing) Then
            connxAttachmentSelect2 = dsDefault.GetReadOnlyExternalConnection(Me.daCurrentTransaction.Connection, Me.daCurrentTransaction)
        Else
            connxAttachmentSelect2 = dsDefault.GetReadOnlyConnection()
        End If


        ' Deklarit Select command
        Me.m_WhereString = " WHERE " + Me.filterString + "  TM1.[AttachmentID] = @intAttachmentID"

        ' Any maxRows of zero or more pages the result, while the -1 passed by Fill goes straight
        ' to the full ordered query.
        If maxRows >= 0 Then
            If (startRow = 0) Then
                ' Deklarit SQL TOP + ORDER BY first row
                Me.scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentTypeID], TM1.[AttachmentFileName] FROM [xAttachment] TM1" + Me.m_WhereString + "" + Me.orderString + ""
            Else
                ' m_WhereString was just built starting with WHERE, so the comparison is false and
                ' the page subquery joins its NOT IN test with AND.
                If (Me.m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c)) Then
                    Me.sWhereSep = " WHERE "
                Else
                    Me.sWhereSep = " AND "
                End If

                ' The count query opens and closes its own connection, on the same transaction as
                ' connxAttachmentSelect2.
                Count8 = GetInternalRecordCount(AV8intAtta)
                ' Deklarit number of rows to fetch
                Me.m_TopRowCount = CInt(IIf(Count8 >= (startRow + maxRows), maxRows, IIf(Count8 >= startRow, (Count8 - startRow), 0)))

                ' m_TopRowCount is the number of rows the page can hold. With 25 matching rows,
                ' startRow 20 and maxRows 10, it is 25 - 20 = 5. With startRow 30 it is 0, and the
                ' method returns before running the row query.
                If (Me.m_TopRowCount = 0) Then
                    Return
                End If

                ' Deklarit SQL TOP + ORDER BY subset of rows  
                Me.scmdbuf = "SELECT TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentTypeID], TM1.[AttachmentFileName] FROM [xAttachment] TM1" + " WHERE TM1.[AttachmentID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[AttachmentID]  FROM [xAttachment] TM1" + Me.m_WhereString + "" + Me.sWhereSep + "TM1.[AttachmentID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[AttachmentID]  FROM [xAttachment] TM1" + Me.m_WhereString + "" + Me.orderString + ")" + Me.orderString + ")" + Me.orderString + ""

            End If
        Else
            ' Deklarit SQL ORDER BY
            Me.scmdbuf = "SELECT TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentTypeID], TM1.[AttachmentFileName] FROM [xAttachment] TM1" + Me.m_WhereString + "" + Me.orderString + " "
        End If

        ' For a page, the innermost query takes the first startRow keys in orderString order. The
        ' middle query takes the next maxRows keys not among them, and the outer query returns
        ' those rows sorted again. All three use the same orderString, whose AttachmentID
        ' tie-break keeps their orders consistent.
        cmxAttachmentSelect2 = connxAttachmentSelect2.GetCommand(scmdbuf, False)

        ' Deklarit parameters
        If cmxAttachmentSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intAttachmentID", DbType.Int32))
        End If
        ' The key comes from AV8intAtta, stored by Fill or FillPage after Initialize.
        cmxAttachmentSelect2.SetParameter(0, AV8intAtta)
        ' Deklarit execute select
        cmxAttachmentSelect2.ErrorMask = cmxAttachmentSelect2.ErrorMask Or ErrorMask.IgnoreRowAlreadyExists
        xAttachmentSelect2 = cmxAttachmentSelect2.FetchData()
        ' Process all rows
        I = 0
        While (cmxAttachmentSelect2.HasMoreRows AndAlso Not (I = maxRows))
            ' Each Db getter reports NULL through the matching IsNull flag, and the IIf lines
            ' below then store DBNull instead of the getter's value for that column.
            Me.m_AttachmentID = (dsDefault.Db.GetInt64(xAttachmentSelect2, 0, Me.m__AttachmentIDIsNull))
            Me.m_ForeignID = (dsDefault.Db.GetInt16(xAttachmentSelect2, 1, Me.m__ForeignIDIsNull))
            Me.m_AttachmentTypeID = (dsDefault.Db.GetInt64(xAttachmentSelect2, 2, Me.m__AttachmentTypeIDIsNull))
            Me.m_AttachmentFileName = (dsDefault.Db.GetString(xAttachmentSelect2, 3, Me.m__AttachmentFileNameIsNull))

            Me.rowxAttachment = vwAttachmentSet.xAttachment.NewxAttachmentRow()
            Me.rowxAttachment("AttachmentID") = IIf(Me.m__AttachmentIDIsNull, Convert.DBNull, Me.m_AttachmentID)
            Me.rowxAttachment("ForeignID") = IIf(Me.m__ForeignIDIsNull, Convert.DBNull, Me.m_ForeignID)
            Me.rowxAttachment("AttachmentTypeID") = IIf(Me.m__AttachmentTypeIDIsNull, Convert.DBNull, Me.m_AttachmentTypeID)
            Me.rowxAttachment("AttachmentFileName") = IIf(Me.m__AttachmentFileNameIsNull, Convert.DBNull, Me.m_AttachmentFileName)
            ' The row is added to the typed table and marked unchanged there.
            Me.AddRowXattachment()
            I = I + 1
            cmxAttachmentSelect2.HasMoreRows = xAttachmentSelect2.Read()
        End While

        xAttachmentSelect2.Close()
        dsDefault.CloseConnection(connxAttachmentSelect2)

        ' Cleanup runs here on the normal path and again in the caller's Finally block.
        Me.Cleanup()
    End Sub


    Protected Sub Cleanup()
        ' Disposes the DataStore created in the constructor.
        dsDefault.Dispose()
    End Sub


    Private Sub AddRowXattachment()
        ' AcceptChanges leaves each filled row Unchanged, so the table holds no pending inserts
        ' from this load.
        vwAttachmentSet.xAttachment.AddxAttachmentRow(rowxAttachment)
        ' Deklarit Accept
        rowxAttachment.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Member order must match attributeNames, because OrderAttribute looks up its column text by
    ''' the enum's integer value.
    ''' </summary>
    Public Enum Attribute
        AttachmentID
        ForeignID
        AttachmentTypeID
        AttachmentFileName
    End Enum

    ''' <summary>
    ''' One ORDER BY entry. OrderAttributeString is fixed when it is constructed, so later changing
    ''' OrderAttributeName does not change the SQL.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As vwAttachmentDataAdapter.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String


        Public Sub New(ByVal orderAttributeName As vwAttachmentDataAdapter.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub


        ''' <summary>
        ''' With no direction given, the entry sorts ascending.
        ''' </summary>
        Public Sub New(ByVal orderAttributeName As vwAttachmentDataAdapter.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

    End Class
    Public Property Filter() As String Implements IvwAttachmentDataAdapter.Filter
        Get
            Return Me.filterCondition
        End Get
        Set (ByVal Value As String)
            Me.filterCondition = Value
            ' The raw condition is kept for the getter, while the text from
            ' QueryHelper.AddFilterString is what the WHERE clauses insert before the key test.
            Me.filterString = Deklarit.Data.QueryHelper.AddFilterString(Me.filterCondition)
        End Set
    End Property


    Private Sub Init_order_Xattachment()
        ' The default order is AttachmentID ascending; assigning a new list to Order replaces it.
        Me.Order = (New ArrayList())
        Me.Order.Add(New OrderAttribute(Attribute.AttachmentID, True))
    End Sub


    Public Shared Function GetAttributeName(ByVal attribute As vwAttachmentDataAdapter.Attribute) As String
        ' Maps an Attribute value to its column expression by index into attributeNames.
        Return vwAttachmentDataAdapter.attributeNames(attribute)
    End Function


    Private Sub Initialize()
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", Assembly.GetExecutingAssembly())

        ' Every per-call field returns to its default, so nothing read by a previous Fill carries
        ' into this one.
        AV8intAtta = 0
        Me.scmdbuf = ""
        Me.m_WhereString = ""
        Me.m_RecordCount = 0
        Me.sWhereSep = ""
        Me.m_TopRowCount = 0
        Me.m__AttachmentIDIsNull = False
        Me.m_AttachmentID = 0
        Me.m__ForeignIDIsNull = False
        Me.m_ForeignID = 0
        Me.m__AttachmentTypeIDIsNull = False
        Me.m_AttachmentTypeID = 0
        Me.m__AttachmentFileNameIsNull = False
        Me.m_AttachmentFileName = ""

        ' With no usable transaction set, the one stored in the thread's named data slot is taken,
        ' and that may itself be Nothing. A transaction whose Connection is Nothing, as a finished
        ' transaction reports, counts as unusable.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


#End Region



    ''' <summary>
    ''' Column expressions indexed by the Attribute enum, shared by OrderAttribute and
    ''' GetAttributeName.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[AttachmentID]", "TM1.[ForeignID]", "TM1.[AttachmentTypeID]", "TM1.[AttachmentFileName]"}
#Region " Private Members "

    Private vwAttachmentSet As vwAttachmentDataSet
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    ' Deklarit filter Condition
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    Private fillDataParameters() As DbParameter

    ' Deklarit local dataset row
    Private rowxAttachment As vwAttachmentDataSet.xAttachmentRow

    Private m_ForeignID As Int16
    Private AV8intAtta As Integer
    ' Deklarit Count(*)
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer
    Private m_AttachmentID As Long
    Private m_AttachmentTypeID As Long
    ' Deklarit Select string
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    ' Deklarit null property booleans
    Private m__AttachmentIDIsNull As Boolean
    Private m__ForeignIDIsNull As Boolean
    Private m__AttachmentTypeIDIsNull As Boolean
    Private m__AttachmentFileNameIsNull As Boolean
    Private m_AttachmentFileName As String

    ' Deklarit DataStore and pre-declared auto statement connections
    Private dsDefault As DataStore

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    ''' <summary>
    ''' The Select1 objects serve the COUNT query and the Select2 objects the row query, so the
    ''' count can run while the row query's connection is still open.
    ''' </summary>
    Private connxAttachmentSelect1 As ReadOnlyConnection
    Private cmxAttachmentSelect1 As ReadOnlyCommand
    Private xAttachmentSelect1 As IDataReader
    Private connxAttachmentSelect2 As ReadOnlyConnection
    Private cmxAttachmentSelect2 As ReadOnlyCommand
    Private xAttachmentSelect2 As IDataReader


#End Region

End Class


' Datareader


Public Class vwAttachmentDataReader
    Implements IDisposable


#Region " Constructor "
    ''' <summary>
    ''' Only the default order is set up here; the DataStore and connection are created on each Open
    ''' by init_reader.
    ''' </summary>
    Public Sub New()
        ' Deklarit constant ORDER BY clause
        Init_order_Xattachment()

        ' Deklarit order string method for Open
        Me.orderString = vwAttachmentDataReader.GetOrderString(Me.Order, True)

        ' Deklarit order string method for Prepare
        Me.reverseOrderString = vwAttachmentDataReader.GetOrderString(Me.Order, False)
    End Sub

    Private Sub init_reader()
        ' A repeated Open first disposes the previous reader, connection and DataStore. This must
        ' happen before Initialize, which clears m_Disposed.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        
        ' Deklarit order string method for normal cursor
        Me.orderString = vwAttachmentDataReader.GetOrderString(Me.Order, True)

        ' Deklarit order string method for prepared cursor
        Me.reverseOrderString = vwAttachmentDataReader.GetOrderString(Me.Order, False)

        ' A fresh DataStore is built on every Open, replacing the one disposed above.
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        m_Disposed = False
        m_Closed = True
    End Sub
#End Region

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set (Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


#Region " xAttachment select data reader "

    ''' <summary>
    ''' The caller reads from the returned reader while this object keeps it and its connection
    ''' open, and Close or Dispose on this object closes both. Calling Open again closes the reader
    ''' from the earlier call.
    ''' </summary>
    Public Function Open(ByVal intAttachmentID As Integer) As IDataReader
        init_reader()

        m_Closed = False

        ' Unlike the adapter, this uses a read-write connection, joined to daCurrentTransaction
        ' when one is set.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Same WHERE text as the adapter, with the Filter setter's text placed before the key
        ' test.
        Me.m_WhereString = " WHERE " + Me.filterString + "  TM1.[AttachmentID] = @intAttachmentID"

        Me.scmdbuf = "SELECT TM1.[AttachmentID], TM1.[ForeignID], TM1.[AttachmentTypeID], TM1.[AttachmentFileName] FROM [xAttachment] TM1" + Me.m_WhereString + " " + Me.orderString + "  "
        cmxAttachmentSelect3 = connDefault.GetCommand(scmdbuf, False)
        If cmxAttachmentSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxAttachmentSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intAttachmentID", DbType.Int32))
        End If
        cmxAttachmentSelect3.SetParameter(0, intAttachmentID)
        cmxAttachmentSelect3.ErrorMask = cmxAttachmentSelect3.ErrorMask Or ErrorMask.IgnoreRowAlreadyExists
        ' Without a transaction, the configured ReaderCommandBehavior applies; inside one,
        ' CommandBehavior.Default is used.
        xAttachmentSelect3 = cmxAttachmentSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        Return xAttachmentSelect3
    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        ' m_Disposed is set first, so a repeated call does nothing. The nested Finally blocks make
        ' the connection close and Cleanup run even if an earlier step throws.
        If (Not Me.m_Disposed) Then
            Me.m_Disposed = True
            Try
                If Not xAttachmentSelect3 Is Nothing Then xAttachmentSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub


    Public Sub Close()
        ' Close and Dispose do the same work.
        Dispose()

    End Sub


    ' Dynamic orders
    Public Property Order() As Collections.ArrayList
        Get
            Return orderArray
        End Get
        Set (Value As Collections.ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the adapter's version, no AttachmentID tie-break is appended, and an empty list gives
    ''' an empty string, so Open then has no ORDER BY.
    ''' </summary>
    Public Overloads Shared Function GetOrderString(ByVal ListOrder As Collections.ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim s As String = ""
        Dim CommaString As String = ""
        If ListOrder.Count > 0 Then
            CommaString = " ORDER BY "
        End If

        For Each Attrib As OrderAttribute In ListOrder
            If Attrib.OrderAttributeAscending = AscendingOrder Then
                s = s + CommaString + " " + Attrib.OrderAttributeString
            Else
                s = s + CommaString + " " + Attrib.OrderAttributeString + " DESC"
            End If
            CommaString = ", "
        Next
        Return s
    End Function
    Public Property Filter() As String
        Get
            Return Me.filterCondition
        End Get
        Set (ByVal Value As String)
            Me.filterCondition = Value
            Me.filterString = Deklarit.Data.QueryHelper.AddFilterString(Me.filterCondition)
        End Set
    End Property


    Private Sub Init_order_Xattachment()
        Me.Order = (New ArrayList())
        Me.Order.Add(New OrderAttribute(Attribute.AttachmentID, True))
    End Sub


    Public Shared Function GetAttributeName(ByVal attribute As vwAttachmentDataReader.Attribute) As String
        Return vwAttachmentDataReader.attributeNames(attribute)
    End Function


    Protected Sub Cleanup()
        ' dsDefault exists only after the first Open, hence the Nothing check.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub


    ''' <summary>
    ''' Resets the per-open state. init_reader then marks the reader closed, and Open marks it open
    ''' again.
    ''' </summary>
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        Me.scmdbuf = ""
        Me.m_WhereString = ""

        ' Same thread-slot fallback as the adapter: it applies when no transaction is set or the
        ' set one has no connection.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


    ''' <summary>
    ''' Member order must match attributeNames, which OrderAttribute indexes by the enum's value.
    ''' </summary>
    Public Enum Attribute
        AttachmentID
        ForeignID
        AttachmentTypeID
        AttachmentFileName
    End Enum

    ''' <summary>
    ''' One ORDER BY entry for the reader, whose column text is fixed at construction from
    ''' attributeNames.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As vwAttachmentDataReader.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String


        Public Sub New(ByVal orderAttributeName As vwAttachmentDataReader.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub


        Public Sub New(ByVal orderAttributeName As vwAttachmentDataReader.Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

    End Class
#End Region

    ''' <summary>
    ''' Column expressions indexed by this class's Attribute enum.
    ''' </summary>
    Private Shared attributeNames() As String = New String() {"TM1.[AttachmentID]", "TM1.[ForeignID]", "TM1.[AttachmentTypeID]", "TM1.[AttachmentFileName]"}
#Region " Private Members "
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    ' Deklarit filter Condition
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ' Deklarit Select string
    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As ReadWriteConnection
    Private cmxAttachmentSelect3 As ReadWriteCommand
    Private xAttachmentSelect3 As IDataReader


#End Region

End Class
