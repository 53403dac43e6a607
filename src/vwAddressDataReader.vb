Imports Deklarit.Data

Partial Public Class vwAddressDataReader
    Implements IDisposable

    'The dotnet transaction
    Private daCurrentTransaction As IDbTransaction

    'Filter condition string part
    Private filterCondition As String

    'Filter condition string part
    Private filterString As String

    'Filter Condition string part with AND
    Private filterStringCond As String
    'Order condition string
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    'Sql string buffer
    Private scmdbuf As String

    'Where string buffer
    Private m_WhereString As String

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection

    Private cmxAddressesSelect3 As ReadWriteCommand
    ' Declare Reader
    Private xAddressesSelect3 As IDataReader

    ''' <summary>
    ''' The order of these column names must match the Attribute enum, because an enum value is used
    ''' directly as the index into this array.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[CompanyID]", "TM1.[AddressID]", "T6.[AddressTypeName]", "TM1.[AddressLine1]", "TM1.[AddressLine2]", "T2.[SuburbName]", "T4.[PostcodeNumber]", "T3.[StateName]", "T5.[CountryName]", "TM1.[AddressTypeID]"}

    Public Sub New()
        Init_order_Xaddresses()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()

        ' Initialize private attributes
        Initialize()
        ' Setting Order does not rebuild the order strings. They are rebuilt here at each Open, so
        ' an Order assigned after construction takes effect on the next Open.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True

    End Sub

    ' Property to set the transaction
    Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal tran As IDbTransaction)
            daCurrentTransaction = tran
        End Set
    End Property


    '
    ' Name:		Open(CompanyID)
    ' Note:		Open  command with following item filter
    '
    Public Function Open(ByVal intCompanyID As Integer) As IDataReader

        init_reader()
        m_Closed = False

        ' set up connection
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' The filter text is placed directly in front of the CompanyID condition. If Filter was
        ' never set, filterString is Nothing and concatenates as an empty string.
        m_WhereString = " WHERE " & filterString & "  TM1.[CompanyID] = @intCompanyID"

        scmdbuf = "SELECT TM1.[AddressID], T6.[AddressTypeName], TM1.[AddressLine1], TM1.[AddressLine2], T2.[SuburbName], T4.[PostcodeNumber], T3.[StateName], T5.[CountryName], TM1.[AddressTypeID], TM1.[SuburbID], TM1.[StateID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID])" & m_WhereString & " " & orderString & "  "
        cmxAddressesSelect3 = connDefault.GetCommand(scmdbuf, False)


        ' Create Parameters
        If cmxAddressesSelect3.IDbCommand.Parameters.Count = 0 Then
            ' The parameter is added only when the command has none, so a command that already
            ' carries it is not given a second one.
            cmxAddressesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int32))
        End If

        ' Set the parameters
        cmxAddressesSelect3.SetParameter(0, intCompanyID)

        cmxAddressesSelect3.ErrorMask = cmxAddressesSelect3.ErrorMask Or 1


        ' Execute the query
        xAddressesSelect3 = cmxAddressesSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        Return xAddressesSelect3

    End Function

    'Close the reader and connection
    Public Sub Dispose() Implements IDisposable.Dispose
        'If object is already disposed exit
        If m_Disposed Then Exit Sub

        ' The flag is set before anything is closed, so a second Dispose or Close exits at once,
        ' even if this one throws.
        m_Disposed = True

        ' The nested Finally blocks make sure the connection is closed and the data store disposed
        ' even when closing the reader fails.
        Try
            If xAddressesSelect3 IsNot Nothing Then xAddressesSelect3.Close()
        Finally
            Try
                If connDefault IsNot Nothing Then connDefault.Close()
            Finally
                If dsDefault IsNot Nothing Then Cleanup()
            End Try
        End Try

    End Sub


    ' To be used when closing the Reader
    Public Sub Close()
        Dispose()
    End Sub

    '
    ' Property to set the ordering to use when getItemBy...Ordered
    '
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal oList As ArrayList)
            orderArray = oList

        End Set
    End Property

    ''' <summary>
    '''     Generate a SQL ORDER BY Clause for the given ArrayList of Order Attributes
    '''     AscendingOrder indicates whether the elements in the list are taken as they 
    '''     set the Ascending parameter for the Order Attribute.
    '''     If AscendingOrder = False, then the Ascending attribute is negated (not just taken absolute) 
    '''     in order to sort by a column in Descending order. 
    ''' </summary>
    Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim strOrderString As String = ""
        Dim strTemp As String = ""
        Dim Attr As OrderAttribute

        ' ListOrder must not be Nothing, because Count is read before the loop.
        If ListOrder.Count > 0 Then
            strTemp = " ORDER BY "
        End If

        For Each Attr In ListOrder

            ' If the attribute's own direction equals AscendingOrder, no DESC is written. So a
            ' False argument reverses every column. For example, [CompanyID asc, AddressLine1
            ' desc] with True gives " ORDER BY  TM1.[CompanyID],  TM1.[AddressLine1] DESC", and
            ' with False gives the opposite directions.
            If Attr.OrderAttributeAscending = AscendingOrder Then
                strOrderString = strOrderString & strTemp & " " & Attr.OrderAttributeString
            Else
                strOrderString = strOrderString & strTemp & " " & Attr.OrderAttributeString & " DESC"
            End If

            ' Only the first attribute gets the ORDER BY prefix; every later one is joined with a
            ' comma. An empty list returns an empty string.
            strTemp = ", "

        Next

        Return strOrderString

    End Function

    '
    ' Property to set the filter to use when getItemBy... 
    '
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal value As String)
            filterCondition = value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property


    'Purpose will be to set up the default sort order
    Private Sub Init_order_Xaddresses()
        ' The default sort is CompanyID ascending.
        Order = New ArrayList
        Order.Add(New OrderAttribute(Attribute.CompanyID, True))
    End Sub

    'Purpose will be to get attribute Name
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function

    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""

        'If the transaction property is not set, try and get one from
        'the thread storage
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            ' This runs only when no transaction was assigned. It picks up a transaction stored in
            ' the named thread slot, so the reader can join that transaction.
            Me.Transaction = DirectCast(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

    '
    ' Name  :      OrderAttribute
    ' Note  :      For internal use
    '              Class that represents an Order By Attribute used for ordering listReader
    '
    ' Name:        Attribute
    ' Note:        DataReader Attribute Enum
    Public Enum Attribute
        CompanyID
        AddressID
        AddressTypeName
        AddressLine1
        AddressLine2
        SuburbName
        PostcodeNumber
        StateName
        CountryName
        AddressTypeID
    End Enum

    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        ' Constructors
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The column text is resolved once, here, from the enum value.
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CInt(Me.OrderAttributeName))
        End Sub
    End Class

End Class
