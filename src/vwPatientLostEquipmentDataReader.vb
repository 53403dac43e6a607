Imports System.Configuration
Imports System.Collections
Imports System.Data.SqlClient
Imports Deklarit.Data
Imports System.Threading

''' <summary>
''' Runs a read-only query that lists patient therapy records whose equipment due date falls before
''' a given date, joined to the matching patient and machine rows, and returns an open data reader
''' to the caller. Callers may set Filter and Order before calling Open. Open rebuilds the data
''' store and order clauses, builds the SQL from the filter text, the due-date test and the ORDER BY
''' clause, binds the date and executes. The reader, connection and data store live in fields and
''' are released together by Dispose or Close, so the returned reader is unusable after either. The
''' transaction comes from the Transaction property or else from a thread-local named slot.
''' </summary>
Public Class vwPatientLostEquipmentDataReader
    Implements IDisposable
    Private daCurrentTransaction As IDbTransaction
    Dim filterCondition As String

    Dim filterString As String
    Dim filterStringCond As String

    Dim orderString As String
    Dim reverseOrderString As String
    Dim orderArray As ArrayList

    Dim scmdbuf As String
    Dim m_WhereString As String

    Dim m_Disposed, m_Closed As Boolean

    Dim dsDefault As DataStore
    Dim connDefault As ReadWriteConnection

    Dim cmptPatientTherapyInfoSelect3 As ReadWriteCommand
    Dim ptPatientTherapyInfoSelect3 As IDataReader


    Public Sub New()
        Init_order_Ptpatienttherapyinfo()
        ' Order is still an empty list here, so both clauses start as empty strings; init_reader
        ' recomputes them on every Open.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

    End Sub

    Private Sub init_reader()

        Initialize()

        ' Recomputing at open time lets changes made to Order after construction reach the query.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        ' A fresh store is created per Open and released by Cleanup when the reader is disposed.
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)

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

    Public Function Open(ByVal dCurrentDate As Date) As IDataReader
        ' Releases the previous reader, connection and store before reuse; init_reader then clears
        ' m_Disposed so the next Dispose acts again.
        If dsDefault IsNot Nothing Then
            Dispose()
        End If
        init_reader()
        m_Closed = False


        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' The filter text is spliced in verbatim directly ahead of the due-date test, which is
        ' strict, so a due date equal to dCurrentDate is excluded; only the date is bound as a
        ' parameter.
        m_WhereString = " WHERE " & filterString & "  TM1.[PatientTherapyEquipmentDueDate] < @dCurrentDate"
        scmdbuf = "SELECT TM1.[PatientTherapyInfoID], TM1.[PatientID], T3.[PatientFirstName], T3.[PatientLastName], T3.[PatientDOB], T2.[MachineName], TM1.[PatientTherapyMask], TM1.[PatientTherapyChinstrap], TM1.[PatientTherapyInfoDate], TM1.[MachineID], TM1.[PatientTherapyEquipmentDueDate] FROM (([ptPatientTherapyInfo] TM1 INNER JOIN [ptMachine] T2 ON T2.[MachineID] = TM1.[MachineID]) INNER JOIN [ptPatient] T3 ON T3.[PatientID] = TM1.[PatientID])" + m_WhereString + " " + orderString + "  "
        cmptPatientTherapyInfoSelect3 = connDefault.GetCommand(scmdbuf, False)

        ' The guard keeps the date parameter from being added twice when the command already has
        ' one; index 0 below refers to it.
        If cmptPatientTherapyInfoSelect3.IDbCommand.Parameters.Count = 0 Then
            cmptPatientTherapyInfoSelect3.IDbCommand.Parameters.Add( _
                dsDefault.GetDbParameter( _
                    "@dCurrentDate", _
                    DbType.Date _
                    ) _
                )
        End If
        cmptPatientTherapyInfoSelect3.SetParameterDateObject(0, dCurrentDate)
        cmptPatientTherapyInfoSelect3.ErrorMask = cmptPatientTherapyInfoSelect3.ErrorMask Or ErrorMask.NoDataModified

        ' The command behavior depends on whether a transaction is present: the configured reader
        ' behavior without one, CommandBehavior.Default with one.
        ptPatientTherapyInfoSelect3 = cmptPatientTherapyInfoSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))
        Return ptPatientTherapyInfoSelect3

    End Function

    ''' <summary>
    ''' m_Disposed is set first so repeated calls do nothing, and the nested Finally blocks make the
    ''' connection close and the store cleanup run even if closing the reader throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            m_Disposed = True
            Try
                If ptPatientTherapyInfoSelect3 IsNot Nothing Then ptPatientTherapyInfoSelect3.Close()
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
    ''' For [PatientLastName ascending, PatientDOB descending], True yields " ORDER BY
    ''' T3.[PatientLastName],  T3.[PatientDOB] DESC" and False flips each direction; an empty list
    ''' gives "".
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim strOrder As String = ""
        Dim separatorString As String = ""
        Dim iOrderAttributes As OrderAttribute

        If ListOrder.Count > 0 Then
            separatorString = " ORDER BY "
        End If
        For Each iOrderAttributes In ListOrder
            If iOrderAttributes.OrderAttributeAscending = AscendingOrder Then
                strOrder &= separatorString & " " & iOrderAttributes.OrderAttributeString
            Else
                strOrder &= separatorString & " " & iOrderAttributes.OrderAttributeString & " DESC"
            End If
            separatorString = ", "
        Next

        Return strOrder
    End Function

    Public Property Filter() As String
        Get
            Return filterCondition
        End Get

        Set(ByVal Value As String)
            filterCondition = Value
            ' The converted filter is cached at assignment, so Open uses whatever was set last.
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set

    End Property


    Private Sub Init_order_Ptpatienttherapyinfo()
        Order = New ArrayList
    End Sub

    ''' <summary>
    ''' Looks the column up by the enum's integer value.
    ''' </summary>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    Private Sub Initialize()

        m_Disposed = False
        m_Closed = False

        scmdbuf = ""

        m_WhereString = ""

        ' Falls back to the thread's named slot when no transaction is set or the current one no
        ' longer has a connection, as happens once a transaction is completed.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot( _
                                DeklaritTransaction.TransactionSlotName)), _
                                IDbTransaction)
        End If


    End Sub

    ''' <summary>
    ''' The SQL column text is resolved once in the constructor, so it follows OrderAttributeName
    ''' only as it was at creation.
    ''' </summary>
    Public Class OrderAttribute
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        ' default is that the sorting is ascending to this element
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            OrderAttributeAscending = True
            OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

    End Class

    ''' <summary>
    ''' Each value is an index into attributeNames, so the two must stay in the same order.
    ''' </summary>
    Public Enum Attribute As Integer
        PatientID = 0
        PatientFirstName = 1
        PatientLastName = 2
        PatientDOB = 3
        MachineName = 4
        PatientTherapyMask = 5
        PatientTherapyChinstrap = 6
        PatientTherapyInfoDate = 7
    End Enum

    ''' <summary>
    ''' Entries use the table aliases of the query in Open: TM1 for therapy info, T2 for machine, T3
    ''' for patient.
    ''' </summary>
    Private Shared attributeNames() As String = New String() { _
            "TM1.[PatientID]", _
            "T3.[PatientFirstName]", _
            "T3.[PatientLastName]", _
            "T3.[PatientDOB]", _
            "T2.[MachineName]", _
            "TM1.[PatientTherapyMask]", _
            "TM1.[PatientTherapyChinstrap]", _
            "TM1.[PatientTherapyInfoDate]"}

End Class
