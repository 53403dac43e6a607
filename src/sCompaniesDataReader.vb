' Opens a forward data reader over xCompanies rows whose code and name equal two given strings,
' for callers that stream rows instead of filling a dataset. Open releases any earlier state and
' re-creates the DataStore through init_reader. It then builds the SELECT from the Filter text and
' the ORDER BY from Order, and returns the live reader. The caller reads it and then calls Close
' or Dispose, which closes the reader and the connection and disposes the DataStore. The
' transaction, set directly or taken from the thread's named slot, decides the connection and the
' command behavior.
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Resources
Imports System.Threading
Imports Deklarit.Data
Imports DeKlaritLibrary
Imports Microsoft.Practices.EnterpriseLibrary.Common
Imports Microsoft.Practices.EnterpriseLibrary.Security

Public Class sCompaniesDataReader
    Implements IDisposable

#Region "Definition of Global Variables"
	' Transaction
    Dim daCurrentTransaction As IDbTransaction

	' Filtering
    Dim filterCondition As String
    Dim filterString As String
    Dim filterStringCond As String

	' Ordering
    Dim orderString As String
    Dim reverseOrderString As String
    Dim orderArray As ArrayList

	' Command Local Variables
    Dim scmdbuf As String
    Dim m_WhereString As String

	' State of the reader
    Dim m_Disposed As Boolean
    Dim m_Closed As Boolean

	' Connection and Command Declarations
    Dim dsDefault As DataStore
    ''' <summary>
    ''' Read-write connection from the DataStore, tied to daCurrentTransaction when one is set;
    ''' closed by Dispose.
    ''' </summary>
    Dim connDefault As ReadWriteConnection
    Dim cmxCompaniesSelect3 As ReadWriteCommand
    Dim xCompaniesSelect3 As IDataReader
#End Region

    ''' <summary>
    ''' Order starts empty, and this class's GetOrderString turns an empty list into no ORDER BY at
    ''' all.
    ''' </summary>
    Public Sub New()
        Init_order_Xcompanies()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

	' Init_Reader
    Private Sub init_reader()
        Initialize()
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        ' A new DataStore is made on each Open, since Dispose disposes the previous one.
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        ' Clearing the flag lets a Dispose after this Open close the new reader and connection.
        Me.m_Disposed = False
        Me.m_Closed = True
    End Sub

	' Property to get or set the current Transaction.
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

#Region "Open Reader Code"
	' Open
    Public Function Open(ByVal strCode As String, ByVal strName As String) As IDataReader

        ' A second Open first releases the earlier reader, connection and DataStore.
        If dsDefault IsNot Nothing Then
            Me.Dispose()
        End If
        init_reader()
        m_Closed = False
        ' Initialization for Default Connection
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Build command string
        m_WhereString = " WHERE " & filterString & "  (TM1.[CompanyCode] = @strCode) AND (TM1.[CompanyName] = @strName)"
        ' Rows come back in Order's sequence; with an empty Order the row order is left to the
        ' server.
        scmdbuf = "SELECT TM1.[CompanyID], TM1.[CompanyName], TM1.[CompanyCode] FROM [xCompanies] TM1" & m_WhereString & " " & orderString & "  "

        ' Get Parameterised Command
        cmxCompaniesSelect3 = connDefault.GetCommand(scmdbuf, False)

        ' Set up the command parameters
        If cmxCompaniesSelect3.IDbCommand.Parameters.Count = 0 Then
            ' Parameters are added only when the command has none; both are AnsiString of size 50.
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCode", DbType.AnsiString, 50))
            cmxCompaniesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strName", DbType.AnsiString, 50))
        End If

        ' Sets values for parameters
        cmxCompaniesSelect3.SetParameter(0, strCode)
        cmxCompaniesSelect3.SetParameter(1, strName)

        ' Executes the Command
        cmxCompaniesSelect3.ErrorMask = cmxCompaniesSelect3.ErrorMask Or ErrorMask.AcceptOneEmptyRow
        ' Outside a transaction the configured ReaderCommandBehavior applies; inside one,
        ' CommandBehavior.Default is used.
        xCompaniesSelect3 = cmxCompaniesSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        ' Return the reader
        Return xCompaniesSelect3
    End Function
#End Region

	' Clean-up
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The flag turns repeated Dispose or Close calls into no-ops until the next Open.
        If Not Me.m_Disposed Then
            Me.m_Disposed = True

            ' Close the reader
            Try
                ' Nested Finally blocks make the connection close and the DataStore get disposed
                ' even if closing the reader throws.
                If xCompaniesSelect3 IsNot Nothing Then
                    xCompaniesSelect3.Close()
                End If
            Finally

                ' Close the connection
                Try
                    If connDefault IsNot Nothing Then
                        connDefault.Close()
                    End If
                Finally

                    ' Clean up
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        Me.Dispose()
    End Sub

    ' Property to get or set the Order Array
    Public Property Order() As ArrayList
        Get
            Return orderArray
        End Get
        Set(ByVal Value As ArrayList)
            orderArray = Value
        End Set
    End Property

    ' GetOrderString function
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim orderAttr As OrderAttribute
        Dim orderString As String = ""
        Dim sep As String = ""
        If ListOrder.Count > 0 Then
            sep = " ORDER BY "
        End If
        For Each orderAttr In ListOrder
            If orderAttr.OrderAttributeAscending = AscendingOrder Then
                orderString = orderString + sep + " " + orderAttr.OrderAttributeString
            Else
                orderString = orderString + sep + " " + orderAttr.OrderAttributeString + " DESC"
            End If
            sep = ", "
        Next
        ' Unlike the adapter's version, an empty list returns "" and TM1.[CompanyID] is never
        ' appended.
        Return orderString
    End Function

    ' Filter Property
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ' Init_order_Xcompanies
    Private Sub Init_order_Xcompanies()
        Order = New ArrayList()
    End Sub

    ' Define the enum with the list of attributes (used for ordering and filtering)
    Public Enum Attribute
        CompanyID
    End Enum

    ' List of attributes names (map between the enum and the attribute name)
    Private Shared attributeNames() As String = {"TM1.[CompanyID]"}

    ' Function to get the attribute name given an attribute
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

	' Cleanup
    Protected Sub Cleanup()
        ' Covers a Dispose that runs before any Open has made a DataStore.
        If dsDefault IsNot Nothing Then
            dsDefault.Dispose()
        End If
    End Sub

	' Initialize
    Private Sub Initialize()
        Me.m_Disposed = False
        Me.m_Closed = False
        scmdbuf = ""
        m_WhereString = ""

        ' Takes a transaction from the thread's named slot when none is set or the set one has no
        ' connection.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

#Region "Order Class Code"
    ' Class to store an Order
    ' Requires: Class Attribute Enum
    ' Some enhancements needed for filtering
    Public Class OrderAttribute
        ''' <summary>
        ''' Ordering item, same layout as in the adapter, with the column text looked up once from
        ''' attributeNames.
        ''' </summary>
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
#End Region

End Class
