Imports System.Threading
Imports Deklarit.Data

''' <summary>
''' One database transaction that every adapter and reader on this thread joins while it is open:
''' its ADO.NET transaction stays in the thread's named slot until Commit or Rollback ends it.
''' </summary>
Public Class DeklaritTransaction
    Implements IDeklaritTransaction

    Public Const TransactionSlotName As String = "DeklaritTransaction"

    Private m_Connection As IDbConnection
    Private m_Transaction As IDbTransaction

    Public Sub New()
        m_Connection = Configuration.GetConnection()
        Begin(m_Connection.BeginTransaction())
    End Sub

    Public Sub New(ByVal isolationLevel As IsolationLevel)
        m_Connection = Configuration.GetConnection()
        Begin(m_Connection.BeginTransaction(isolationLevel))
    End Sub

    Private Sub Begin(ByVal transaction As IDbTransaction)
        m_Transaction = transaction
        Thread.SetData(Thread.GetNamedDataSlot(TransactionSlotName), m_Transaction)
    End Sub

    Public Sub Commit() Implements IDeklaritTransaction.Commit
        m_Transaction.Commit()
        Finish()
    End Sub

    Public Sub Rollback() Implements IDeklaritTransaction.Rollback
        m_Transaction.Rollback()
        Finish()
    End Sub

    Private Sub Finish()
        Thread.SetData(Thread.GetNamedDataSlot(TransactionSlotName), Nothing)
        m_Connection.Close()
    End Sub

End Class
