' Opens a forward-only IDataReader over xDefaults rows whose DefaultKey contains a search key,
' honouring Filter and Order, and releases the reader, its connection and its DataStore when
' disposed. Open first disposes any earlier open state, then init_reader resets fields, recomputes
' the ORDER BY text and creates a fresh DataStore before the SELECT runs on a read-write
' connection tied to Transaction. The returned reader stays owned by this object, so Close or
' Dispose must be called when reading is done, and a later Open replaces it.
Imports System.Data.Common
Imports System.Resources
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwDefaultsDataReader
  Implements IDisposable

#Region "Order Members"

  'For the default, empty array passed to Order Property
  Private orderArray As ArrayList

  'For Ascending filter
  Private orderString As String

  'For Descending filter - used only on SQL server cursor
  Private reverseOrderString As String

  ''' <summary>
  ''' Used as indexes into attributeNames, so the order of the two must match.
  ''' </summary>
  Public Enum Attribute
    DefaultID
    DefaultKey
    DefaultValue
  End Enum

  'must be the same order as ATTRIBUTE enum
  Private Shared attributeNames() As String = {
   "TM1.[DefaultID]", _
   "TM1.[DefaultKey]", _
   "TM1.[DefaultValue]" _
    }
    
  ''' <summary>
  ''' The column text is fixed from the Attribute when the object is constructed; GetOrderString
  ''' reads only that text and the direction flag.
  ''' </summary>
  Public Class OrderAttribute

    '''  Where
    '''    Set orderAttributeAscending to True for ascending, False for descending
    '''    Set orderAttributeName to the Attribute enum for the table/attribute pair
    Public Sub New( _
      ByVal orderAttributeName As Attribute, _
      ByVal orderAttributeAscending As Boolean _
      )
      MyBase.New()

      Me.OrderAttributeName = orderAttributeName
      Me.OrderAttributeAscending = orderAttributeAscending

      OrderAttributeString = attributeNames(CType(Me.OrderAttributeName, Integer))

    End Sub

    '''   The default sort order is assumed to be ascending.  
    Public Sub New( orderAttributeName as Attribute)
      MyBase.New()

      Me.OrderAttributeName = orderAttributeName
      Me.OrderAttributeAscending = true

      OrderAttributeString = attributeNames(CType(orderAttributeName, Integer))
          
    End Sub
    
    Public OrderAttributeName As Attribute
    Public OrderAttributeAscending As Boolean

    ' This is internal storage for the string
    Public OrderAttributeString As String

  End Class


#End Region

#Region "Public Properties"

  Public Property Transaction() As IDbTransaction
    Get
      Return daCurrentTransaction
    End Get
    Set(ByVal Value As IDbTransaction)
      daCurrentTransaction = Value
    End Set
  End Property

#End Region

#Region "private init_reader"
  ''' <summary>
  ''' Order strings are recomputed on every Open so later Order changes apply, and a new DataStore
  ''' replaces one disposed by an earlier Dispose.
  ''' </summary>
  Private Sub init_reader()

    Initialize()


  '---- Added on 04/01/2008 for tracker #<54936>
    orderString = GetOrderString(Order, True)
    reverseOrderString = GetOrderString(Order, False)
     ' A fresh DataStore per Open; m_Disposed is then cleared so the next Dispose releases this
     ' open's reader, connection and store.
     dsDefault = New DataStore( New SqlServerHandler(), "System.Data.SqlClient", _
         Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName )
  '-------

   m_Disposed = false
   m_Closed = true

  End Sub
#End Region


  Public Function Open( _
    ByVal strKey as string _
  ) As IDataReader

    ' On the first Open dsDefault is still Nothing, since the constructor creates none, so nothing
    ' is disposed; later calls close the previous reader and connection first.
    If Not m_Disposed AndAlso dsDefault IsNot Nothing Then Dispose()
    init_reader()
    m_Closed = false

    ' The connection is taken with daCurrentTransaction, so the query runs inside that transaction
    ' when one is set.
    connDefault = dsDefault.GetReadWriteConnection( daCurrentTransaction )
    m_WhereString = " WHERE " + filterString + "  TM1.[DefaultKey] like '%' + @strKey + '%'"
    ' filterString is Nothing unless Filter was set and then concatenates as empty; orderString is
    ' empty for an empty Order, so the SQL then has no ORDER BY.
    scmdbuf = "SELECT TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue] FROM [xDefaults] TM1" & m_WhereString & " " & orderString & "  "

    cmxDefaultsSelect3 = connDefault.GetCommand(scmdbuf, False)

    if cmxDefaultsSelect3.IDbCommand.Parameters.Count = 0 Then
      cmxDefaultsSelect3.IDbCommand.Parameters.Add( _
        dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50)  _
      )
    End If

    ' The key is trimmed and padded with '%' to the 50-character parameter size, so "abc" matches
    ' any DefaultKey containing abc.
    lV8strKey = StringUtil.PadRight(StringUtil.RTrim(strKey), 50, "%")

    cmxDefaultsSelect3.SetParameter(0, lv8strKey)

    cmxDefaultsSelect3.ErrorMask = _
      cmxDefaultsSelect3.ErrorMask Or ErrorMask.NoRecords

    ' The command behavior comes from Configuration only when no transaction is set; inside a
    ' transaction the default behavior is used.
    xDefaultsSelect3 = cmxDefaultsSelect3.ExecuteReader( _
      IIf(daCurrentTransaction Is Nothing, _
        Configuration.ReaderCommandBehavior, CommandBehavior.Default) _
    )
    
    ' The caller reads from this reader, but disposing or closing this object closes it.
    return xDefaultsSelect3
  End Function

  ''' <summary>
  ''' m_Disposed is set first so repeated calls do nothing; the nested Finally blocks close the
  ''' connection and dispose the DataStore even if closing the reader throws.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose

    If Not (m_Disposed) Then

      m_Disposed = True

      Try
        If xDefaultsSelect3 IsNot Nothing Then xDefaultsSelect3.Close()
      Finally
        Try
          If connDefault IsNot Nothing Then connDefault.Close()
        Finally
          Cleanup() ' added on 09/23/2008 for tracker #<54936> 
        End Try
      End Try

    End If

  End Sub

  Public Sub Close()
    Dispose()
  End Sub


#Region "Order Methods"

      
  ''' <summary>
  ''' Sets an empty Order; no DataStore exists until Open.
  ''' </summary>
  Public Sub New( )
    Init_order_Xdefaults()  
    orderString = GetOrderString(Order, True)
    reverseOrderString = GetOrderString(Order, False) 
  End Sub


  Public Property Order() As ArrayList
    Get
      Order = orderArray
    End Get
    Set(ByVal Value As ArrayList)
      orderArray = Value
    End Set
  End Property

#Region "Public GetOrderString"

  ' Get GetOrderString equivalent to the ArrayList of OrderAttributes passed in
  Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

    ' Unlike the adapter's version no DefaultID is appended: an empty list gives an empty string,
    ' and one descending DefaultKey with AscendingOrder True gives " ORDER BY  TM1.[DefaultKey]
    ' DESC".
    Dim orderString As String = ""
    Dim orderSep As String = ""


    If (ListOrder.Count > 0) Then
      orderSep = " ORDER BY "
    End If

    For Each orderAttribute As OrderAttribute In ListOrder

      If orderAttribute.OrderAttributeAscending = AscendingOrder Then
        orderString = _
            orderString & orderSep & " " & orderAttribute.OrderAttributeString
      Else
        orderString = _
            orderString & orderSep & " " & orderAttribute.OrderAttributeString & " DESC"
      End If
      orderSep = ", "
    Next

    Return orderString
  End Function

#End Region

#End Region

#Region "Filter Property"

  Private filterCondition As String 

  Public Property Filter() As String 
    Get
      Filter = filterCondition
    End Get
    Set(ByVal value As String)
          ' Setting Filter also rebuilds filterString, which the next Open places before the key
          ' condition.
          filterCondition = value
          filterString = QueryHelper.AddFilterString(filterCondition)
    End Set
  End Property
#End Region

#Region "protected Init_order_dbo.xxxx"

  ' Init_order for Each table
  Private Sub Init_order_Xdefaults ()

    Order = New ArrayList()

  End Sub

#End Region


  Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
    Return attributeNames(CType(attribute, Integer))
  End Function


#Region "Private Members"

  ' parameter(s) for fill command
  '
  Private daCurrentTransaction As IDbTransaction
  Private filterString As String
  Private filterStringCond As String 
  Private scmdbuf As String 
  Private m_WhereString As String 
  Private m_Disposed As Boolean
  Private m_Closed As Boolean
  Private lV8strKey as string 
  Private dsDefault as DataStore 
  Private connDefault as ReadWriteConnection 

#Region "Cursor Private Members"

  Private cmxDefaultsSelect3 As ReadWriteCommand
  Private xDefaultsSelect3 As IDataReader

#End Region

#End Region


#Region "Private Methods"
  ''' <summary>
  ''' If no usable transaction is set, one is read from the thread's named data slot; an empty slot
  ''' leaves it Nothing.
  ''' </summary>
  Private Sub Initialize()
      m_Disposed = false
      m_Closed = false
      scmdbuf = "" 
      m_WhereString = "" 
      lV8strKey = "" 
      If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
        Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If

  End Sub

#Region " protected Cleanup"
  ''' <summary>
  ''' Guarded because Dispose can run before any Open has created a DataStore.
  ''' </summary>
  Protected Sub Cleanup() 
      If dsDefault IsNot Nothing Then dsDefault.Dispose() 
  End Sub
#End Region

#End Region

End Class
