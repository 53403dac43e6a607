' Opens a forward-only reader over active ptSite rows whose SiteDescription equals a given value,
' ordered from Order and with any Filter condition added. Open first calls init_reader, which
' disposes any earlier reader, connection and data store and then creates a fresh data store. The
' returned IDataReader stays tied to that connection until Close or Dispose, which closes the
' reader, then the connection, then the data store.
Imports System
Imports System.Resources
Imports System.Collections
Imports System.Data
Imports System.Data.SqlTypes
Imports Deklarit.Data
Imports System.Data.Common
Imports Microsoft.VisualBasic
Imports System.Threading

Public Class vwSiteBySiteDescriptionDataReader
   Implements IDisposable

   ''' <summary>
   ''' The column text is resolved from attributeNames when the entry is constructed.
   ''' </summary>
   Public Class OrderAttribute
	Public OrderAttributeName As Attribute
	Public OrderAttributeAscending As Boolean
	Public OrderAttributeString As String


    Public Sub New ( ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
           MyBase.New()
           Me.OrderAttributeName = orderAttributeName
           Me.OrderAttributeAscending = orderAttributeAscending
           OrderAttributeString = vwSiteBySiteDescriptionDataReader.attributeNames(CType(OrderAttributeName, Integer))
    End Sub

    Public Sub New ( ByVal orderAttributeName As Attribute)
           MyBase.New()
           Me.OrderAttributeName = orderAttributeName
           Me.OrderAttributeAscending = True
           OrderAttributeString = vwSiteBySiteDescriptionDataReader.attributeNames(CType(OrderAttributeName, Integer))
    End Sub

	End Class


	''' <summary>
	''' Used by Open for the read-write connection; Initialize takes the thread's transaction when
	''' this is empty or has no connection.
	''' </summary>
	Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
	Private filterString As String
	Private filterStringCond As String
	Private orderString As String
	Private reverseOrderString As String
	Private orderArray As ArrayList

	Private scmdbuf As String
	Private m_WhereString As String
    ''' <summary>
    ''' m_Disposed is cleared by each Open and set by Dispose, so resources are released once per
    ''' opened reader.
    ''' </summary>
    Private m_Disposed, m_Closed As Boolean
	Private dsDefault As DataStore
	Private connDefault As ReadWriteConnection
	Private cmptSiteSelect3 As ReadWriteCommand
	Private ptSiteSelect3 As IDataReader

    Private Shared attributeNames As String() = {"TM1.[SiteID]"}

    Public Sub New()
		MyBase.New()
		Init_order_Ptsite()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
	End Sub

    Private Sub init_reader()
        ' A reader left open by an earlier Open is disposed first, releasing its reader,
        ' connection and data store before new ones are made.
        If Not m_Disposed AndAlso Not dsDefault Is Nothing Then
            Me.Dispose()
        End If
        ptSiteSelect3 = Nothing
        connDefault = Nothing
        Initialize()

        ' Recomputed here, so Order changes made before an Open apply to it.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = False
        m_Closed = True

    End Sub

    Public Property Transaction() As IDbTransaction
        Get
            Return (Me.daCurrentTransaction)
        End Get
        Set(ByVal Value As IDbTransaction)
            Me.daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(ByVal strSiteDescription As String) As IDataReader
        Me.init_reader()

        m_Closed = False

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        m_WhereString = " WHERE " & filterString & "  (TM1.[SiteIsActive] = 1) AND (TM1.[SiteDescription] = @strSiteDescription)"
		' filterString must be set through Filter before Open to be included.
		scmdbuf = "SELECT TM1.[SiteID], TM1.[SiteIsActive], TM1.[SiteDescription] FROM [ptSite] TM1" & m_WhereString & " " & orderString & "  "
		cmptSiteSelect3 = connDefault.GetCommand(scmdbuf, False)
		If cmptSiteSelect3.IDbCommand.Parameters.Count = 0 Then
			cmptSiteSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSiteDescription", DbType.AnsiString, 50))
		End If
		cmptSiteSelect3.SetParameter(0, strSiteDescription)
		cmptSiteSelect3.ErrorMask = cmptSiteSelect3.ErrorMask Or Deklarit.Data.ErrorMask.NoDataFound
		' Outside a transaction the configured reader behaviour is used; inside one,
		' CommandBehavior.Default leaves the connection open when the reader closes.
		ptSiteSelect3 = cmptSiteSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

        ' The caller owns this reader until Close or Dispose on this object closes it and the
        ' connection.
        Open = ptSiteSelect3

    End Function


    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                ' The nested Finally blocks still close the connection and dispose the data store
                ' if closing the reader throws.
                If Not ptSiteSelect3 Is Nothing Then ptSiteSelect3.Close()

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
        Me.Dispose()
    End Sub

	Public Property Order() As ArrayList
		Get
			Return Me.orderArray
		End Get
		Set(ByVal Value As ArrayList)
			Me.orderArray = Value
		End Set
	End Property


	''' <summary>
	''' Unlike the adapter's version, no SiteID key is appended, so an empty Order gives an empty
	''' string and no ORDER BY clause.
	''' </summary>
	Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
		Dim s As String = ""
		Dim sOrderSep As String = ""
		If ListOrder.Count > 0 Then
			sOrderSep = " ORDER BY "
		End If
        For Each Att As OrderAttribute In ListOrder
            If Att.OrderAttributeAscending = AscendingOrder Then
                s = s & sOrderSep & " " & Att.OrderAttributeString
            Else
                s = s & sOrderSep & " " & Att.OrderAttributeString & " DESC"
            End If
            sOrderSep = ", "
        Next
		Return s
	End Function

	Public Property Filter() As String
		Get
			Return (Me.filterCondition)
		End Get
		Set(ByVal Value As String)
			Me.filterCondition = Value
			Me.filterString = QueryHelper.AddFilterString(Me.filterCondition)
		End Set
	End Property


	Private Sub Init_order_Ptsite()
		Order = New ArrayList
	End Sub


	Public Shared Function GetAttributeName(ByVal attribute As vwSiteBySiteDescriptionDataReader.Attribute) As String
		Return (attributeNames(attribute))
    End Function

    Protected Sub Cleanup()
        If Not dsDefault Is Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        Me.m_Disposed = False
        Me.m_Closed = False

		scmdbuf = ""
		m_WhereString = ""

        ' A transaction with a live connection is kept; otherwise the thread's named slot supplies
        ' one, possibly Nothing.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData( _
                     Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
		End If

    End Sub


	Public Enum Attribute
        SiteID
    End Enum


End Class
