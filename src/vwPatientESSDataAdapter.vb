Option Strict Off
Option Explicit On 

Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.Common
Imports System.Reflection
Imports System.Resources
Imports System.Security.Permissions
Imports System.Threading

Imports Deklarit
Imports Deklarit.Common
Imports Deklarit.Data
Imports Deklarit.Data.QueryFactory
Imports Deklarit.Exceptions
Imports Deklarit.Utils

'''<summary>
''' Data Adapter class can serve as data access object for vwPatientESS.
'''</summary>
''' <pci>
''' <pciMethod name="Fill" type="vwPatientESSDataSet" />
''' <pciMethod name="FillPage" type="vwPatientESSDataSet">
''' 	<pciParameter name="StartRow" type="Int32" startRow="true" />
''' 	<pciParameter name="MaxRows" type="Int32" maxRows="true" />
''' </pciMethod>
''' <pciMethod name="FillBy">
''' 	<pciParameter name="Patient_vwPatientESS" type="System.Int64">
''' 		<pciAttribute name="PatientID"><![CDATA[<BindParameter Name="PatientID"/>]]></pciAttribute>
''' 	</pciParameter>
''' </pciMethod>
''' <pciMethod name="GetRecordCount" type="System.Int32">
''' 	<pciParameter name="Patient_vwPatientESS" type="System.Int64" />
''' </pciMethod>
''' </pci>
Public Class vwPatientESSDataAdapter
    Implements IDataAdapter, IvwPatientESSDataAdapter


#Region " Class Member Declarations "

Private vwPatientESSSet As vwPatientESSDataSet

Private daCurrentTransaction As IDbTransaction

'The filter condition without any attributes.
Private filterCondition As String

'The string used for the dynamic WHERE clauses in the SELECT queries.
Private filterString As String

Private filterStringCond As String

'The string used for the dynamic ORDER BY clauses.
 Private orderString As String

'The ORDER BY clause that sorts in descending order.
 Private reverseOrderString As String

'The list of the order attributes. Each element is of Type OrderAttribute.
    Private orderArray As ArrayList

    'attributeNames contains the names of all the attributes and are ordered according to the enumerator Attribute.
'The order of elements in this array is important. It is also the same as the order in which the attributes appear in the
'select statement. 
Private Shared attributeNames() As String = {"TM1.[PatientESSID]", "TM1.[PatientID]", "TM1.[ESS]", "TM1.[PatientESSDate]"}

Private fillDataParameters() As DbParameter
Private rowptPatientESS As vwPatientESSDataSet.ptPatientESSRow

Private m_RecordCount As Integer
Private m_TopRowCount As Integer
Private AV8longPat As Long

Private m_PatientESSID As Long
Private m_PatientID As Long
Private m_ESS As Decimal
Private scmdbuf As String

Private m_WhereString As String

Private sWhereSep As String

Private m_PatientESSDate As DateTime
Private m__PatientESSIDIsNull As Boolean
Private m__PatientIDIsNull As Boolean
Private m__ESSIsNull As Boolean
Private m__PatientESSDateIsNull As Boolean

Private dsDefault As DataStore
Private resourceManager As System.Resources.ResourceManager
Private resourceManagerTables As System.Resources.ResourceManager

Private connptPatientESSSelect1 As ReadOnlyConnection
Private cmptPatientESSSelect1 As ReadOnlyCommand
Private ptPatientESSSelect1 As IDataReader

Private connptPatientESSSelect2 As ReadOnlyConnection
Private cmptPatientESSSelect2 As ReadOnlyCommand
Private ptPatientESSSelect2 As IDataReader


#End Region 'Declarations

#Region " Public Constructor "


Public Sub New()
MyBase.New()
dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
Init_order_Ptpatientess()
' Both clauses are built here so a fetch works with the default order; the Fill
' methods rebuild them, so changes made to Order later take effect on the next fill.
orderString = GetOrderString(Me.Order, True)
reverseOrderString = GetOrderString(Me.Order, False)
End Sub 'constructer

#End Region 'Constructors


	''' <summary>
''' Gets or sets the current transaction.
''' </summary>
Public Property Transaction() As IDbTransaction
Get
Return daCurrentTransaction
End Get
Set(ByVal Value As IDbTransaction)
daCurrentTransaction = Value
End Set
End Property

''' <summary>
''' Gets or sets the order by attributes.
''' </summary>
Public Property Order() As ArrayList
Get
Return orderArray
End Get
Set(ByVal Value As ArrayList)
orderArray = Value
End Set
End Property

'''<summary>
'''Returns the ORDER BY clause for the given list of order by attributes.
''' The order by attributes is given by Attribute enumerator.
''' TM1.[PatientESSID] ends the clause when the list lacks it, so no two rows tie.
'''</summary>
''' <param name="ListOrder">The list of order by attributes.</param>
''' <param name="AscendingOrder">Boolean value which is True if the ORDER BY is in ascending order.</param>
Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
Dim OrderByAttribute As OrderAttribute
Dim result As String = ""
Dim ascend As String = ""
' An empty order list gives an empty string, so the query has no ORDER BY.
If ListOrder.Count > 0 Then
ascend = " ORDER BY "
End If

For Each OrderByAttribute In ListOrder
' With AscendingOrder False every direction is flipped. For the default order,
' PatientESSID descending, True gives " ORDER BY  TM1.[PatientESSID] DESC" and
' False gives " ORDER BY  TM1.[PatientESSID]".
If OrderByAttribute.OrderAttributeAscending = AscendingOrder Then
	result &= ascend & " " & OrderByAttribute.OrderAttributeString
Else
	result &= ascend & " " & OrderByAttribute.OrderAttributeString & " " & "DESC"
End If
' Attributes after the first are joined with commas.
ascend = ", "
Next

If Not result.Contains("TM1.[PatientESSID]") Then result = result & If(result = "", " ORDER BY ", ", ") & "TM1.[PatientESSID]"
Return result
End Function

#Region " IDataAdapter Implementation "

#Region "IDataAdapter properties"

Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
Get
' Fixed value; the setter ignores what is assigned.
Return MissingMappingAction.Passthrough
End Get
Set(ByVal Value As MissingMappingAction)
' do nothing
End Set
End Property

Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
Get
' Fixed value; the setter ignores what is assigned.
Return MissingSchemaAction.Ignore
End Get
Set(ByVal Value As MissingSchemaAction)
' do nothing
End Set
End Property

Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
Get
' A new empty collection is returned on each call, so mappings added to it are not
' kept.
Return New DataTableMappingCollection
End Get
End Property

''' <summary>
''' Returns the tables the dataset already has, without querying. schemaType is ignored.
''' </summary>
Public Overloads Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
Dim dataTables(dataSet.Tables.Count - 1) As DataTable
dataSet.Tables.CopyTo(dataTables, 0)
Return dataTables
End Function

Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
' This adapter only reads; Update always throws.
Throw New InvalidOperationException
End Function

Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
' Created once, on first use, as the single Int64 parameter named longPatientID. It is
' reused by every later call.
If fillDataParameters Is Nothing Then
Dim fact As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
Dim param As DbParameter
param = fact.CreateParameter
param.ParameterName = "longPatientID"
param.DbType = DbType.Int64
fillDataParameters = New DbParameter() {param}

End If
Return fillDataParameters
End Function
Private Sub SetFillParameters(ByVal longPatientID As Long)
' setup Fill parameters
If fillDataParameters Is Nothing Then
GetFillParameters()
End If
fillDataParameters(0).Value = longPatientID
End Sub

#End Region 'IDataAdapter properties

#Region "Fill datasets by adhoc queries"

'1. Fill
Overridable Overloads Function Fill(ByVal dataSet As vwPatientESSDataSet, ByVal longPatientID As Long) As Integer Implements IvwPatientESSDataAdapter.Fill
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
Initialize()
Me.vwPatientESSSet = dataSet
SetFillParameters(longPatientID)
' This is the value bound to @longPatientID in executePrivate. It is set after
' Initialize because Initialize resets it to 0.
AV8longPat = longPatientID
orderString = GetOrderString(Me.order, True)
reverseOrderString = GetOrderString(Me.order, False)
Try
Me.executePrivate(0, -1)
Finally
Me.Cleanup()
End Try
' Returns the number of rows added.
Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function 

'2. FillPage
Overridable Overloads Function FillPage(ByVal dataSet As vwPatientESSDataSet, ByVal longPatientID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientESSDataAdapter.FillPage
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
Initialize()
Me.vwPatientESSSet = dataSet
SetFillParameters(longPatientID)
AV8longPat = longPatientID
orderString = GetOrderString(Me.order, True)
reverseOrderString = GetOrderString(Me.order, False)
Try
Me.executePrivate(startRow, MaxRows)
Finally
Cleanup()
End Try
Return dataSet.Tables(0).Rows.Count - rowsBefore
End Function

#End Region 'Fill datasets by adhoc queries

 #Region " GetRecordCount "

''' <summary>
''' Cannot be used in conjunction with the Filter property
''' </summary>
Overridable Overloads Function GetRecordCount(ByVal longPatientID As Long) As Integer Implements IvwPatientESSDataAdapter.GetRecordCount
Try
Me.SetFillParameters(longPatientID)
Return Me.GetInternalRecordCount(longPatientID)
Finally
Me.Cleanup()
End Try
End Function


Private Function GetInternalRecordCount(ByVal longPatientID As Long) As Integer
If daCurrentTransaction Is Nothing Then
connptPatientESSSelect1 = dsDefault.GetReadOnlyConnection()
Else
connptPatientESSSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
End If

Dim attributeWhereString As String

' The count applies the patient condition and the Filter string.
attributeWhereString = " WHERE " + filterString + "  TM1.[PatientID] = @longPatientID"
scmdbuf = "SELECT COUNT(*) FROM [ptPatientESS] TM1" + attributeWhereString + "  " 

cmptPatientESSSelect1 = connptPatientESSSelect1.GetCommand(scmdbuf, False)
' The parameter is added only when the command has none, so a command that already
' carries it does not get a second one.
If cmptPatientESSSelect1.IDbCommand.Parameters.Count = 0 Then
cmptPatientESSSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
End If


cmptPatientESSSelect1.SetParameter(0, longPatientID)

cmptPatientESSSelect1.ErrorMask = cmptPatientESSSelect1.ErrorMask Or ErrorMask.NoRowFound

ptPatientESSSelect1 = cmptPatientESSSelect1.FetchData()

If ptPatientESSSelect1.IsDBNull(0) Then
m_RecordCount = 0
Else
m_RecordCount = ptPatientESSSelect1.GetInt32(0)
End If

ptPatientESSSelect1.Close()
dsDefault.CloseConnection(connptPatientESSSelect1)
Return m_RecordCount
End Function

 #End Region 'GetRecordCount

#Region " IDataAdapter fill methods "

    Overridable Overloads Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwPatientESSDataAdapter.Fill
vwPatientESSSet = TryCast(dataSet, vwPatientESSDataSet)
If Not vwPatientESSSet Is Nothing Then
' The field is typed vwPatientESSDataSet, so this call goes to the typed overload.
' TryCast narrows the DataSet to that type, or gives Nothing for a plain DataSet.
Return Fill(vwPatientESSSet)
Else
vwPatientESSSet = New DeKlaritPatientTracking.vwPatientESSDataSet
Fill(vwPatientESSSet)
dataSet.Merge(vwPatientESSSet)
Return vwPatientESSSet.Tables(0).Rows.Count
End If
End Function 

Overridable Overloads Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientESSDataAdapter.FillPage
vwPatientESSSet = TryCast(dataSet, vwPatientESSDataSet)
If Not vwPatientESSSet Is Nothing Then
Return FillPage(vwPatientESSSet, startRow, maxRows)
Else
vwPatientESSSet = New DeKlaritPatientTracking.vwPatientESSDataSet
FillPage(vwPatientESSSet, startRow, maxRows)
dataSet.Merge(vwPatientESSSet)
Return vwPatientESSSet.Tables(0).Rows.Count
End If
End Function 

Overridable Overloads Function Fill(ByVal dataSet As vwPatientESSDataSet) As Integer Implements IvwPatientESSDataAdapter.Fill
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
' Reuses the patient ID held in the fill parameters. If those parameters were
' never created, ArgumentException is thrown.
Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))

Else
Throw New ArgumentException()
End If
Return dataSet.Tables(0).Rows.Count - rowsBefore

End Function 

Overridable Overloads Function FillPage(ByVal dataSet As vwPatientESSDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwPatientESSDataAdapter.FillPage
Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
FillPage(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()), startRow, maxRows)

Else
Throw New ArgumentException()
End If
Return dataSet.Tables(0).Rows.Count - rowsBefore

End Function 

    #End Region 'IDataAdapter fill methods

#End Region

#Region "Data fetch methods "

Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

Dim iRows As Integer 
' TM1 alias is for main table
' TM2 alias is for first joined table
' TMn alias is for nth joined table

' This method executes fetch command(s) and executes PCI internal methods AddRowPtpatientess, Cleanup

If daCurrentTransaction Is Nothing Then
connptPatientESSSelect2 = dsDefault.GetReadOnlyConnection()

Else
' When a transaction is set, the read runs on that transaction's connection and
' inside it.
connptPatientESSSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)

End If

' filterString is placed as-is in front of the patient condition. It must be empty or
' end in a connector that joins it to that condition. The patient ID is always bound
' as a parameter.
m_WhereString = " WHERE " + filterString + "  TM1.[PatientID] = @longPatientID"

' A negative maxRows means no paging; Fill passes -1 to read every row.
If maxRows >= 0 Then
 	If startRow = 0 Then
	  	' For the first page a plain TOP is enough. With maxRows 0 the query returns
	  	' no rows.
	  	scmdbuf = "SELECT TOP " + maxRows.ToString() + "  TM1.[PatientESSID], TM1.[PatientID], TM1.[ESS], TM1.[PatientESSDate] FROM [ptPatientESS] TM1" + m_WhereString + "" + orderString + ""
Else		
  	If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then  
        sWhereSep = " WHERE "
	Else
	  	sWhereSep = " AND "
	End If 
	iRows = GetInternalRecordCount(AV8longPat)
	' Number of rows left on the page. With 25 rows, startRow 20 and maxRows 10
	' the result is 5; with startRow 30 it is 0. The count covers the patient's
	' rows that Filter lets through.
	m_TopRowCount = IIf(iRows >= startRow + maxRows, maxRows, IIf(iRows >= startRow, iRows - startRow, 0))

	If m_TopRowCount = 0 Then
	Return 
	End If
	' Page query. The innermost TOP startRow skips the first startRow IDs in sort
	' order, the middle TOP maxRows takes the next IDs, and the outer query sorts
	' that page again. With startRow 20 and maxRows 10, rows 21 to 30 of the
	' sorted list are returned.
	scmdbuf = "SELECT TM1.[PatientESSID], TM1.[PatientID], TM1.[ESS], TM1.[PatientESSDate] FROM [ptPatientESS] TM1 WHERE TM1.[PatientESSID] IN ( SELECT TOP " + maxRows.ToString() + " TM1.[PatientESSID]  FROM [ptPatientESS] TM1" + m_WhereString + "" + sWhereSep + "TM1.[PatientESSID] NOT IN ( SELECT TOP " + startRow.ToString() + " TM1.[PatientESSID]  FROM [ptPatientESS] TM1" + m_WhereString + "" + orderString + ")" + orderString + ")" + orderString + "" 
End If
Else
 	scmdbuf = "SELECT TM1.[PatientESSID], TM1.[PatientID], TM1.[ESS], TM1.[PatientESSDate] FROM [ptPatientESS] TM1" + m_WhereString + "" + orderString + " " 
End If

cmptPatientESSSelect2= connptPatientESSSelect2.GetCommand(scmdbuf, False)
If cmptPatientESSSelect2.IDbCommand.Parameters.Count = 0 Then
cmptPatientESSSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
End If

cmptPatientESSSelect2.SetParameter(0, AV8longPat)

cmptPatientESSSelect2.ErrorMask = cmptPatientESSSelect2.ErrorMask Or ErrorMask.NoRowFound

ptPatientESSSelect2 = cmptPatientESSSelect2.FetchData()
Dim i As Integer = 0
' This stops after maxRows rows. With -1 the counter never equals maxRows, so every
' row is read.
Do While cmptPatientESSSelect2.HasMoreRows() AndAlso i <> maxRows

m_PatientESSID = dsDefault.Db.GetInt64(ptPatientESSSelect2, 0, m__PatientESSIDIsNull)
m_PatientID = dsDefault.Db.GetInt64(ptPatientESSSelect2, 1, m__PatientIDIsNull)
m_ESS = dsDefault.Db.GetDecimal(ptPatientESSSelect2, 2, m__ESSIsNull)
m_PatientESSDate = dsDefault.Db.GetDateTime(ptPatientESSSelect2, 3, m__PatientESSDateIsNull)

rowptPatientESS = vwPatientESSSet.ptPatientESS.NewptPatientESSRow
' IIf evaluates both branches. The null flags set by the reads above decide
' whether the column gets DBNull or the value.
rowptPatientESS.Item("PatientESSID") = IIf(m__PatientESSIDIsNull, Convert.DbNull, m_PatientESSID)
rowptPatientESS.Item("PatientID") = IIf(m__PatientIDIsNull, Convert.DbNull, m_PatientID)
rowptPatientESS.Item("ESS") = IIf(m__ESSIsNull, Convert.DbNull, m_ESS)
rowptPatientESS.Item("PatientESSDate") = IIf(m__PatientESSDateIsNull, Convert.DbNull, m_PatientESSDate)
Me.AddRowPtpatientess()
i += 1
cmptPatientESSSelect2.HasMoreRows = ptPatientESSSelect2.Read
Loop
ptPatientESSSelect2.Close()

dsDefault.CloseConnection(connptPatientESSSelect2)
Cleanup()

End Sub
#End Region 'Data fetch helper methods

''' <summary>
''' Disposes the data store created in the constructor.
''' </summary>
Protected Sub Cleanup()
dsDefault.Dispose()
End Sub

Private Sub AddRowPtpatientess()

vwPatientESSSet.ptPatientESS.AddptPatientESSRow(rowptPatientESS)
' Loaded rows are accepted so they count as Unchanged, not Added, in the dataset.
rowptPatientESS.AcceptChanges()

End Sub

#Region "Public functions to filter, sort and get an attribute name"

''' <summary>
''' Filter will return only specified rows.
''' </summary>
Public Property Filter() As String Implements IvwPatientESSDataAdapter.Filter
Get
Return filterCondition
End Get
Set(ByVal Value As String)
		filterCondition = Value
		filterString = QueryHelper.AddFilterString(filterCondition)
End Set
End Property


''' <summary>
''' Initializes the OrderArray with order by Attribute
''' </summary>
Private Sub Init_order_Ptpatientess()
Order = New ArrayList
' The default sort is PatientESSID descending. Paging selects rows by PatientESSID, so
' the sort must give each row a stable place across queries.
Order.Add(New OrderAttribute(Attribute.PatientESSID, False))
End Sub


''' <summary>
'''Returns a string to the given attribute enumerator.
'''</Summary>
'''<param name="attribute">The given Attribute.</param>
Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
' The enum value is used as the index into attributeNames, so the two must stay in the
' same order.
Return attributeNames(attribute)
End Function

#End Region 'Public functions to filter, sort and get an attribute name

''' <summary>
''' Initializes the class variables and the transaction
''' </summary>
Private Sub Initialize()
resourceManager = Deklarit.Utils.ResourceManager.Instance
' For table names
resourceManagerTables = New System.Resources.ResourceManager("Tables", [Assembly].GetExecutingAssembly())

AV8longPat=0

scmdbuf=""

m_WhereString = ""
m_RecordCount = 0
sWhereSep = ""
m_TopRowCount = 0			
m__PatientESSIDIsNull = false
m_PatientESSID = 0
m__PatientIDIsNull = false
m_PatientID = 0
m__ESSIsNull = false
m_ESS = 0
m__PatientESSDateIsNull = false
m_PatientESSDate = date.MinValue
  ' Gets the transaction (if any) from data slot and assigns it
  If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
' An explicitly assigned transaction wins; the thread's data slot is used only
' when none is set.
Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
  End If
End Sub


 #Region " OrderAttribute class "

''' <summary>
''' This class holds the information about the Order Attribute.
''' OrderAttributeName denotes the name of the Attribute, OrderAttributeAsscending denotes
''' the sort order and OrderAttributeString denotes the attribute name as used in the Query.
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

Public Sub New(ByVal orderAttributeName As Attribute)
Me.OrderAttributeName = orderAttributeName
Me.OrderAttributeAscending = True
Me.OrderAttributeString = attributeNames(OrderAttributeName)
End Sub
End Class

#End Region 'OrderAttribute class

#Region " Attribute enum "

''' <summary>
''' Used to identify the table attributes to get strings and for sorting.
''' </summary>
Public Enum Attribute
''' <summary>
''' The values are indexes into attributeNames and match the column order of the SELECT.
''' </summary>
PatientESSID = 0
PatientID = 1
ESS = 2
PatientESSDate = 3
End Enum

#End Region 'Attribute enum
End Class 'vwPatientESSDataAdapter
