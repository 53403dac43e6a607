' Runs a SQL Server query for one patient's stage rows, joined with their outcome and stage
' descriptions, and returns the open data reader to the caller. The constructor sets a default
' order of PatientStageID descending and builds the ORDER BY text from it. Open rebuilds that text
' from the current Order, creates a fresh data store and picks up a thread-held transaction when
' none usable is set. It then places Filter's text in the WHERE clause and executes. Dispose
' closes the reader, then the connection, then disposes the data store.
Imports System.Threading
Imports Deklarit.Data

Public Class vwPatientStageByPatientIDDataReader : Implements System.IDisposable 

    Public Sub New()
        MyBase.New()
        Init_order_Ptpatientstage()
        ' With the default order (ascending flag false), the forward clause is " ORDER BY
        ' TM1.[PatientStageID] DESC" and the reverse clause drops DESC.
        orderString = GetOrderString(Order, true)
        reverseOrderString = GetOrderString(Order, false)
    End Sub

    Private Sub init_reader()
        ' A store left by an earlier Open is disposed first, which closes its reader and
        ' connection, so the same object can be opened again.
        If dsDefault IsNot Nothing Then
            Dispose()
        End If
        ptPatientStageSelect3 = Nothing
        connDefault = Nothing
        Initialize()
        ' Recomputed here so an Order assigned after construction takes effect on the next Open.
        orderString = GetOrderString(Order, true)
        reverseOrderString = GetOrderString(Order, false)
        ' The slot name passed here is the same one Initialize reads to find an ambient
        ' transaction.
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        m_Disposed = false
        m_Closed = true
    End Sub

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    Public Function Open(longPatientID As Int32) As System.Data.IDataReader
        init_reader()
        m_Closed = false

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' filterString sits directly between WHERE and the PatientID test, so its text must join
        ' onto that test; when Filter was never set it is Nothing, which VB's & treats as empty.
        m_WhereString = " WHERE " & filterString & "  TM1.[PatientID] = @longPatientID"
        ' Inner joins drop any stage row whose OutcomeID or StageID has no match in ptOutcome or
        ' ptStage.
        scmdbuf = "SELECT TM1.[PatientStageID], TM1.[PatientID], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[StageID], T3.[StageDescription], TM1.[OutcomeID], T2.[OutcomeDescription], TM1.[PatientStageNote] FROM (([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 ON T3.[StageID] = TM1.[StageID])" & m_WhereString & " " & orderString & "  "
        cmptPatientStageSelect3 = connDefault.GetCommand(scmdbuf, false)
        ' Skips adding @longPatientID when the command already carries parameters, so it is never
        ' added twice.
        If cmptPatientStageSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientStageSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@longPatientID", DbType.Int32))
        End If
        cmptPatientStageSelect3.SetParameter(0, longPatientID)
        ' Or keeps the mask bits already set and adds RecordNotFound.
        cmptPatientStageSelect3.ErrorMask = cmptPatientStageSelect3.ErrorMask Or Deklarit.Data.ErrorMask.RecordNotFound
        ' Outside a transaction the configured reader behavior is used; inside one,
        ' CommandBehavior.Default is passed instead.
        ptPatientStageSelect3 = cmptPatientStageSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, System.Data.CommandBehavior.Default), System.Data.CommandBehavior))
        Return ptPatientStageSelect3
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' The flag is set before any closing, so repeated calls do nothing; the nested Finally
        ' blocks still close the connection and run Cleanup if closing the reader throws.
        If Not m_Disposed Then
            m_Disposed = true
            Try
                If ptPatientStageSelect3 IsNot Nothing Then ptPatientStageSelect3.Close()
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

    Private daCurrentTransaction As System.Data.IDbTransaction
    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As System.Collections.ArrayList
    Private scmdbuf As String
    Private m_WhereString As String
    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private dsDefault As Deklarit.Data.DataStore
    Private connDefault As Deklarit.Data.ReadWriteConnection
    Private cmptPatientStageSelect3 As Deklarit.Data.ReadWriteCommand
    Private ptPatientStageSelect3 As System.Data.IDataReader

    Public Property Order() As System.Collections.ArrayList
        Get
            Return orderArray
        End Get
        Set (ByVal Value As System.Collections.ArrayList)
            orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Example: [PatientStageID asc=false, PatientID asc=true] with AscendingOrder true gives "
    ''' ORDER BY  TM1.[PatientStageID] DESC,  TM1.[PatientID]"; an empty list gives "".
    ''' </summary>
    Public Shared Function GetOrderString (ListOrder As System.Collections.ArrayList, AscendingOrder As Boolean) As String
        Dim OrderAttr As OrderAttribute
        Dim order As String
        Dim orderby As String
        order = ""
        orderby = ""
        If ListOrder.Count > 0 Then
            orderby = " ORDER BY "
        End If
        For Each OrderAttr in ListOrder
            If OrderAttr.OrderAttributeAscending = AscendingOrder Then
                order = order + orderby + " " + OrderAttr.OrderAttributeString
            Else
                order = order + orderby + " " + OrderAttr.OrderAttributeString + " DESC"
            End If
            orderby = ", "
        Next
        Return order
    End Function

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get
        Set (ByVal Value As String)
            filterCondition = Value
            ' The raw condition and its transformed form are kept separately; Open uses only the
            ' transformed one.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    Private Sub Init_order_Ptpatientstage()
        Order = New System.Collections.ArrayList()
        Order.Add(New OrderAttribute(Attribute.PatientStageID, false))
    End Sub

    Enum Attribute
        PatientStageID
        PatientID
        PatientStageDate
        PatientStageDueDate
        StageID
        StageDescription
        OutcomeID
        OutcomeDescription
        PatientStageNote
    End Enum

    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(attributeName as Attribute, ascending as Boolean)
            OrderAttributeName = attributeName
            OrderAttributeAscending = ascending
            ' The enum's integer value indexes attributeNames, so the array must stay in the same
            ' order as Attribute.
            OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub

        Public Sub New(attributeName as Attribute)
            OrderAttributeName = attributeName
            OrderAttributeAscending = true
            OrderAttributeString = attributeNames(OrderAttributeName)
        End Sub
    End Class

    ''' <summary>
    ''' Entry n is the SQL column for Attribute value n, using the TM1, T2 and T3 aliases from
    ''' Open's query.
    ''' </summary>
    Private Shared attributeNames() As String = {
            "TM1.[PatientStageID]",
            "TM1.[PatientID]",
            "TM1.[PatientStageDate]",
            "TM1.[PatientStageDueDate]",
            "TM1.[StageID]",
            "T3.[StageDescription]",
            "TM1.[OutcomeID]",
            "T2.[OutcomeDescription]",
            "TM1.[PatientStageNote]"
            }

    Public Shared Function GetAttributeName(attribute As Attribute) As String
        Return attributeNames(CInt(attribute))
    End Function

    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()
        m_Disposed = false
        m_Closed = false
        scmdbuf = ""
        m_WhereString = ""
        ' When no transaction is set or it has no connection, the one held in the thread's named
        ' data slot is adopted; that slot may itself hold Nothing.
        If (Transaction is Nothing OrElse Transaction.Connection is Nothing) Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub

End Class
