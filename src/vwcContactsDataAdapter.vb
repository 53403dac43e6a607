Imports System
Imports System.Data.SqlTypes
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Collections
Imports System.Threading
Imports Deklarit.Data

' <summary>The vwcContactsDataAdapter class gets requested rows 
' from the database and fills a vwcContactsDataSet object.</summary>
Public Class vwcContactsDataAdapter
    Implements IDataAdapter
    Implements IvwcContactsDataAdapter

    ' the data set used to populate
    Private vwcContactsSet As vwcContactsDataSet
    ' the current database transaction, if any
    Private daCurrentTransaction As IDbTransaction
    ' Filter criteria.
    Private filterCondition As String
    ' Filter criteria internal string representation.
    Private filterString As String
    Private filterStringCond As String
    ' Ordering within the selected collection for the main SELECT statement of the DataAdapter,
    ' and for the (rarely used) SELECT statement which retrieves the rows
    ' immediately before the current row.
    Private orderString As String
    Private reverseOrderString As String
    ' Current order list
    Private orderArray As ArrayList
    ' The parameters and parameter types for the fill method
    Private fillDataParameters() As DbParameter
    Private rowxContacts As vwcContactsDataSet.xContactsRow
    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer

    ' Local variables
    Private AV8intComp As Long
    Private m_ContactID As Int64
    Private m_CompanyID As Int64
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m__ContactIDIsNull As Boolean
    Private m__ContactFirstNameIsNull As Boolean
    Private m__ContactLastNameIsNull As Boolean
    Private m__CompanyIDIsNull As Boolean
    Private m_ContactFirstName As String
    Private m_ContactLastName As String

    ''' <summary>
    ''' Created once per instance. Every fill and count goes through it, and Cleanup disposes it.
    ''' </summary>
    Private dsDefault As DataStore = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    'Cursor connxContactsSelect1
    Private connxContactsSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmxContactsSelect1 As Deklarit.Data.ReadOnlyCommand
    Private xContactsSelect1 As IDataReader

    'Cursor connxContactsSelect2
    Private connxContactsSelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmxContactsSelect2 As Deklarit.Data.ReadOnlyCommand
    Private xContactsSelect2 As IDataReader

    ' Names of attributes in the select
    Private Shared attributeNames() As String = { _
       "TM1.[CompanyID]", _
       "TM1.[ContactID]", _
       "TM1.[ContactFirstName]", _
       "TM1.[ContactLastName]"}
    Public Sub New()
        Init_order_Xcontacts()
        ' Set up current ORDER strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub


    Public Property Transaction() As IDbTransaction
        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ' properties

    ''' Specifies which orders we are sorting the select by.
    Public Property Order() As ArrayList
        Get
            Order = orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the ORDER BY clause, or returns " ORDER BY TM1.[ContactID]" for an empty list; a Nothing list
    ''' throws NullReferenceException. With AscendingOrder False every direction is flipped, which
    ''' gives the reverse order. Example: CompanyID ascending plus ContactLastName descending gives
    ''' ORDER BY TM1.[CompanyID], TM1.[ContactLastName] DESC for True, and TM1.[CompanyID] DESC,
    ''' TM1.[ContactLastName] for False.
    ''' TM1.[ContactID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim OrderAttr As OrderAttribute
        Dim cadAux As String = ""
        Dim Sep As String = ""

        If (ListOrder.Count > 0) Then
            Sep = " ORDER BY "
        End If

        For Each OrderAttr In ListOrder
          If OrderAttr.OrderAttributeAscending = AscendingOrder Then
            cadAux += Sep & " " & OrderAttr.OrderAttributeString
          Else
            cadAux += Sep & " " & OrderAttr.OrderAttributeString & " DESC"
          End If
          Sep = ", "
        Next

        If Not cadAux.Contains("TM1.[ContactID]") Then cadAux = cadAux & If(cadAux = "", " ORDER BY ", ", ") & "TM1.[ContactID]"
        Return cadAux
    End Function

    Public Property MissingMappingAction() As MissingMappingAction Implements IDataAdapter.MissingMappingAction
        Get
            ' Always Passthrough; the setter discards the value.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As MissingMappingAction)
        End Set
    End Property


    Public Property MissingSchemaAction() As MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
        Get
            ' Always Ignore; the setter discards the value.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
        Get
            ' A new empty collection is returned on every call, so mappings added to it are not
            ' kept.
            Dim OutMap As New DataTableMappingCollection
            Return OutMap
        End Get
    End Property


    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
        Dim t As DataTable() = New DataTable(dataSet.Tables.Count - 1) {}
        dataSet.Tables.CopyTo(t, 0)
        Return t
    End Function

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
        ' This adapter only reads; Update always throws.
        Throw New InvalidOperationException()
    End Function

    ''' <summary> Returns the parameters to the Fill method, used in the 
    ''' Control input.</summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
        ' only set up the parameters if not yet done.
        If fillDataParameters Is Nothing Then
            ' Created once and then reused. GetFactory throws ArgumentException if the SqlClient
            ' provider is not registered.
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim intCompanyIDParam As DbParameter = factory.CreateParameter
            intCompanyIDParam.ParameterName = "intCompanyID"
            intCompanyIDParam.DbType = DbType.Int64
            fillDataParameters = New DbParameter() {intCompanyIDParam}
        End If
        Return fillDataParameters
    End Function

    ''' <summary> Sets the parameters to the Fill method, used in the 
    ''' Control input.</summary>
    Private Sub SetFillParameters(ByVal intCompanyID As Long)
        ' call GetFillParameters() to create the parameters (if not yet
        ' done) set the values.
        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        ' The id stays in the parameter, so the overloads without a company id reuse the last one
        ' given.
        fillDataParameters(0).Value = intCompanyID
    End Sub


    ''' <summary>Fills the dataset with values from the database.
    ''' For each requested attribute, a column of the requested name is added.
    ''' Clients should not use fields added beyond those they have
    ''' specified themselves.</summary>
    Public Overridable Function Fill(ByVal dataSet As vwcContactsDataSet, ByVal intCompanyID As Long) As Integer Implements IvwcContactsDataAdapter.Fill
        ' Initialize
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.Initialize()
        vwcContactsSet = dataSet
        Me.SetFillParameters(intCompanyID)

        ' Initialize resets AV8intComp to 0, so the id must be stored after it. executePrivate and
        ' the paging count read it from here.
        AV8intComp = intCompanyID

        ' Set up current ORDER strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            ' startRow 0 with maxRows -1 selects every row of the company.
            executePrivate(0, -1)
        Finally
            ' Runs even when the query throws.
            Me.Cleanup()
        End Try
        ' Return
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    ''' <summary>Fills a page of the dataset with values from the database.</summary>
    Public Overridable Function FillPage(ByVal dataSet As vwcContactsDataSet, ByVal intCompanyID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwcContactsDataAdapter.FillPage
        ' Initialize
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Me.Initialize()
        vwcContactsSet = dataSet
        Me.SetFillParameters(intCompanyID)

        AV8intComp = intCompanyID

        ' Set up current ORDER strings
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try
            executePrivate(startRow, maxRows)
        Finally
            Me.Cleanup()
        End Try
        ' Return
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount(ByVal intCompanyID As Long) As Integer Implements IvwcContactsDataAdapter.GetRecordCount
        Try
            Me.SetFillParameters(intCompanyID)
            GetRecordCount = GetInternalRecordCount(intCompanyID)
        Finally
            Me.Cleanup()
        End Try
    End Function


    Private Function GetInternalRecordCount(ByVal intCompanyID As Long) As Integer
        'Get the number of records in the cursor
        'cursor connxContactsSelect1

        If Not daCurrentTransaction Is Nothing Then
            connxContactsSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxContactsSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        Dim cadWhereCount As String = " WHERE " & filterString & "  TM1.[CompanyID] = @intCompanyID"
        scmdbuf = "SELECT COUNT(*) FROM [xContacts] TM1" & cadWhereCount & "  "
        cmxContactsSelect1 = connxContactsSelect1.GetCommand(scmdbuf, False)

        ' Adds @intCompanyID only when the command has no parameters, so a command that already
        ' carries it doesn't get a second one.
        If (cmxContactsSelect1.IDbCommand.Parameters.Count() = 0) Then
            cmxContactsSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int64))
        End If
        cmxContactsSelect1.SetParameter(0, intCompanyID)
        cmxContactsSelect1.ErrorMask = cmxContactsSelect1.ErrorMask Or ErrorMask.NoRecordsOK

        xContactsSelect1 = cmxContactsSelect1.FetchData

        If xContactsSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xContactsSelect1.GetInt32(0)
        End If

        xContactsSelect1.Close()
        dsDefault.CloseConnection(connxContactsSelect1)
        GetInternalRecordCount = m_RecordCount

    End Function

    ''' <summary>Fills the DataSet with values from the database.</summary>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer
        ' Any other DataSet type is filled through a typed copy that is merged into it.
        vwcContactsSet = TryCast(dataSet, vwcContactsDataSet)
        If (Not vwcContactsSet Is Nothing) Then
            Return Fill(vwcContactsSet)
        Else
            vwcContactsSet = New vwcContactsDataSet
            Fill(vwcContactsSet)
            dataSet.Merge(vwcContactsSet)
            Return vwcContactsSet.Tables(0).Rows.Count
        End If
    End Function

    Private Function IDataAdapterFill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function

    ''' <summary>Fills the DataSet with values from the database.</summary>
    Private Function Ivwc_contactsDataAdapterFill(ByVal dataSet As DataSet) As Integer Implements IvwcContactsDataAdapter.Fill
        Return Me.Fill(dataSet)
    End Function

    ''' <summary>Fills a page of the DataSet with values from the database.</summary>
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwcContactsDataAdapter.FillPage
        vwcContactsSet = TryCast(dataSet, vwcContactsDataSet)
        If (Not vwcContactsSet Is Nothing) Then
            Return FillPage(vwcContactsSet, startRow, maxRows)
        Else
            vwcContactsSet = New vwcContactsDataSet
            FillPage(vwcContactsSet, startRow, maxRows)
            dataSet.Merge(vwcContactsSet)
            Return vwcContactsSet.Tables(0).Rows.Count
        End If
    End Function

    ' <summary>Fills the dataset using the request parameters.</summary>
    Public Overridable Function Fill(ByVal dataSet As vwcContactsDataSet) As Integer Implements IvwcContactsDataAdapter.Fill
        ' Uses the company id from an earlier call; with none set up, it throws ArgumentException.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString))
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ' <summary>Fills a page using the request parameters.</summary>
    Public Overridable Function FillPage(ByVal dataSet As vwcContactsDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwcContactsDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            FillPage(dataSet, Int64.Parse(fillDataParameters(0).Value.ToString), startRow, maxRows)
        Else
            Throw New ArgumentException
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Local variables

        ' cursor connxContactsSelect2
        Dim xContactsSelect2RowCount As Integer
        Dim recordCount As Integer
        'If we are using a DatabaseTransaction, use the same connection:
        If Not daCurrentTransaction Is Nothing Then
            ' Inside a transaction the query runs on that transaction's connection, so it sees the
            ' transaction's own uncommitted changes. SQL Server rejects commands on a connection
            ' with an open local transaction unless they enlist in it.
            connxContactsSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxContactsSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' filterString sits directly before the company test, so it must be empty or end with a
        ' connector. An unset Filter is Nothing, which concatenates as an empty string.
        m_WhereString = " WHERE " & filterString & "  TM1.[CompanyID] = @intCompanyID"
        ' A negative maxRows means no limit, and Fill passes -1. startRow only matters when
        ' maxRows is zero or more.
        If maxRows >= 0 Then
            ' Case where we restrict set size, with options about starting row
            If startRow = 0 Then
                ' Start row is zero, simply return the first maxRows rows 
                scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[ContactID], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[CompanyID] FROM [xContacts] TM1" & m_WhereString & "" & orderString & ""
            Else
                ' Start row is given.
                ' Find the # of records, if our number of records does not extend past
                ' this table's end, create a recordset with zero records.
                ' If our number of records extends past the table end, return
                ' the end of the table.
                If m_WhereString.TrimEnd(" ") = "".TrimEnd(" ") Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                ' The count applies the company test and Filter, and uses the same company
                ' id as the main query.
                recordCount = GetInternalRecordCount(AV8intComp)
                ' Rows left for this page. Example: with 25 rows, startRow 20 and maxRows 10 give
                ' 5; 35 rows give 10; 15 rows give 0.
                m_TopRowCount = IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0))
                ' When the start row is at or past the end, nothing is added to the data set.
                If m_TopRowCount = 0 Then
                    Exit Sub
                End If

                ' The innermost query takes the first startRow ContactIDs in orderString order.
                ' The middle one takes the next maxRows IDs after excluding those, and the outer
                ' query re-sorts the rows for those IDs. With startRow 20 and maxRows 10 this
                ' returns the 21st to 30th rows. All three levels must share the same WHERE and
                ' orderString, or the skipped and taken sets won't line up.
                scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[CompanyID] FROM [xContacts] TM1 WHERE " & _
                    "TM1.[ContactID] IN ( SELECT " & _
                    "TOP " & maxRows.ToString() & " TM1.[ContactID] " & _
                    " FROM [xContacts] TM1" & m_WhereString & "" & sWhereSep & "TM1.[ContactID] NOT IN ( SELECT " & _
                    "TOP " & startRow.ToString() & " TM1.[ContactID] " & _
                    " FROM [xContacts] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[CompanyID] FROM [xContacts] TM1" & m_WhereString & "" & orderString & " "
        End If

        cmxContactsSelect2 = connxContactsSelect2.GetCommand(scmdbuf, False)

        If (cmxContactsSelect2.IDbCommand.Parameters.Count() = 0) Then
            cmxContactsSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int64))
        End If
        cmxContactsSelect2.SetParameter(0, AV8intComp)
        cmxContactsSelect2.ErrorMask = cmxContactsSelect2.ErrorMask Or ErrorMask.NoRecordsOK

        xContactsSelect2 = cmxContactsSelect2.FetchData
        xContactsSelect2RowCount = 0
        ' Columns are read before Read is first called, so the first row is the one FetchData left
        ' current. The count check stops at maxRows; with -1 it never matches and every row is
        ' read.
        While cmxContactsSelect2.HasMoreRows AndAlso xContactsSelect2RowCount <> maxRows

            m_ContactID = dsDefault.Db.GetInt64(xContactsSelect2, 0, m__ContactIDIsNull)
            m_ContactFirstName = dsDefault.Db.GetString(xContactsSelect2, 1, m__ContactFirstNameIsNull)
            m_ContactLastName = dsDefault.Db.GetString(xContactsSelect2, 2, m__ContactLastNameIsNull)
            m_CompanyID = dsDefault.Db.GetInt64(xContactsSelect2, 3, m__CompanyIDIsNull)
            rowxContacts = vwcContactsSet.xContacts.NewxContactsRow()
            ' IIf evaluates both branches; the null flag set by the Get call above decides whether
            ' DBNull is stored.
            rowxContacts("ContactID") = IIf(m__ContactIDIsNull, Convert.DBNull, m_ContactID)
            rowxContacts("ContactFirstName") = IIf(m__ContactFirstNameIsNull, Convert.DBNull, m_ContactFirstName)
            rowxContacts("ContactLastName") = IIf(m__ContactLastNameIsNull, Convert.DBNull, m_ContactLastName)
            rowxContacts("CompanyID") = IIf(m__CompanyIDIsNull, Convert.DBNull, m_CompanyID)
            AddRowXcontacts()
            xContactsSelect2RowCount = xContactsSelect2RowCount + 1
            cmxContactsSelect2.HasMoreRows = xContactsSelect2.Read
        End While


        xContactsSelect2.Close()
        dsDefault.CloseConnection(connxContactsSelect2)
        Me.Cleanup()
    End Sub


    'Release unmanaged resources
    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub AddRowXcontacts()
        vwcContactsSet.xContacts.AddxContactsRow(rowxContacts)
        ' AcceptChanges marks loaded rows Unchanged so they don't appear as pending inserts.
        rowxContacts.AcceptChanges()
    End Sub

    ''' Allows setting of the filter criteria when calling the fill method.
    Public Property Filter() As String Implements IvwcContactsDataAdapter.Filter
        Get
            Filter = filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ' Sets the default order to be used by the Fill method if no order
    ' criteria is already set.
    Private Sub Init_order_Xcontacts()
        ' Every selected row has the requested CompanyID. GetOrderString ends the order with
        ' ContactID, so the TOP-based paging keeps one order among those rows.
        Order = New System.Collections.ArrayList
        Order.Add(New OrderAttribute(Attribute.CompanyID, True))
    End Sub

    ' Return the name of an attribute.
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
      ' The enum value is the array index, so attributeNames and Attribute must keep the same
      ' order.
      Return attributeNames(attribute)
    End Function

    ' Define known attributes
    Public Enum Attribute
        CompanyID
        ContactID
        ContactFirstName
        ContactLastName
    End Enum

    'Sets Order By
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    'Initialize attribute values
    Private Sub Initialize()

        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

        AV8intComp = 0
        scmdbuf = ""
        m_WhereString = ""
        m_RecordCount = 0
        sWhereSep = ""
        m_TopRowCount = 0

        m__ContactIDIsNull = False
        m_ContactID = 0

        m__ContactFirstNameIsNull = False
        m_ContactFirstName = ""

        m__ContactLastNameIsNull = False
        m_ContactLastName = ""

        m__CompanyIDIsNull = False
        m_CompanyID = 0

        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            ' With no transaction set, the one in this thread's named data slot is used. If the
            ' slot is empty, it stays Nothing and reads open their own connection.
            Me.Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If

    End Sub

End Class
