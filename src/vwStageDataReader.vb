' Runs a ptStage search and returns an open IDataReader instead of filling a data set. The search
' matches rows whose description contains a text and whose active flag equals a value, plus the
' optional Filter text, sorted by the Order list. Open releases any earlier reader, resets state,
' creates a new data store and read-write connection, and executes the query. After reading, the
' caller calls Close or Dispose, which closes the reader, then the connection, then the data
' store. Filter and Order are read when Open builds the query, so they must be set before it.
Imports System.Configuration
Imports System.Security.Principal
Imports System.Data
Imports System.Threading
Imports Deklarit.Utils
Imports Deklarit.Data


Public Class vwStageDataReader
  Implements IDisposable

	Private   daCurrentTransaction As IDbTransaction

	Private   filterCondition As String
	Private   filterString As String
	Private   filterStringCond As String

    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

  Private   scmdbuf As String
  Private   m_WhereString As String
  ''' <summary>
  ''' Makes Dispose run only once per Open; init_reader clears it again.
  ''' </summary>
  Private   m_Disposed As Boolean
  Private   m_Closed As Boolean
  Private   lV8strStag As String

	''' <summary>
	''' Stays Nothing until the first Open, so Dispose before any Open does nothing.
	''' </summary>
	Private dsDefault As DataStore
	Dim connDefault As ReadWriteConnection
 Private cmptStageSelect3 As  ReadWriteCommand
 Private ptStageSelect3 As  IDataReader

    ' Declarations for table and column names
    Private Shared attributeNames As String() = New String() { _
      "TM1.[StageID]", _
      "TM1.[StageDescription]", _
      "TM1.[StageIsActive]"}

  ''' <summary>
  ''' With the empty Order list these strings are empty; init_reader rebuilds them on every Open.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    Init_order_Ptstage()

		' Initialise order clause strings
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
  End Sub

  Private Sub init_reader()
    Initialize()

	' Initialise order clause strings
	orderString = GetOrderString(Order, True)
	reverseOrderString = GetOrderString(Order, False)

	dsDefault = New DataStore(New SqlServerHandler(), _
		  "System.Data.SqlClient", _
		  Configuration.ConnectionString, _
		  DeklaritTransaction.TransactionSlotName)

    m_Disposed = False
    m_Closed = True
  End Sub

  Public Property Transaction() As IDbTransaction 
       Get
         Return daCurrentTransaction
       End Get
       Set 
           daCurrentTransaction = VALUE 
       End Set
  End Property 

  Public Function Open (ByVal strStageDescription as String, ByVal boolIsActive as Boolean) as IDataReader
      ' Releases the reader, connection and data store of an earlier Open before creating new
      ' ones.
      If Not dsDefault Is Nothing Then Dispose()
      ptStageSelect3 = Nothing
      init_reader
      m_Closed = False

	connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

	' Filter text first, then the two fixed conditions.
	m_WhereString = " WHERE " + filterString + "  (TM1.[StageDescription] like '%' + @strStageDescription + '%') AND (TM1.[StageIsActive] = @boolIsActive)"
  scmdbuf = "SELECT TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive] FROM [ptStage] TM1" + m_WhereString + " " + orderString + "  "

  cmptStageSelect3 = connDefault.GetCommand(scmdbuf, False)

  If (cmptStageSelect3.IDbCommand.Parameters.Count = 0) then
      cmptStageSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strStageDescription", DbType.AnsiString, 50))
      cmptStageSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@boolIsActive", DbType.Boolean))
  End If

  ' Padding as for the adapter: "abc" becomes abc plus 47 % signs, which still means "contains
  ' abc" inside the surrounding wildcards.
  lV8strStag = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strStageDescription), 50, "%")
  cmptStageSelect3.SetParameter(0, lV8strStag)
  cmptStageSelect3.SetParameter(1, boolIsActive)
	cmptStageSelect3.ErrorMask = cmptStageSelect3.ErrorMask Or ErrorMask.NotFoundWarning
  ' Without a transaction, the command behavior comes from Configuration.ReaderCommandBehavior;
  ' inside a transaction, CommandBehavior.Default is used.
  ptStageSelect3 = cmptStageSelect3.ExecuteReader(IIf(daCurrentTransaction is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

  Return ptStageSelect3

  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
      ' The nested Try/Finally blocks close the connection and dispose the data store even when
      ' closing the reader throws.
      If Not m_Disposed AndAlso Not dsDefault Is Nothing Then

          m_Disposed = True

          Try
              If Not ptStageSelect3 Is Nothing Then ptStageSelect3.Close()
          Finally
              Try
                  connDefault.Close()
              Finally
                  Cleanup()
              End Try
          End Try
      End If

  End Sub

  Public Sub Close()
      Dispose()
  End Sub

  Public Property Order() As ArrayList 
	Get
		Return orderArray
	End Get
	Set(ByVal listOrder As ArrayList)
		orderArray = listOrder
    End Set
  End Property

  ''' <summary>
  ''' An empty list returns an empty string, so the query then has no ORDER BY clause. No StageID
  ''' tie-break is appended here.
  ''' </summary>
  Public  Shared   Function GetOrderString (ByVal ListOrder As ArrayList, ByVal AscendingOrder as Boolean) As String
      Dim OrderAtt as OrderAttribute
      Dim OrderString as String = ""
      Dim SEP as String = ""

      if ListOrder.Count > 0 then SEP = " ORDER BY "

      For Each OrderAtt In ListOrder
	If OrderAtt.OrderAttributeAscending = AscendingOrder Then
		OrderString = OrderString + SEP + " " + OrderAtt.OrderAttributeString
	Else
		OrderString = OrderString + SEP + " " + OrderAtt.OrderAttributeString + " DESC"
	End If
	SEP = ", "
      Next

      Return OrderString
  End Function

  ''' <summary>
  ''' Setting Filter also recomputes filterString, which is used at the next Open.
  ''' </summary>
  Public Property Filter() As String
    Get
      return filterCondition
    End Get
    Set 
         filterCondition = value
        filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
    End Set
  End Property 

  Private Sub   Init_order_Ptstage ()
     order = new ArrayList()
  End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

  Protected Sub Cleanup()
	dsDefault.Dispose()
  End Sub

    ''' <summary>
    ''' When no Transaction is set, it reads one from the thread's named data slot, which can also
    ''' be Nothing.
    ''' </summary>
    Private Sub Initialize()
      m_Disposed = False
      m_Closed = False
      scmdbuf = ""
      m_WhereString = ""
      lV8strStag = ""
      If(Transaction is Nothing) Then
      Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If
  End Sub

  ''' <summary>
  ''' Pairs an Attribute with a direction and caches its column text from attributeNames, looked up
  ''' by the enum value. The one-argument constructor defaults to ascending.
  ''' </summary>
  Public Class OrderAttribute
     Public OrderAttributeName As Attribute
     Public OrderAttributeAscending As Boolean
     Public OrderAttributeString As String
     Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
         Me.OrderAttributeName = orderAttributeName
         Me.OrderAttributeAscending = orderAttributeAscending
         OrderAttributeString = attributeNames(Me.OrderAttributeName)
     End Sub

	' Default attribute order (ascending)
	Public Sub New(Byval orderAttributeName As Attribute)
		Me.OrderAttributeName = orderAttributeName
		Me.OrderAttributeAscending = True
		Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
	End Sub

  End Class

  ''' <summary>
  ''' The values 0, 1 and 2 index attributeNames, so the member order must match that array.
  ''' </summary>
  Public Enum Attribute
    StageID
    StageDescription
    StageIsActive
  End Enum

End Class
