Imports Deklarit.Data
Imports System.Threading

''' <summary>
''' Opens a forward-only data reader over the same xUsers and xPrivileges join, filtered by user
''' name, password and active flag, with the columns returned in the order given by Order. Open
''' first disposes any earlier reader and connection, then rebuilds the DataStore, transaction and
''' order strings through init_reader. It then binds the three parameters and executes on a
''' read-write connection. The caller reads the returned IDataReader. Close or Dispose then shuts
''' the reader, the connection and the data store in that order, with each step running even if the
''' one before throws.
''' </summary>
Public Class sLogonDataReader
  Implements IDisposable
#Region "Class Member Declarations"

  Private daCurrentTransaction As System.Data.IDbTransaction
  Private filterCondition As String
  Private filterString As String
  Private filterStringCond As String
  Private orderString As String
  Private reverseOrderString As String
  Private orderArray As ArrayList
  Private scmdbuf As String
  Private m_WhereString As String
  ''' <summary>
  ''' Keeps Dispose from repeating the close sequence. init_reader clears it on each Open.
  ''' </summary>
  Private m_Disposed As Boolean
  Private m_Closed As Boolean
  ''' <summary>
  ''' A new DataStore is created on every Open by init_reader.
  ''' </summary>
  Private dsDefault As DataStore
  Private connDefault As ReadWriteConnection
  Private cmxUsersSelect3 As ReadWriteCommand
  Private xUsersSelect3 As IDataReader

#End Region

#Region "Class Definitions"

  ''' <summary>
  ''' Indexed by the Attribute enum, so the order must match the enum members.
  ''' </summary>
  Shared attributeNames As String() = _
  New String() {"TM1.[UserID]", _
  "T2.[PrivilegeLevel]", _
  "T2.[PrivilegeDescription]", _
  "TM1.[UserIsActive]"}

  Public Sub New()
      MyBase.New()
      Init_order_Xusers()
      ' Order is empty here, so both order strings are empty.
      orderString = sLogonDataReader.GetOrderString(Order, True)
      reverseOrderString = sLogonDataReader.GetOrderString(Order, False)
  End Sub

  ''' <summary>
  ''' Initialize runs first so the transaction is picked up before the data store and connection are
  ''' created. The order strings are rebuilt so changes to Order made after construction take
  ''' effect.
  ''' </summary>
  Private Sub init_reader()
      Initialize()
      orderString = sLogonDataReader.GetOrderString(Order, True)
      reverseOrderString = sLogonDataReader.GetOrderString(Order, False)
      dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
      m_Disposed = False
      m_Closed = True
  End Sub
  Public Property Transaction() As System.Data.IDbTransaction
      Get
          Return daCurrentTransaction
      End Get

      Set(ByVal Value As System.Data.IDbTransaction)
          daCurrentTransaction = Value
      End Set

  End Property

  Public Function Open( _
  ByVal strName As String, _
  ByVal strPassword As String, _
  ByVal blnIsActive As Boolean _
  ) As IDataReader
      ' Closes the previous reader and connection first. The fields are then cleared so a later
      ' Dispose cannot close those objects again.
      Dispose()
      xUsersSelect3 = Nothing
      connDefault = Nothing
      init_reader()
      m_Closed = False
      ' daCurrentTransaction may be Nothing here. It was filled from the thread slot only if one
      ' was stored there.
      connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

      m_WhereString = " WHERE " & filterString & "  (TM1.[UserName] = @strName) AND (TM1.[UserPassword] = @strPassword) AND (TM1.[UserIsActive] = @blnIsActive)"

      ' Unlike the adapter, this query has no UserID tie-break key, and an empty Order gives no
      ' ORDER BY at all.
      scmdbuf = "SELECT TM1.[UserID], T2.[PrivilegeLevel], T2.[PrivilegeDescription], TM1.[UserIsActive], TM1.[PrivilegeID], TM1.[UserPassword], TM1.[UserName] FROM ([xUsers] TM1 INNER JOIN [xPrivileges] T2 ON T2.[PrivilegeID] = TM1.[PrivilegeID])" & m_WhereString & " " & orderString & "  "
      cmxUsersSelect3 = connDefault.GetCommand(scmdbuf, False)

      If cmxUsersSelect3.IDbCommand.Parameters.Count = 0 Then
          cmxUsersSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
          cmxUsersSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strPassword", DbType.AnsiString, 50))
          cmxUsersSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
      End If
      cmxUsersSelect3.SetParameter(0, strName)
      cmxUsersSelect3.SetParameter(1, strPassword)
      cmxUsersSelect3.SetParameter(2, blnIsActive)
      cmxUsersSelect3.ErrorMask = cmxUsersSelect3.ErrorMask Or ErrorMask.NoDataFound
      ' Without a transaction the configured reader behaviour is used. Inside a transaction the
      ' default behaviour is used.
      xUsersSelect3 = cmxUsersSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
      Return xUsersSelect3
  End Function

#Region "Dispose"

  ''' <summary>
  ''' The nested Try/Finally blocks close the connection and the data store even if closing the
  ''' reader or the connection throws.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
      If Not m_Disposed Then
          m_Disposed = True
          Try
              If xUsersSelect3 IsNot Nothing Then xUsersSelect3.Close()
          Finally
              Try
                  If connDefault IsNot Nothing Then connDefault.Close()
              Finally
                  Cleanup()
              End Try
          End Try
      End If
  End Sub

  Public Sub Close()
      Dispose()
  End Sub
#End Region

  Public Property Order() As ArrayList
      Get
          Return orderArray
      End Get
      Set(ByVal Value As ArrayList)
          orderArray = Value
      End Set
  End Property


  ''' <summary>
  ''' Builds the clause the same way as the adapter's GetOrderString but adds no final UserID key.
  ''' An empty list gives an empty string.
  ''' </summary>
  Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
      Dim strOrderAttributeName As String = ""
      Dim strClause As String = ""
      ' Declare and instantiate a new object of type sLogonDataReader.OrderAttribute
      Dim AOrder As OrderAttribute
      If (ListOrder.Count > 0) Then
          strClause = " ORDER BY "
      End If
      ' Loop through ListOrder,
      For Each AOrder In ListOrder
          If AOrder.OrderAttributeAscending = AscendingOrder Then
              strOrderAttributeName = String.Concat(strOrderAttributeName, strClause, " ", AOrder.OrderAttributeString)
          Else
              strOrderAttributeName = String.Concat(strOrderAttributeName, strClause, " ", AOrder.OrderAttributeString, " DESC")
          End If
          strClause = ", "
      Next
      Return strOrderAttributeName
  End Function

  Public Property Filter() As String
      Get
          Return filterCondition
      End Get

      Set(ByVal Value As String)
          filterCondition = Value
          filterString = QueryHelper.AddFilterString(filterCondition)
      End Set
  End Property

#Region "InitOrderMethod"

  Private Sub Init_order_Xusers()
      Order = New ArrayList()
  End Sub
#End Region

  ''' <summary>
  ''' Maps an Attribute value to its column expression by index into attributeNames.
  ''' </summary>
  Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
      Return attributeNames(attribute)
  End Function


#Region "Cleanup"
  Protected Sub Cleanup()
      ' The null check covers Dispose being called before any Open has created a data store.
      If dsDefault IsNot Nothing Then dsDefault.Dispose()
  End Sub
#End Region
  ''' <summary>
  ''' Uses the transaction from the thread's named data slot only when none is set or the current
  ''' one has no connection.
  ''' </summary>
  Private Sub Initialize()
      m_Disposed = False
      m_Closed = False
      scmdbuf = ""
      m_WhereString = ""
      If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
          Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
      End If

  End Sub

#End Region

#Region "OrderAttributes"

  Public Enum Attribute
      UserID
      PrivilegeLevel
      PrivilegeDescription
      UserIsActive
  End Enum

  ''' <summary>
  ''' One ORDER BY entry. The one-argument constructor defaults to ascending, and the column text is
  ''' fixed when the entry is constructed.
  ''' </summary>
  Public Class OrderAttribute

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

      Public OrderAttributeName As Attribute
      Public OrderAttributeAscending As Boolean
      Public OrderAttributeString As String
  End Class
#End Region
End Class
