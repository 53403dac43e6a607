Partial Public Class vwContactsDataAdapter
    Implements System.Data.IDataAdapter, IvwContactsDataAdapter

    ''' <summary>
    ''' Data store for this adapter, built from a SQL Server handler, the System.Data.SqlClient
    ''' provider name, the configured connection string and the slot name taken from
    ''' DeklaritTransaction.
    ''' </summary>
    Private dsDefault As New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", _
    Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
    ''' <summary>TransactionParticipant</summary>
    ' Transaction Participant
    Private daCurrentTransaction As System.Data.IDbTransaction
    ''' <summary>
    ''' The getter returns the stored transaction as it is, and the setter replaces it without any
    ''' check, so assigning Nothing is accepted and is stored as Nothing.
    ''' </summary>
    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed dataset; its nested xContactsRow type is the type of rowxContacts below.
    ''' </summary>
    Private vwContactsSet As vwContactsDataSet

    Private m_RecordCount As Integer
    Private m_TopRowCount As Integer

    '** Generated Attributes

    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager

    ' Input parameters
    Private AV8strCode As String
    Private AV9strFirs As String
    Private AV10strLas As String

    ' Filters
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String

    ' Sorting parameters
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            ' The setter only stores the list. The constructor builds orderString and
            ' reverseOrderString from Order, so assigning a new list here does not rebuild those
            ' two strings.
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Current row, plus one field for each column from ContactID to SalutationID. Each of these
    ''' seventeen fields has a matching IsNull flag further down.
    ''' </summary>
    Private rowxContacts As vwContactsDataSet.xContactsRow
    Private m_ContactID As Long
    Private m_ContactCode As String
    Private m_ContactPosition As String
    Private m_ContactFirstName As String
    Private m_ContactLastName As String
    Private m_ContactInitials As String
    Private m_ContactPhone1 As String
    Private m_ContactPhone2 As String
    Private m_ContactMobile As String
    Private m_ContactFax As String
    Private m_ContactEmail As String
    Private m_ContactNote As String
    Private m_ContactIsActive As Boolean
    Private m_SalutationName As String
    Private m_CompanyID As Long
    Private m_DepartmentID As Long
    Private m_SalutationID As Long

    ' Query and filter detail
    Private scmdbuf As String
    Private m_WhereString As String
    Private lV8strCode As String
    Private lV9strFirs As String
    Private lV10strLas As String
    Private sWhereSep As String

    'Offset Fetch detail
    Private fillDataParameters() As System.Data.Common.DbParameter
    ' Database access
    Private connxContactsSelect1 As Deklarit.Data.ReadOnlyConnection
    ''' <summary>
    ''' The first select has its own connection, command and reader, and the second select below has
    ''' a separate set of the same three types.
    ''' </summary>
    Private cmxContactsSelect1 As Deklarit.Data.ReadOnlyCommand
    Private xContactsSelect1 As System.Data.IDataReader

    Private connxContactsSelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmxContactsSelect2 As Deklarit.Data.ReadOnlyCommand
    Private xContactsSelect2 As System.Data.IDataReader

    'Null flags for all attributes
    Private m__ContactIDIsNull As Boolean
    Private m__ContactCodeIsNull As Boolean
    Private m__ContactPositionIsNull As Boolean
    Private m__ContactFirstNameIsNull As Boolean
    Private m__ContactLastNameIsNull As Boolean
    Private m__ContactInitialsIsNull As Boolean
    Private m__ContactPhone1IsNull As Boolean
    Private m__ContactPhone2IsNull As Boolean
    Private m__ContactMobileIsNull As Boolean
    Private m__ContactFaxIsNull As Boolean
    Private m__ContactEmailIsNull As Boolean
    Private m__ContactNoteIsNull As Boolean
    Private m__ContactIsActiveIsNull As Boolean
    Private m__SalutationNameIsNull As Boolean
    Private m__CompanyIDIsNull As Boolean
    Private m__DepartmentIDIsNull As Boolean
    Private m__SalutationIDIsNull As Boolean

    ' Attribute names
    Private Shared attributeNames() As String = New String() { _
     "TM1.[ContactID]", _
        "TM1.[ContactCode]", _
        "TM1.[ContactPosition]", _
        "TM1.[ContactFirstName]", _
        "TM1.[ContactLastName]", _
        "TM1.[ContactInitials]", _
        "TM1.[ContactPhone1]", _
        "TM1.[ContactPhone2]", _
        "TM1.[ContactMobile]", _
        "TM1.[ContactFax]", _
        "TM1.[ContactEmail]", _
        "TM1.[ContactNote]", _
        "TM1.[ContactIsActive]", _
        "T2.[SalutationName]", _
        "TM1.[CompanyID]", _
            "TM1.[DepartmentID]"}
    Public Sub New()
        ' This call must run before the two GetOrderString calls, because both of them read Order
        ' and so depend on whatever orderArray holds once this call returns.
        Init_order_Xcontacts()

        ' Both strings are built from the same Order list. The call with True fills orderString,
        ' and the call with False fills reverseOrderString.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

End Class
