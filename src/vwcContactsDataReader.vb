Imports System
Imports System.Data.SqlTypes
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections
Imports System.Threading
Imports Deklarit.Data

' <summary>This class fetches records associated with a vwcContacts object.
' It fetches these rows from the database, but does not populate an actual
' business type. Instead, it returns an IDataReader . This class is used
' by a business object to populate sets of business types.</summary>
Public Class vwcContactsDataReader
    Implements IDisposable

    ' The current database transaction, if any
    Private daCurrentTransaction As IDbTransaction
    ' Filter criteria.
    Private filterCondition As String
    ' Filter criteria internal string representation.
    Private filterString As String
    Private filterStringCond As String
    ' Ordering within the selected collection for the main SELECT statement of the DataReader,
    ' and for the (rarely used) SELECT statement which retrieves the rows
    ' immediately before the current row.
    Private orderString As String
    Private reverseOrderString As String


    ' Important implementation notes:
    ' 1. Connections are maintained at the level of the rowset. This is because once
    ' a rowset is active, while remains possible - and even probable - that another
    ' rowset from the same database will be used. Thus we need more than a single,
    ' global connection for the application.


    ' Status set to see if the object has been disposed of.
    Private m_Disposed As Boolean
    ' Status to see if the reader has been closed.
    Private m_Closed As Boolean
    ' Current order list
    Private orderArray As ArrayList

    ' Handles to the connection and commands.
    Private scmdbuf As String
    Private m_WhereString As String

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection

    'Cursor cmxContactsSelect3
    Private cmxContactsSelect3 As Deklarit.Data.ReadWriteCommand
    Private xContactsSelect3 As IDataReader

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

    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        'Initialize local variables
        Me.Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        ' A new data store is created on each Open because Dispose disposes the previous one. This
        ' also lets a closed reader be opened again.
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        connDefault = Nothing
        xContactsSelect3 = Nothing
        m_Disposed = False
        m_Closed = True
    End Sub

    'property Database Transaction
    Public Property Transaction() As IDbTransaction
        Get
            Transaction = daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ' This method opens a reader.
    Public Function Open(ByVal intCompanyID As Int64) As IDataReader
        init_reader()

        m_Closed = False
        ' Passes the transaction, which may be Nothing, so the query can run inside it.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Set up the SELECT for cursor cmxContactsSelect3.
        m_WhereString = " WHERE " & filterString & "  TM1.[CompanyID] = @intCompanyID"
        scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[CompanyID] FROM [xContacts] TM1" & m_WhereString & " " & orderString & "  "
        cmxContactsSelect3 = connDefault.GetCommand(scmdbuf, False)

        If (cmxContactsSelect3.IDbCommand.Parameters.Count() = 0) Then
            cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int64))
        End If
        cmxContactsSelect3.SetParameter(0, intCompanyID)
        cmxContactsSelect3.ErrorMask = cmxContactsSelect3.ErrorMask Or ErrorMask.NoRecordsOK


        ' Execute the query; open the reader.
        xContactsSelect3 = cmxContactsSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        ' The caller reads this reader but must Dispose or Close this object to release the
        ' connection and the data store.
        Return xContactsSelect3

    End Function

    ' This method disposes of a DataReader, releasing the constituent connections.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' m_Disposed makes repeat calls do nothing. It is set before closing, so a failed close is
        ' not retried.
        If Not m_Disposed Then
            m_Disposed = True
            ' Close all readers and release connections.
            Try
                ' The nested Finally blocks close the connection and dispose the data store even
                ' if an earlier step throws.
                If xContactsSelect3 IsNot Nothing Then xContactsSelect3.Close()
            Finally
                Try
                    If connDefault IsNot Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ' This method closes a reader. It is equivalent to disposing of it.
    Public Sub Close()
        Dispose()
    End Sub

    ''' Specifies which orders we are sorting the select by.
    Public Property Order() As ArrayList
        Get
            Order = orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ' function to encode an order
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

        Return cadAux
    End Function

    ''' Allows setting of the filter criteria when calling the fill method.
    Public Property Filter() As String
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
        ' Every selected row has the requested CompanyID, so this default order alone leaves the
        ' order among those rows to the database.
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

    'Release unmanaged resources
    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    'Initialize attribute values
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        If (Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing) Then
            ' With no transaction set, the one in this thread's named data slot is used. If the
            ' slot is empty, it stays Nothing.
            Me.Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub
End Class
