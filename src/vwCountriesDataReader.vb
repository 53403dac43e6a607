' Opens a data reader over the xCountries rows whose CountryCode and CountryName contain the given
' strings, narrowed further by an optional Filter and sorted by Order. Open rebuilds all state
' through init_reader, which first disposes any previous reader, connection and DataStore, and
' then returns the live reader. The caller reads from it and then calls Close or Dispose on this
' object to release the connection and DataStore. The query runs on a read-write connection tied
' to the Transaction property or, when that is empty, to the transaction stored in the thread's
' named slot.
Imports Deklarit.Data
Imports System.Resources
Imports System.Threading
Imports Deklarit.Security
Imports Deklarit.Utils

Public Class vwCountriesDataReader
    Implements IDisposable

    ' members
    ' transactions
    Private daCurrentTransaction As IDbTransaction
    '
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    '
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    Private scmdbuf As String
    Private m_WhereString As String
    ''' <summary>
    ''' Guards Dispose so that repeated Close or Dispose calls release resources only once;
    ''' Initialize clears it again for each Open.
    ''' </summary>
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    ' non-cursor columns
    Private lV8strCode As String
    Private lV9strName As String
    '
    ' cursor columns
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmxCountriesSelect3 As ReadWriteCommand
    Private xCountriesSelect3 As System.Data.IDataReader

    '
    ' Orders
    '
    Private Shared attributeNames As String() = _
        {"TM1.[CountryID]", "TM1.[CountryCode]", "TM1.[CountryName]"}
    '
    ' Constructor
    '
    Public Sub New()
        ' Orders
        Init_order_Xcountries()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' Dispose runs first so that opening an instance that is already open closes the previous
    ''' reader and connection; on the first call dsDefault is Nothing and Cleanup skips it.
    ''' </summary>
    Private Sub init_reader()
        Dispose()
        Initialize()
        ' Orders
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        '
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True
    End Sub
    '
    ' Transaction property
    '
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property


    '
    ' Open method
    '
    Public Function Open(ByVal strCode AS String ,  ByVal strName AS String ) As System.Data.IDataReader
        init_reader()
        m_Closed = False
        '
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        '
        m_WhereString = " WHERE " + filterString + "  (TM1.[CountryCode] like '%' + @strCode + '%') AND (TM1.[CountryName] like '%' + @strName + '%')"
        ' Unlike the adapter, this class's GetOrderString adds no CountryID tie-breaker, so with
        ' an empty Order the query has no ORDER BY.
        scmdbuf = "SELECT TM1.[CountryID], TM1.[CountryCode], TM1.[CountryName] FROM [xCountries] TM1" + m_WhereString + " " + orderString + "  "
        cmxCountriesSelect3 = connDefault.GetCommand(scmdbuf, False)
        If (cmxCountriesSelect3.IDbCommand.Parameters.Count = 0) Then
            cmxCountriesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCountriesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If
        ' The same padding as the adapter applies, so "AB" becomes "AB" plus 48 "%" characters and
        ' still matches any value containing "AB".
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
        cmxCountriesSelect3.SetParameter(0, lV8strCode)
        cmxCountriesSelect3.SetParameter(1, lV9strName)
        ' The reader opened next uses Configuration.ReaderCommandBehavior only when there is no
        ' transaction; inside a transaction it uses CommandBehavior.Default.
        cmxCountriesSelect3.ErrorMask = cmxCountriesSelect3.ErrorMask Or ErrorMask.NoDataOkMask
        '
        xCountriesSelect3 = _
            cmxCountriesSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        '
        Return xCountriesSelect3
    End Function
    '
    ' Dispose method
    '
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' The nested Finally blocks make the connection close and Cleanup run even if closing the
        ' reader throws.
        If (Not m_Disposed) Then
            m_Disposed = True
            Try
                If Not xCountriesSelect3 Is Nothing Then xCountriesSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub
    '
    ' Close method
    '
    Public Sub Close()
        ' Close and Dispose are interchangeable.
        Dispose()
    End Sub
    
    '
    ' Orders Definitions
    '
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub

        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(OrderAttributeName))
        End Sub
    End Class

    Public Enum Attribute As Integer
        CountryID = 0
        CountryCode = 1
        CountryName = 2
    End Enum

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get

        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    '
    ' GetOrderString method
    '
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        ' Example: CountryCode ascending then CountryName descending, with AscendingOrder True,
        ' gives " ORDER BY  TM1.[CountryCode],  TM1.[CountryName] DESC"; an empty list gives "".
        Dim strOrder As String = ""
        Dim orderAlready As String = ""

        If ListOrder.Count > 0 Then
            orderAlready = " ORDER BY "
        End If

        For Each OrderAttribute As OrderAttribute In ListOrder
            If OrderAttribute.OrderAttributeAscending = AscendingOrder Then
                strOrder = strOrder + orderAlready + " " + OrderAttribute.OrderAttributeString
            Else
                strOrder = strOrder + orderAlready + " " + OrderAttribute.OrderAttributeString + " DESC"
            End If
            orderAlready = ", "
        Next
        Return strOrder
    End Function

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' The new condition takes effect on the next Open.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    '
    ' Init Order by 
    '
    Private Sub Init_order_Xcountries()
        Order = New ArrayList()
    End Sub


    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function

    Protected Sub Cleanup()
        ' dsDefault stays Nothing until the first Open, hence the check.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub


    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        ' Non-cursor Columns
        lV8strCode = ""
        lV9strName = ""
        
        ' An explicitly set Transaction whose connection is still present takes precedence;
        ' otherwise the thread's named slot supplies one, or Nothing.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            ' Tries to get the transaction from the thread
            Dim TransactionContainerSlot As System.LocalDataStoreSlot = Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)
            Dim TransactionContainer As IDbTransaction = Thread.GetData(TransactionContainerSlot)
            Me.Transaction = TransactionContainer
        End If

    End Sub
End Class
