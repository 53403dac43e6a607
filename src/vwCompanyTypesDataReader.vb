Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Resources
Imports System.Configuration
Imports System.Data.SqlClient

'''<summary>
''' To manage data for the "vwCompanyTypes" view references tables
'''</summary>
Public Class vwCompanyTypesDataReader
    Implements IDisposable

    '''<summary>
    '''Attribute names constant
    '''</summary>
    Private Shared attributeNames As String() = {"TM1.[CompanyTypeID]", "TM1.[CompanyTypeName]"}

    '''<summary>
    '''The database transaction
    '''</summary>
    Private daCurrentTransaction As IDbTransaction

    '''<summary>
    ''' Variable to store a filter condition
    '''</summary>
    Private filterCondition As String

    '''<summary>
    ''' Variable to store a filter string
    '''</summary>
    Private filterString As String

    ''' <summary>
    ''' Variable to store a filter string including the condition
    ''' </summary>
    Private filterStringCond As String

    '''<summary>
    ''' Variable to store an order string
    '''</summary>
    Private orderString As String

    '''<summary>
    ''' Variable to store a reverse order string
    '''</summary>
    Private reverseOrderString As String

    '''<summary>
    ''' The order ArrayList
    '''</summary>
    Private orderArray As ArrayList

    '''<summary>
    '''The SQL command text
    '''</summary>
    Private scmdbuf As String

#Region "Working Variables"
    Private m_WhereString As String

    ''' <summary>
    ''' To indicate the instance was disposed
    ''' </summary>
    Private m_Disposed As Boolean

    ''' <summary>
    ''' To indicate the instance was closed
    ''' </summary>
    Private m_Closed As Boolean
    Private lV8strComp As String

    ''' <summary>
    ''' Used Instance variable
    ''' </summary>
    Private dsDefault As Deklarit.Data.DataStore

    '''<summary>
    ''' Used connection
    '''</summary>
    Private connDefault As Deklarit.Data.ReadWriteConnection

#End Region 'Working Variables

#Region "Open Methods"

    '''<summary>
    '''Command and reader of the select query
    '''</summary>
    Private cmxCompanyTypesSelect3 As Deklarit.Data.ReadWriteCommand
    Private xCompanyTypesSelect3 As System.Data.IDataReader

#End Region 'Open Methods

    '''<summary>
    '''An attribute to order by and its direction
    '''</summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        '''<summary>
        '''Constructor with order attribute and ordering information
        '''</summary>
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The enum value indexes attributeNames, so values outside 0 and 1 throw
            ' IndexOutOfRangeException.
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        '''<summary>
        '''Constructor with order attribute and default ascending order (true)
        '''</summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    '''<summary>
    '''All rows constant order
    '''</summary>
    Public Enum Attribute
        CompanyTypeID = 0
        CompanyTypeName = 1
    End Enum

    ''' <summary>
    ''' Constructor of this class, initializes ordering
    ''' </summary>
    Public Sub New()
        ' No DataStore is created here; each Open creates its own.
        Init_order_Xcompanytypes()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    ''' <summary>
    ''' This runs at the start of every Open, so each Open gets a new DataStore and current
    ''' order strings.
    ''' </summary>
    Private Sub init_reader()
        If Not dsDefault Is Nothing Then Dispose()
        ' Initializes values
        Initialize()
        ' Ensure ORDER string is up-to-date
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        '// Create the DataStore object used for manipulating the data
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False

        m_Closed = True

    End Sub

    '''<summary>
    '''The current database transaction
    '''</summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

#Region "Open Methods"

    '''<summary>
    ''' Opens a reader over the selected rows
    '''</summary>
    ''' <param name="strCompanyType">When loaded with a SELECT * FROM Table-statement (without a WHERE clause), these will not be used in the query. In all other cases, these parameters will be used in the query</param>
    ''' <param name="blnShow">When loaded with a SELECT * FROM Table-statement (without a WHERE clause), these will not be used in the query. In all other cases, these parameters will be used in the query</param>
    Public Function Open(ByVal strCompanyType As String, ByVal blnShow As Boolean) As System.Data.IDataReader

        ' Initializes values
        init_reader()
        ' Call Dispose before opening again. A second Open replaces the stored reader,
        ' connection and DataStore, and Dispose then releases only the latest ones.
        m_Closed = False

        ' The connection is tied to the current transaction, which may be Nothing.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' This is the same WHERE clause as the adapter's. With no Filter set, filterString is
        ' Nothing and concatenates as empty.
        m_WhereString = " WHERE " & filterString & " " & " (TM1.[CompanyTypeName] like '%' + @strCompanyType + '%') AND (TM1.[CompanyTypeShow] = @blnShow)"
        scmdbuf = "SELECT TM1.[CompanyTypeID], TM1.[CompanyTypeName], TM1.[CompanyTypeShow] FROM [xCompanyTypes] TM1" & m_WhereString & " " & orderString & "  "
        cmxCompanyTypesSelect3 = connDefault.GetCommand(scmdbuf, False)

        ' Parameters are added only when the command has none, and are then set by position: 0
        ' for the name, 1 for the flag.
        If cmxCompanyTypesSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxCompanyTypesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCompanyType", DbType.AnsiString, 50))
            cmxCompanyTypesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnShow", DbType.Boolean))
        End If

        ' The name is padded with '%' to 50 characters as in the adapter, which does not
        ' narrow the match. An empty name matches every non-null name.
        lV8strComp = StringUtil.PadRight(StringUtil.RTrim(strCompanyType), 50, "%")
        cmxCompanyTypesSelect3.SetParameter(0, lV8strComp)

        cmxCompanyTypesSelect3.SetParameter(1, blnShow)

        cmxCompanyTypesSelect3.ErrorMask = cmxCompanyTypesSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NotFoundIgnore

        ' The configured CommandBehavior is used only without a transaction. Inside one,
        ' Default is used, and closing the reader then leaves the connection open.
        xCompanyTypesSelect3 = cmxCompanyTypesSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        ' The caller reads from this reader but must call Dispose or Close on this object to
        ' release the connection and the DataStore.
        Return xCompanyTypesSelect3
    End Function

    ''' <summary>
    ''' Closes the reader
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The flag is set first, so a repeated call does nothing. Dispose needs a prior Open,
        ' because before it the reader, connection and DataStore fields are Nothing.
        If Not m_Disposed Then
            m_Disposed = True

            ' The nested Finally blocks close the connection and dispose the DataStore even if
            ' closing the reader throws.
            Try
                If Not xCompanyTypesSelect3 Is Nothing Then xCompanyTypesSelect3.Close()
            Finally
                Try
                    If Not connDefault Is Nothing Then connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes the reader
    ''' </summary>
    Public Sub Close()
        ' Close is identical to Dispose.
        Dispose()
    End Sub

#End Region 'Open Methods

#Region "Order Methods"

    '''<summary>
    '''The order ArrayList containing the attributes to order by.  Use Visual Studio's Server
    ''' Explorer to view the types of the columns of the table(s) being used.  In order to ascertain the
    ''' type of the column, you should consult the database administrator.
    '''</summary>
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    '''Returns the SQL ORDER BY clause, based on the current ORDER list
    ''' </summary>
    ''' <param name="ListOrder">ArrayList containing the columns to order by</param>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim OrderString As String = ""
        Dim OrderColumn As OrderAttribute
        Dim interCommaString As String = ""

        ' Order must not be Nothing, and its elements must be this class's OrderAttribute; the
        ' adapter's nested type fails the cast.
        If ListOrder.Count > 0 Then
            interCommaString = " ORDER BY "
        End If

        For Each OrderColumn In ListOrder

            ' DESC is added when a column's direction differs from the requested one, so
            ' passing False reverses every column.
            If OrderColumn.OrderAttributeAscending = AscendingOrder Then
                OrderString += (interCommaString & " " & OrderColumn.OrderAttributeString)
            Else
                OrderString += (interCommaString & " " & OrderColumn.OrderAttributeString & " DESC")
            End If

            interCommaString = ", "

        Next

        Return OrderString
    End Function

#End Region 'Order Methods

    '// The following methods are generated, but are not implemented in the business logic

    '''<summary>
    ''' Filter
    ''' </summary>
    ''' <value cref="System.String">Filter</value>
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' The SQL fragment is built once here, so Open uses the last value set.
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Xcompanytypes()
        Order = New ArrayList()
    End Sub

    ''' <summary>
    ''' GetAttributeName
    ''' </summary>
    ''' <param name="attribute">Attribute </param>
    ''' <returns cref="System.String">Attribute name</returns>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

#Region "Cleanup"

    Protected Sub Cleanup()
        ' Dispose the DataStore
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

#End Region 'Cleanup

#Region "Initialize"

    ''' <summary>
    ''' Begins reading
    ''' </summary>
    Private Sub Initialize()

        ' When the instance is disposed this var is true
        m_Disposed = False
        ' When the connection is closed this var is true
        m_Closed = False

        ' For height level select
        scmdbuf = ""

        ' Holds the dynamic where string (needed for the XBasic strings)
        m_WhereString = ""
        ' To hold parameter value
        lV8strComp = ""

        ' An explicitly set Transaction takes precedence until it completes. Otherwise the
        ' thread's named slot supplies one.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData( _
                System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

#End Region 'Initialize

End Class
