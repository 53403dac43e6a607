' Runs a SQL Server query that reads contacts joined to their salutation, filtered by substring
' matches on code, first name and last name, and returns the open IDataReader. Open rebuilds the
' data store through init_reader and takes a connection bound to the current transaction. It then
' puts any Filter text and the three LIKE conditions into the WHERE clause and adds an ORDER BY
' built from the Order list of OrderAttribute entries. Callers read the returned reader, then call
' Close or Dispose, which releases reader, connection and data store in that order.
Imports DeKlaritPatientTracking.DeklaritTransaction
Imports System.Threading

Public Class vwContactsDataReader
    Implements IDisposable

    ''' <summary>
    ''' Set through Transaction; if still Nothing, or without a connection, when Initialize runs, it
    ''' is replaced by the value in the thread's named data slot.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    ''' <summary>
    ''' Set only by the Filter setter and placed between WHERE and the first LIKE condition, so its
    ''' text must form valid SQL at that spot.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private lV8strCode As String
    Private lV9strFirs As String
    Private lV10strLas As String
    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private cmxContactsSelect3 As Deklarit.Data.ReadWriteCommand
    Private xContactsSelect3 As IDataReader

    ''' <summary>
    ''' Order starts empty, so both order strings are empty here; init_reader recomputes them at
    ''' each Open, so an Order set later still applies.
    ''' </summary>
    Sub New()
        Init_order_Xcontacts()
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)
    End Sub

    Private Sub init_reader()
        ' A second Open first closes the earlier reader and connection and disposes the old data
        ' store; Initialize then clears m_Disposed so the next Dispose runs again.
        If dsDefault IsNot Nothing Then Dispose()
        Initialize()

        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)

        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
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

    Public Function Open(ByVal strCode As String, ByVal strFirstName As String, ByVal strLastName As String) As IDataReader
        init_reader()
        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Each value is wrapped in '%' on both sides, so the column only has to contain it.
        m_WhereString = " WHERE " + filterString + "  (TM1.[ContactCode] like '%' + @strCode + '%') AND (TM1.[ContactFirstName] like '%' + @strFirstName + '%') AND (TM1.[ContactLastName] like '%' + @strLastName + '%')"
        scmdbuf = "SELECT TM1.[ContactID], TM1.[ContactCode], TM1.[ContactPosition], TM1.[ContactFirstName], TM1.[ContactLastName], TM1.[ContactInitials], TM1.[ContactPhone1], TM1.[ContactPhone2], TM1.[ContactMobile], TM1.[ContactFax], TM1.[ContactEmail], TM1.[ContactNote], TM1.[ContactIsActive], T2.[SalutationName], TM1.[CompanyID], TM1.[DepartmentID], TM1.[SalutationID] FROM ([xContacts] TM1 INNER JOIN [xSalutation] T2 ON T2.[SalutationID] = TM1.[SalutationID])" + m_WhereString + " " + orderString + "  "
        cmxContactsSelect3 = connDefault.GetCommand(scmdbuf, False)
        ' Keeps the three parameters from being added twice when the command already holds them.
        If cmxContactsSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
            cmxContactsSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
        End If


        ' Each input is right-trimmed, then padded with '%' to 50 characters, the declared
        ' parameter size; for example "AB  " becomes "AB" followed by 48 '%'.
        lV8strCode = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strCode), 50, "%")
        lV9strFirs = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strFirstName), 50, "%")
        lV10strLas = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strLastName), 50, "%")

        cmxContactsSelect3.SetParameter(0, lV8strCode)
        cmxContactsSelect3.SetParameter(1, lV9strFirs)
        cmxContactsSelect3.SetParameter(2, lV10strLas)
        ' OR adds the read-only error flag while keeping any bits already set.
        cmxContactsSelect3.ErrorMask = cmxContactsSelect3.ErrorMask Or Deklarit.Data.ErrorMask.MaskReadonlyErrors
        ' Outside a transaction the configured reader behaviour is used; inside one,
        ' CommandBehavior.Default.
        xContactsSelect3 = cmxContactsSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))
        Return (xContactsSelect3)
    End Function

    ''' <summary>
    ''' m_Disposed is set first so repeated calls do nothing; the nested Finally blocks close the
    ''' connection even if closing the reader throws, and dispose the data store even if closing the
    ''' connection throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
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
    ''' Example: entries ContactLastName ascending and ContactID descending with AscendingOrder True
    ''' give " ORDER BY  TM1.[ContactLastName],  TM1.[ContactID] DESC"; with False the DESC moves to
    ''' ContactLastName. An empty list gives "".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim oa As vwContactsDataReader.OrderAttribute
        Dim strResult As String = ""
        Dim strSeparator As String = ""
        If ListOrder.Count > 0 Then strSeparator = " ORDER BY "
        For Each oa In ListOrder
            ' An entry gets no suffix when its flag equals AscendingOrder, so passing False flips
            ' every direction.
            If oa.OrderAttributeAscending = AscendingOrder Then
                strResult += strSeparator + " " + oa.OrderAttributeString
            Else
                strResult += strSeparator + " " + oa.OrderAttributeString + " DESC"
            End If
            strSeparator = ", "
        Next
        Return strResult
    End Function

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            ' The derived text is what Open puts into the WHERE clause; filterCondition keeps the
            ' raw value for the getter.
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Xcontacts()
        Me.Order = New ArrayList
    End Sub

    Public Enum Attribute
        ContactID
        ContactCode
        ContactPosition
        ContactFirstName
        ContactLastName
        ContactInitials
        ContactPhone1
        ContactPhone2
        ContactMobile
        ContactFax
        ContactEmail
        ContactNote
        ContactIsActive
        SalutationName
        CompanyID
        DepartmentID
    End Enum

    ''' <summary>
    ''' Indexed by the integer value of Attribute, so entries must stay in the same order as the
    ''' enum.
    ''' </summary>
    Private Shared attributeNames As String() = New String() { _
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
        "TM1.[DepartmentID]" _
        }

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    Public Class OrderAttribute
        Public OrderAttributeName As vwContactsDataReader.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal attributeName As vwContactsDataReader.Attribute, ByVal ascending As Boolean)
            OrderAttributeName = attributeName
            OrderAttributeAscending = ascending
            ' The column text is fixed here, so GetOrderString needs no lookup.
            OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        Public Sub New(ByVal attributeName As vwContactsDataReader.Attribute)
            OrderAttributeName = attributeName
            OrderAttributeAscending = True
            OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

    End Class

    ''' <summary>
    ''' Only the data store is released here; Dispose handles the reader and connection first.
    ''' </summary>
    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""

        lV8strCode = ""
        lV9strFirs = ""
        lV10strLas = ""

        ' A transaction that has lost its connection is treated like no transaction and replaced
        ' from the thread slot.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName))
        End If
    End Sub

End Class
