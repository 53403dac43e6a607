' Opens a forward-only IDataReader over xDepartment rows, filtered by code and name substrings, an
' active flag and an optional extra SQL filter, and ordered by the Order list. Open first disposes
' any earlier reader. Then init_reader resets state, rebuilds the ORDER BY text and creates a new
' DataStore before the command is built and executed. The caller reads the returned reader and
' must call Close or Dispose, which closes the reader, then the connection, then disposes the data
' store.
Option Strict Off
Option Explicit On

Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections
Imports System
Imports System.Resources
Imports System.Threading

Public Class vwDepartmentDataReader
    Implements IDisposable
#Region "Constructor and Transaction"

    Private daCurrentTransaction As IDbTransaction
    Private filterCondition, filterString, filterStringCond As String
    Private orderString, reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Only prepares an empty Order; the data store is created at each Open in init_reader.
    ''' </summary>
    Public Sub New()
        Init_order_Xdepartment()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    Private Sub init_reader()
        Initialize()
        ' Order text is rebuilt here, so changes to Order apply at the next Open.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        ' Clearing m_Disposed lets the next Dispose release what this Open creates.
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

    Public Function Open( _
            ByVal strCode As String, _
            ByVal strName As String, _
            ByVal blnIsActive As Boolean) _
        As System.Data.IDataReader
        ' Releases the previous reader, connection and data store. On the first call m_Disposed is
        ' False but all three are Nothing, so only the null checks run.
        Dispose()
        init_reader()
        m_Closed = False
        ' Uses a read-write connection that joins daCurrentTransaction, which Initialize may have
        ' taken from the thread slot.
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)
        m_WhereString = " WHERE " & filterString & "  (TM1.[DepartmentCode] like '%' + @strCode + '%') AND (TM1.[DepartmentName] like '%' + @strName + '%') AND (TM1.[DepartmentIsActive] = @blnIsActive)"
        ' Unlike the adapter, orderString here can be empty, leaving the row order unspecified.
        scmdbuf = "SELECT TM1.[DepartmentID], TM1.[DepartmentCode], TM1.[DepartmentName], TM1.[DepartmentIsActive] FROM [xDepartment] TM1" & m_WhereString & " " & orderString & "  "
        cmxDepartmentSelect3 = connDefault.GetCommand(scmdbuf, False)
        'create parameters to be passed
        If cmxDepartmentSelect3.IDbCommand.Parameters.Count = 0 Then
            cmxDepartmentSelect3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxDepartmentSelect3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
            cmxDepartmentSelect3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        End If
        ' Padded with % like the adapter's filter values, so the LIKE stays a substring match.
        lV8strCode = StringUtil.PadRight(StringUtil.RTrim(strCode), 50, "%")
        lV9strName = StringUtil.PadRight(StringUtil.RTrim(strName), 50, "%")
        cmxDepartmentSelect3.SetParameter(0, lV8strCode)
        cmxDepartmentSelect3.SetParameter(1, lV9strName)
        cmxDepartmentSelect3.SetParameter(2, blnIsActive)
        'Open PARAMETER(S) : output, rowx0 
        'Open WHERE : parm 
        'Open WHERE : WhereClause 
        'Open CURSOR : Select3: TABLE Xdepartment
        'Execute the SQL statement
        cmxDepartmentSelect3.ErrorMask = cmxDepartmentSelect3.ErrorMask Or ErrorMask.DatabaseNotFound

        ' Without a transaction the configured reader behaviour is used; inside one,
        ' CommandBehavior.Default.
        xDepartmentSelect3 = _
            cmxDepartmentSelect3.ExecuteReader( _
                CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, _
                   CommandBehavior.Default), CommandBehavior))
        Return xDepartmentSelect3
    End Function

    '-----------------------------------------------------------------------
    ' Interface IDisposable
    '-----------------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The flag makes repeated Dispose or Close calls do nothing after the first.
        If Not (m_Disposed) Then
            m_Disposed = True
            ' Nested Finally blocks make the connection close and the data store disposal run even
            ' if an earlier step throws.
            Try
                If xDepartmentSelect3 IsNot Nothing Then xDepartmentSelect3.Close()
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
    ''' Unlike the adapter's version, no DepartmentID tie-break is added, so an empty list returns
    ''' "" and no ORDER BY. For [Name ascending] with AscendingOrder False it gives " ORDER BY
    ''' TM1.[DepartmentName] DESC".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim ReturnOrderString As String = ""
        Dim ConjString As String = ""
        If ListOrder.Count > 0 Then
            ConjString = " ORDER BY "
        End If
        For Each OrderCriteria As OrderAttribute In ListOrder
            If OrderCriteria.OrderAttributeAscending = AscendingOrder Then
                ReturnOrderString &= ConjString & " " & OrderCriteria.OrderAttributeString
            Else
                ReturnOrderString &= ConjString & " " & OrderCriteria.OrderAttributeString & " DESC"
            End If
            ConjString = ", "
        Next
        Return ReturnOrderString
    End Function

#Region "filter property"
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal filterCondition As String)
            Me.filterCondition = filterCondition
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property
#End Region
#Region "now add the order part about the service"

    Private Sub Init_order_Xdepartment()
        Order = New ArrayList()
    End Sub

#End Region
#Region "attributes and order definitions"

    Private Shared attributeNames As String() = _
            {"TM1.[DepartmentID]", _
            "TM1.[DepartmentCode]", _
            "TM1.[DepartmentName]", _
            "TM1.[DepartmentIsActive]"}

    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String
        Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
            Me.OrderAttributeName = attributeName
            Me.OrderAttributeAscending = ascending
            OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
        Public Sub New(ByVal attributeName As Attribute)
            Me.OrderAttributeName = attributeName
            OrderAttributeAscending = True
            OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
    Public Enum Attribute As Integer
        DepartmentID
        DepartmentCode
        DepartmentName
        DepartmentIsActive
    End Enum
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function
#End Region

#Region "Data Command Members"

    Protected Sub Cleanup()
        ' The null check covers Dispose running before any Open has created a data store.
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

#End Region

#Region "Database and Tables fields"

    REM Db connection 
    Private dsDefault As DataStore

    REM Db Cursor connections
    Private connDefault As ReadWriteConnection

    REM Db Cursor commands  
    Private cmxDepartmentSelect3 As ReadWriteCommand

    REM Db Cursor readers.
    Private xDepartmentSelect3 As IDataReader

    REM static field
    Private scmdbuf As String
    Private m_WhereString As String
    REM Flow Status control field
    Private m_Disposed As Boolean
    Private m_Closed As Boolean
    Private lV8strCode As String
    Private lV9strName As String

#End Region
    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strCode = ""
        lV9strName = ""

        ' Same transaction pickup as the adapter: an unset or connectionless transaction is
        ' replaced from the thread's named data slot.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub
End Class
