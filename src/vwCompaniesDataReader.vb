' Builds and runs a filtered, ordered query that joins companies to their company types, and
' returns an open data reader to the caller. Each call to Open first goes through init_reader.
' That step disposes anything left from an earlier Open, reloads the transaction from a thread
' data slot, recomputes the ORDER BY text from Order and creates a fresh data store. Open then
' binds five parameters and executes the query. Order and Filter must be set before Open, because
' Open reads both. Dispose and Close release the reader, then the connection, then the store.
Imports System.Data
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils
Imports Deklarit.Xml

Public Class vwCompaniesDataReader
    Implements IDisposable

    Private daCurrentTransaction As IDbTransaction

    Private orderString As String
    Private reverseOrderString As String
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private orderArray As ArrayList
    Private lV10strCom As String
    Private lV8strCode As String
    Private lV9strName As String
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmxCompaniesSelect3 As ReadWriteCommand
    Private xCompaniesSelect3 As IDataReader

    Public Sub New()
        Init_order_Xcompanies()
        ' Order is still an empty list here, so both strings are empty. init_reader recomputes
        ' them on each Open, so orderings added later still take effect.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Private Sub init_reader()
        ' A non-null store means an earlier Open. Disposing it first closes the previous reader
        ' and connection. If they were already disposed, Dispose does nothing.
        If Not dsDefault Is Nothing Then Dispose()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        ' Clears the flag that an earlier Dispose set, so the Dispose guard works again for this
        ' new reader.
        m_Disposed = False
        m_Closed = True
    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(ByVal strCode As String, ByVal strName As String _
        , ByVal strCompanyType As String, ByVal blnIsActive As Boolean, ByVal blnShow As Boolean) As IDataReader

        init_reader()
        m_Closed = False
        ' The transaction may be Nothing, in which case the connection is used without one.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        ' The Filter text is placed straight after WHERE, ahead of the fixed conditions. The type
        ' name has no leading '%', so it matches type names that start with the given text.
        m_WhereString = " WHERE " & filterString & _
                "  (T2.[CompanyTypeName] like @strCompanyType)" & _
                " AND (TM1.[CompanyCode] like '%' + @strCode + '%')" & _
                " AND (TM1.[CompanyName] like '%' + @strName + '%')" & _
                " AND (TM1.[CompanyIsActive] = @blnIsActive)" & _
                " AND (T2.[CompanyTypeShow] = @blnShow)"
        scmdbuf = "SELECT TM1.[CompanyID], TM1.[CompanyCode], TM1.[CompanyName]," & _
                " TM1.[CompanyABN], TM1.[CompanyDate], TM1.[CompanyIsActive]," & _
                " TM1.[CompanyNote], T2.[CompanyTypeName], TM1.[CompanyWebsite]," & _
                " TM1.[CompanyTypeID], T2.[CompanyTypeShow]" & _
                " FROM ([xCompanies] TM1 INNER JOIN" & _
                " [xCompanyTypes] T2 ON T2.[CompanyTypeID] = TM1.[CompanyTypeID])" & _
                m_WhereString & " " & orderString & "  "

        cmxCompaniesSelect3 = connDefault.GetCommand(scmdbuf, False)
        ' Parameters are added only when the command has none, so a command that already carries
        ' them is reused. The order added here must match the indexes 0 to 4 used by SetParameter
        ' below.
        If cmxCompaniesSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCompanyType", DbType.AnsiString, 50))
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnShow", DbType.Boolean))
        End If

        ' Trailing spaces are trimmed and the text is padded to 50 characters with '%'. For
        ' example, "AB" becomes "AB" followed by 48 '%' characters. With the surrounding '%' in
        ' the WHERE clause, that matches any code containing "AB". An empty input becomes all '%'
        ' and matches any value.
        lV10strCom = StringUtil.PadRight(StringUtil.RTrim(strCompanyType), 50, "%")
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
        cmxCompaniesSelect3.SetParameter(0, lV10strCom)
        cmxCompaniesSelect3.SetParameter(1, lV8strCode)
        cmxCompaniesSelect3.SetParameter(2, lV9strName)
        cmxCompaniesSelect3.SetParameter(3, blnIsActive)
        cmxCompaniesSelect3.SetParameter(4, blnShow)
        cmxCompaniesSelect3.ErrorMask = cmxCompaniesSelect3.ErrorMask Or CType(1, ErrorMask)
        ' The configured reader behavior is used only when there is no transaction. Inside a
        ' transaction, CommandBehavior.Default is used instead.
        xCompaniesSelect3 = cmxCompaniesSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        ' The caller reads from this reader, but Dispose on this object also closes it.
        Return xCompaniesSelect3

    End Function

    ''' <summary>
    ''' The nested Finally blocks make sure the connection is closed and the store disposed even if
    ''' closing the reader throws. The m_Disposed flag makes repeat calls do nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If Not xCompaniesSelect3 Is Nothing Then xCompaniesSelect3.Close()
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
        Dispose()
    End Sub

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Example with [CompanyName ascending, CompanyDate descending]. With True this gives " ORDER
    ''' BY  TM1.[CompanyName],  TM1.[CompanyDate] DESC". With False each direction is flipped. An
    ''' empty list gives "".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim ord As OrderAttribute
        Dim orderText As String = ""
        Dim sep As String = ""
        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If
        For Each ord In ListOrder
            If ord.OrderAttributeAscending = AscendingOrder Then
                orderText &= sep & " " & ord.OrderAttributeString
            Else
                orderText &= sep & " " & ord.OrderAttributeString & " DESC"
            End If
            sep = ", "
        Next
        Return orderText
    End Function

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' The converted filter text is kept in filterString, which Open inserts into the WHERE
            ' clause.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' Each member's numeric value indexes attributeNames, so the member order must match that
    ''' array.
    ''' </summary>
    Public Enum Attribute
        'Class Attributes
        CompanyID
        CompanyCode
        CompanyName
        CompanyABN
        CompanyDate
        CompanyIsActive
        CompanyNote
        CompanyTypeName
        CompanyWebsite

    End Enum

    ''' <summary>
    ''' These column expressions use the TM1 and T2 aliases from Open's FROM clause, so they are
    ''' valid only in that query.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[CompanyID]" _
              , "TM1.[CompanyCode]", "TM1.[CompanyName]", "TM1.[CompanyABN]", "TM1.[CompanyDate]" _
              , "TM1.[CompanyIsActive]", "TM1.[CompanyNote]", "T2.[CompanyTypeName]", "TM1.[CompanyWebsite]"}

    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    Private Sub Init_order_Xcompanies()
        Order = New ArrayList()
    End Sub

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    Protected Sub Cleanup()
        ' The store is disposed but the field is not cleared. The next init_reader relies on the
        ' m_Disposed guard to skip a second Dispose.
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV10strCom = ""
        lV8strCode = ""
        lV9strName = ""
        ' If there is no usable transaction, the one stored in the named thread slot is used, so
        ' this reader joins whatever transaction is active on the calling thread.
        If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then
            Me.Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

End Class
