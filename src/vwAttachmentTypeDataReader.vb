' Opens a forward-only IDataReader over xAttachmentType rows that contain a description substring
' and match an active flag, and leaves row handling to the caller. Open first calls init_reader,
' which disposes any earlier reader state, resets fields through Initialize, rebuilds the ORDER BY
' text from Order and creates a fresh DataStore. Open then builds the SELECT on a read-write
' connection and executes it. The returned reader stays tied to this object's connection and
' store, so the caller must call Close or Dispose here when done.
Option Strict On
Option Explicit On

Imports DeklaritLibrary
Imports Deklarit.Data
Imports Deklarit.Utils


Public Class vwAttachmentTypeDataReader
	Implements System.IDisposable

	'Attributes
	Dim daCurrentTransaction As IDbTransaction

    ''' <summary>
    ''' filterCondition keeps the raw Filter text; filterString is the QueryHelper form spliced into
    ''' the WHERE clause.
    ''' </summary>
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    Private scmdbuf As String
    Private m_WhereString As String
    ''' <summary>
    ''' m_Disposed makes Dispose run only once per Open, and init_reader sets it back to False.
    ''' </summary>
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    ' Variables for PAV
    Private lV8strAtta As String

    ''' <summary>
    ''' A new store is created on every Open and disposed by Cleanup.
    ''' </summary>
    Dim dsDefault As DataStore

    ' For read only, dsDefault and connDefault are the same
    Dim connDefault As ReadWriteConnection

    Dim cmxAttachmentTypeSelect3 As ReadWriteCommand
    Dim xAttachmentTypeSelect3 As IDataReader

	''REGION Constructor
    Public Sub New()
        MyBase.new()
        ' GenXAS
        Init_order_Xattachmenttype()
        ' Order starts empty, so both strings are empty until the caller adds keys before the next
        ' Open.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub
    Private Sub init_reader()
        ' Any earlier reader, connection and store are released before new state is built, so
        ' reopening the same object does not leave them open.
        If Not dsDefault Is Nothing Then Dispose()
        Me.Initialize()
        ' GenXAS
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Me.dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

        Me.m_Disposed = False
        Me.m_Closed = True
    End Sub
	''ENDREGION Constructor

	''REGION Accessors
	Public Property Transaction() As IDbTransaction
		Get
			Return Me.daCurrentTransaction
		End Get
		Set(ByVal Value As IDbTransaction)
			Me.daCurrentTransaction = Value
		End Set
	End Property
	''ENDREGION Accessors

	''REGION Open
    Public Function Open(ByVal strAttachmentTypeDescription As String, ByVal blnIsActive As Boolean) As IDataReader
        Me.init_reader()
        Me.m_Closed = False

        ' The current transaction, possibly Nothing, is passed in so the query can run within it.
        Me.connDefault = Me.dsDefault.GetReadWriteConnection(daCurrentTransaction)


        ' filterString comes first, ahead of the two fixed conditions; the LIKE wraps the
        ' parameter in '%' so the description may occur anywhere.
        Me.m_WhereString = " WHERE " & filterString & "  (TM1.[AttachmentTypeDescription] like " & _
                            "'%' + @strAttachmentTypeDescription + '%') AND (TM1.[AttachmentTypeIsActive]" & _
                            " = @blnIsActive)"
        ' With an empty Order, orderString is empty and no ORDER BY is added, so the server
        ' decides the row order.
        Me.scmdbuf = "SELECT TM1.[AttachmentTypeID], TM1.[AttachmentTypeDescription], TM1.[AttachmentTypeIsAc" & _
            "tive] FROM [xAttachmentType] TM1" & Me.m_WhereString & " " & orderString & "  "
        Me.cmxAttachmentTypeSelect3 = Me.connDefault.GetCommand(Me.scmdbuf, False)
        ' Set Parameters
        ' Add MultiSelect objects
        If Me.cmxAttachmentTypeSelect3.IDbCommand.Parameters.Count = 0 Then
            Me.cmxAttachmentTypeSelect3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@strAttachmentTypeDescription", DbType.AnsiString, 50))
            Me.cmxAttachmentTypeSelect3.IDbCommand.Parameters.Add(Me.dsDefault.GetDbParameter("@blnIsActive", DbType.Boolean))
        End If
        ' Right-trimmed and padded with '%' to 50 characters; an empty description becomes 50 '%'
        ' and matches every row.
        Me.lV8strAtta = StringUtil.PadRight(StringUtil.RTrim(strAttachmentTypeDescription), 50, "%")
        Me.cmxAttachmentTypeSelect3.SetParameter(0, Me.lV8strAtta)
        Me.cmxAttachmentTypeSelect3.SetParameter(1, blnIsActive)
        Me.cmxAttachmentTypeSelect3.ErrorMask = Me.cmxAttachmentTypeSelect3.ErrorMask Or ErrorMask.DoesNotExistOk

        ' Execute Select statement
        Me.xAttachmentTypeSelect3 = Me.cmxAttachmentTypeSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        ' The reader is returned open; it ran with Configuration.ReaderCommandBehavior when no
        ' transaction is set and with CommandBehavior.Default otherwise.
        Open = Me.xAttachmentTypeSelect3
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Nested Try/Finally blocks make each release step run even if an earlier one throws:
        ' first the reader, then the connection, then the data store.
        If Not Me.m_Disposed Then
            Me.m_Disposed = True
            Try
                If Not Me.xAttachmentTypeSelect3 Is Nothing Then Me.xAttachmentTypeSelect3.Close()
            Finally
                Try
                    If Not Me.connDefault Is Nothing Then Me.connDefault.Close()
                Finally
                    Cleanup()
                End Try
            End Try
        End If
    End Sub

    Public Sub Close()
        ' Close and Dispose are the same operation.
        Me.Dispose()
    End Sub

    '***************************************************************************
    ' Holds the array list representing the current order by clause
    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    '***************************************************************************
    ' Utility function
    ' Generates the order string to be inserted in ORDER BY clauses
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, _
                                          ByVal AscendingOrder As Boolean) As String
        Dim attrib As OrderAttribute
        Dim strOrder As String = ""
        Dim firstSort As String = ""

        If ListOrder.Count > 0 Then
            firstSort = " ORDER BY "
        End If

        For Each attrib In ListOrder
            ' Add this attribute only if the order is what we want
            If attrib.OrderAttributeAscending = AscendingOrder Then
                strOrder = strOrder + firstSort + " " + attrib.OrderAttributeString
            Else
                strOrder = strOrder + firstSort + " " + attrib.OrderAttributeString + " DESC"
            End If
            ' Always use ", " after the first sort token
            firstSort = ", "
        Next

        ' No key is appended here, so an empty Order gives an empty string; any key whose
        ' direction differs from AscendingOrder gets DESC.
        Return strOrder
    End Function
    ''ENDREGION Close
    ' Filter related properties

    '***************************************************************************
    ' ReadOnly Filter property
    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set(ByVal value As String)
            filterCondition = value
            ' The new filter takes effect on the next Open.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    '***************************************************************************
    ' Default order sub
    Private Sub Init_order_Xattachmenttype()
        Me.Order = New ArrayList

    End Sub

    '***************************************************************************
    ' Holds the name of the attributes of the table
    Shared attributeNames() As String = New String() {"TM1.[AttachmentTypeID]", _
                                                      "TM1.[AttachmentTypeDescription]"}
    ' Utility function
    ' Gets the attribute name 
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        ' Values outside 0 and 1 throw IndexOutOfRangeException.
        Return CType(attributeNames(CType(attribute, Integer)), String)
    End Function


	''REGION Cleanup
	Protected Sub Cleanup()
		' The guard is needed because Dispose can run before any Open has created a store.
		If Not Me.dsDefault Is Nothing Then Me.dsDefault.Dispose()
    End Sub
	''ENDREGION Cleanup


    ''REGION Initialize
    Private Sub Initialize()

        ' init_reader sets m_Closed to True right after this, and Open sets it to False again.
        Me.m_Disposed = False
        Me.m_Closed = False
        Me.scmdbuf = ""
        Me.m_WhereString = ""
        Me.lV8strAtta = ""
        ' GenXAS
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' A transaction with no connection is replaced by the one held in the thread's named
            ' slot, which may be Nothing.
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub
    ''ENDREGION Initialize

    ''REGION Order attributes structure
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, _
                       ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The column text is resolved from the enum value once, at construction.
            Me.OrderAttributeString = attributeNames(CType(OrderAttributeName, Integer))
        End Sub
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(CType(OrderAttributeName, Integer))
        End Sub
    End Class
    ''ENDREGION Order attributes structure

    Public Enum Attribute As Integer
        ''' <summary>
        ''' These values index attributeNames, so their order must match that array.
        ''' </summary>
        AttachmentTypeID = 0
        AttachmentTypeDescription = 1
    End Enum

End Class
