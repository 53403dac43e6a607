Option Strict Off
Option Explicit On 

Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.SqlClient
Imports System.Resources
Imports System.Security.Permissions
Imports System.Threading

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Exceptions
Imports Deklarit.Utils

Public Class vwPatientESSDataReader
	Implements IDisposable


	#Region " Class Member Declarations "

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

	' For SELECT statement
	Private scmdbuf As String
	Private m_WhereString As String

	Private m_Disposed As Boolean
	Private m_Closed As Boolean

       'attributeNames contains the names of all the attributes and are ordered according to the enumerator Attribute.
       'The order of elements in this array is important. It is also the same as the order in which the attributes appear in the
       'select statement. 
	Private Shared attributeNames() As String = {"TM1.[PatientESSID]", "TM1.[PatientID]", "TM1.[ESS]", "TM1.[PatientESSDate]"}
		
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmptPatientESSSelect3 As ReadWriteCommand
       Private ptPatientESSSelect3 As IDataReader

	#End Region 'Declarations

	#Region " Public Constructor "

	Public Sub New()
		MyBase.New()
		Init_order_Ptpatientess()
           orderString = GetOrderString(Me.Order, True)
           reverseOrderString = GetOrderString(Me.Order, False)
	End Sub 'constructer


	#End Region 'Constructors

    Private Sub init_reader()
        Initialize()
           ' Order strings are rebuilt on each Open, so changes to Order after construction take
           ' effect.
           orderString = GetOrderString(Me.Order, True)
           reverseOrderString = GetOrderString(Me.Order, False)
		dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
		m_Disposed = False
		' Marked closed until Open sets it open.
		Me.m_Closed = True
	End Sub

    Public Property Transaction() As IDbTransaction
        Get
           Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

   	''' <summary>
   	''' Each Open builds a new data store and connection. The caller must call Close or Dispose
   	''' to release the reader, the connection and the data store.
   	''' </summary>
   	Public Function Open(ByVal longPatientID As Long) As System.Data.IDataReader
		If dsDefault IsNot Nothing Then Me.Dispose()
		init_reader()
		Me.m_Closed = False
		connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

		' filterString is placed as-is in front of the patient condition. It must be empty or
		' end in a connector that joins it to that condition.
		m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
		scmdbuf = "SELECT TM1.[PatientESSID], TM1.[PatientID], TM1.[ESS], TM1.[PatientESSDate] FROM [ptPatientESS] TM1" & m_WhereString & " " & orderString & "  "

		cmptPatientESSSelect3 = connDefault.GetCommand(scmdbuf, False)
		If cmptPatientESSSelect3.IDbCommand.Parameters.Count = 0 Then
			cmptPatientESSSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int64))
		End If

		cmptPatientESSSelect3.SetParameter(0, longPatientID)

		cmptPatientESSSelect3.ErrorMask = cmptPatientESSSelect3.ErrorMask Or ErrorMask.NoRowFound

		' Outside a transaction the configured reader behaviour is used; inside one,
		' CommandBehavior.Default is used.
		ptPatientESSSelect3 = cmptPatientESSSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
		
		Return ptPatientESSSelect3
	End Function


	'Closes the datareader. Can only be called once.

	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		' The flag makes repeated calls do nothing. The nested Finally blocks still close the
		' connection and dispose the data store if closing the reader throws.
		If Me.m_Disposed = False Then
	
			Me.m_Disposed = True

			Try 
				If ptPatientESSSelect3 IsNot Nothing Then ptPatientESSSelect3.Close()
			Finally
				Try 
					If connDefault IsNot Nothing Then connDefault.Close()
				Finally
					Me.Cleanup()
				End Try
			End Try
		End If
	End Sub


	'Closes the datareader. Can only be called once.

	Public Sub Close()
		' Same as Dispose.
		Me.Dispose()
	End Sub


	#Region "Public Properties for filter, sort order and attribute access"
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
	'''</summary>
	''' <param name="ListOrder">The list of order by attributes.</param>
	''' <param name="AscendingOrder">Boolean value which is True if the ORDER BY is in ascending order.</param>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim OrderByAttribute As OrderAttribute
		Dim result As String = ""
		Dim ascend As String = ""
		If ListOrder.Count > 0 Then
			ascend = " ORDER BY "
		End If

		For Each OrderByAttribute In ListOrder
			' With AscendingOrder False every direction is flipped. The default PatientESSID
			' descending becomes ascending.
			If OrderByAttribute.OrderAttributeAscending = AscendingOrder Then
				result &= ascend & " " & OrderByAttribute.OrderAttributeString
			Else
				result &= ascend & " " & OrderByAttribute.OrderAttributeString & " " & "DESC"
			End If
			ascend = ", "
		Next

		Return result
	End Function

	''' <summary>
	''' Filter will return only specified rows.
	''' </summary>
	Public Property Filter() As String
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
		' The default sort is PatientESSID descending.
		Order.Add(New OrderAttribute(Attribute.PatientESSID, False))
	End Sub

	'''<Summary>
	'''Returns the name of the select attribute, given the Attribute as input.
	'''</Summary>
	'''<param name="attribute">The given Attribute</Param>
	Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
		' The enum value is used as the index into attributeNames, so the two must stay in the
		' same order.
		Return attributeNames(attribute)
	End Function

	#End Region 'Public properties for filter, sort order and attribute access

	Protected Sub Cleanup()
		If dsDefault IsNot Nothing Then dsDefault.Dispose()
	End Sub


    Private Sub Initialize()
		Me.m_Disposed = False
		Me.m_Closed = False
		scmdbuf = ""
		m_WhereString = ""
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

	'Enumerated Type for identifying an attribute. The attribute order is the same as the order of columns
	'in the returned row.
	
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
End Class 'vwPatientESSDataReader
