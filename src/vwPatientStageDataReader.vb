Imports Deklarit.Data
Imports System.Data
Imports Deklarit.TL

Imports Deklarit.Utils

''' <summary>
''' Runs one SELECT over patient stages joined to outcome, stage, patient and site, and hands back
''' the open reader. This object owns the reader, connection and datastore until Close or Dispose.
''' </summary>
Public Class vwPatientStageDataReader
    Implements IDisposable

    Private daCurrentTransaction As IDbTransaction

    Private filterCondition As String
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList

    Private scmdbuf As String

    Private m_WhereString As String

    Private m_Disposed As Boolean
    Private m_Closed As Boolean

    Private lV8strFirs As String
    Private lV9strLast As String
    Private lV10strSit As String
    
    Private dsDefault As DataStore
    Private connDefault As ReadWriteConnection
    Private cmptPatientStageSelect3 As ReadWriteCommand
    Private ptPatientStageSelect3 As IDataReader

    ''' <summary>
    ''' Indexed by the Attribute enum value, so entries must stay in the same order as the enum and
    ''' the first 19 columns of the SELECT list.
    ''' </summary>
    Private Shared attributeNames() As String = {"TM1.[PatientStageID]", "TM1.[PatientID]", _
                "T4.[PatientFirstName]", "T4.[PatientLastName]", "T4.[PatientDOB]", _
                "T4.[PatientSex]", "T4.[PatientReferralDate]", "T4.[PatientSleepStudyDate]", _
                "T4.[PatientBMI]", "T4.[PatientAHI]", "T4.[PatientBerlinPos]", "T4.[PatientESS]", _
                "TM1.[PatientStageDate]", "TM1.[PatientStageDueDate]", "TM1.[StageID]", _
                "T3.[StageDescription]", "TM1.[OutcomeID]", "T2.[OutcomeDescription]", _
                "TM1.[PatientStageNote]"}

    ' Default Order is: PatientStageID
    Public Sub New()
        Init_order_Ptpatientstage()

        ' Set order string to default value
        orderString = GetOrderString(Me.Order, True)
        ' Order is re-read in init_reader, so Order changes made after construction still apply on
        ' the next Open.
        reverseOrderString = GetOrderString(Me.Order, False)
    End Sub

    ' Default Order is: PatientStageID
    Private Sub init_reader()
        ' Release anything left open by an earlier Open before its references are replaced.
        Dispose()
        ' Initialize clears m_Disposed, so an instance can be opened again after Dispose.
        Initialize()

        ' Set order string to default value
        orderString = GetOrderString(Me.Order, True)
        reverseOrderString = GetOrderString(Me.Order, False)

        ' Retrieving connection information from the inherited Data Dictionary
        dsDefault = New DataStore(New SqlServerHandler, _
                              "System.Data.SqlClient", _
                              Configuration.ConnectionString, _
                              DeklaritTransaction.TransactionSlotName)

        m_Disposed = False
        m_Closed = True
    End Sub

    ' Allows the object caller to set the transaction scope outside the class.

    Public Property Transaction() As System.Data.IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    ' This is a SELECT command. Different SELECT commands may be created based on
    ' different requirements; a required one has been included with its caller
    ' template for temporary use.

    Public Function Open(ByVal strFirstName As String, ByVal strLastName As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As IDataReader
        init_reader()

        m_Closed = False

        '' ''''' Open ptPatientStageSelect3 method starts here

        ' Obtain connection
        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        ' Create the command string, with the command text first
        ' and initialized if necessary (static).
        m_WhereString = " WHERE " + filterString + _
                        "  (T4.[PatientFirstName] like '%' + @strFirstName + '%') AND (T4.[PatientLastName] like '%' + @strLastName + '%') AND (T5.[SiteDescription] like '%' + @strSite + '%') AND (T4.[PatientIsActive] = @blnPatientIsActive)"

        ' The select list ends with SiteID, PatientIsActive and SiteDescription, which have no
        ' Attribute value, so they sit after the ordinals the enum covers.
        scmdbuf = "SELECT TM1.[PatientStageID], TM1.[PatientID], T4.[PatientFirstName], " + _
                  "T4.[PatientLastName], T4.[PatientDOB], T4.[PatientSex], T4.[PatientReferralDate], " + _
                  "T4.[PatientSleepStudyDate], T4.[PatientBMI], T4.[PatientAHI], T4.[PatientBerlinPos], " + _
                  "T4.[PatientESS], TM1.[PatientStageDate], TM1.[PatientStageDueDate], TM1.[StageID], " + _
                  "T3.[StageDescription], TM1.[OutcomeID], T2.[OutcomeDescription], " + _
                  "TM1.[PatientStageNote], T4.[SiteID], T4.[PatientIsActive], " + _
                  "T5.[SiteDescription] FROM (((([ptPatientStage] TM1 INNER JOIN [ptOutcome] T2 " + _
                  "ON T2.[OutcomeID] = TM1.[OutcomeID]) INNER JOIN [ptStage] T3 " + _
                  "ON T3.[StageID] = TM1.[StageID]) INNER JOIN [ptPatient] T4 " + _
                  "ON T4.[PatientID] = TM1.[PatientID]) INNER JOIN [ptSite] T5 " + _
                  "ON T5.[SiteID] = T4.[SiteID])" + _
                  m_WhereString + _
                  " " + _
                  orderString + _
                  "  "

        ' instantiate Command object
        cmptPatientStageSelect3 = connDefault.GetCommand(scmdbuf, False)

        ' Create parameters and set statement level configuration
        ' for command if empty (no parameters contained in array)
        ' -------------------------------------------------------
        If cmptPatientStageSelect3.IDbCommand.Parameters.Count = 0 Then
            ' Create parameters with command-specific configuration
            cmptPatientStageSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50 ) )
            ' Parameters are set by index below, so this Add order fixes indexes 0 to 3.
            cmptPatientStageSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50 ) )
            cmptPatientStageSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@strSite", DbType.AnsiString, 250 ) )
            cmptPatientStageSelect3.IDbCommand.Parameters.Add( dsDefault.GetDbParameter("@blnPatientIsActive", DbType.Boolean ) )
        End If

        ' set parameter values
        lV8strFirs = StringUtil.PadRight(StringUtil.RTrim(strFirstName), 50, "%")
        ' RTrim keeps trailing spaces from becoming required characters. Padding with % to the
        ' parameter size only adds wildcards: "Sm" becomes "Sm" plus 48 "%", and an empty value
        ' becomes all wildcards, matching any non-null name.
        lV9strLast = StringUtil.PadRight(StringUtil.RTrim(strLastName), 50, "%")
        lV10strSit = StringUtil.PadRight(StringUtil.RTrim(strSite), 250, "%")
        
        cmptPatientStageSelect3.SetParameter(0, lV8strFirs)
        cmptPatientStageSelect3.SetParameter(1, lV9strLast)
        cmptPatientStageSelect3.SetParameter(2, lV10strSit)
        cmptPatientStageSelect3.SetParameter(3, blnPatientIsActive)

        ' Set error mask: The table contains some nonconvertible fields,
        ' we don't want to get this warning
        cmptPatientStageSelect3.ErrorMask = CType((CType(cmptPatientStageSelect3.ErrorMask, Integer) _
                                                     Or CType(ErrorMask.IgnoreTypeCoercionErrors, Integer)), ErrorMask)

        ' Execute method and store output into private dataset
        ptPatientStageSelect3 = cmptPatientStageSelect3.ExecuteReader(CType(IIf(daCurrentTransaction Is Nothing, DeklaritPatientTracking.Configuration.ReaderCommandBehavior, CommandBehavior.Default), CommandBehavior))

        ' The caller reads from this reader but must call Close or Dispose on this object, not
        ' only on the reader, to release the connection and datastore.
        Return ptPatientStageSelect3

        '' ''''' Open ptPatientStageSelect3 method ends here
    End Function

    ''' <summary>
    ''' Expects Open to have run, since the reader, connection and datastore are created there.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Disposed Then
            ' Set before closing, so a second call does nothing.
            m_Disposed = True
            Try
                If ptPatientStageSelect3 IsNot Nothing Then ptPatientStageSelect3.Close()
            Finally
                ' The nested Finally blocks still close the connection and run Cleanup when an
                ' earlier Close throws.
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
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Items whose flag equals AscendingOrder get no DESC. The default order (PatientStageID,
    ''' False) therefore gives " ORDER BY  TM1.[PatientStageID] DESC" for True and no DESC for
    ''' False. An empty list returns "" and adds no ORDER BY. A Nothing list throws on Count.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
        Dim r As String = ""
        Dim s As String = ""

        If ListOrder.Count > 0 Then
            s = " ORDER BY "
        End If

        Dim orderItem As OrderAttribute
        For Each orderItem In ListOrder
            If orderItem.OrderAttributeAscending = AscendingOrder Then
                r = r + s + " " + orderItem.OrderAttributeString
            Else
                r = r + s + " " + orderItem.OrderAttributeString + " DESC"
            End If
            ' Every item after the first is joined with a comma instead of repeating ORDER BY.
            s = ", "
        Next
        Return r
    End Function

    ' The Filter property handles which records to include in the selection. Writing
    ' to the property populates a filter string, reading it returns the original
    ' filter expression.

    Public Property Filter() As String
        Get
            ' Returns the condition as given, not the composed string used in the WHERE clause.
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            filterCondition = Value
            filterString = QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ' Init_order initializes the default ORDER clause to the attribute values of the
    ' table's primary key, and sets the Order property.

    Private Sub Init_order_Ptpatientstage()
        Order = New ArrayList

        Order.Add(New OrderAttribute(Attribute.PatientStageID, False))
    End Sub

    ' The attributes are defined as constants, and named per type. Their values
    ' correspond to ordinal positions in the resultset ordering returned by all
    ' Select methods.

    Public Enum Attribute
        PatientStageID
        PatientID
        PatientFirstName
        PatientLastName
        PatientDOB
        PatientSex
        PatientReferralDate
        PatientSleepStudyDate
        PatientBMI
        PatientAHI
        PatientBerlinPos
        PatientESS
        PatientStageDate
        PatientStageDueDate
        StageID
        StageDescription
        OutcomeID
        OutcomeDescription
        PatientStageNote
    End Enum

    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

    ' Cleanup clears memory allocated for recurring members, primarily the
    ' datastore and connection handles.

    Protected Sub Cleanup()
        If dsDefault IsNot Nothing Then dsDefault.Dispose()
    End Sub

    ' The initialize subroutine assigns default values to used members.

    Private Sub Initialize()
        m_Disposed = False
        m_Closed = False
        scmdbuf = ""
        m_WhereString = ""
        lV8strFirs = ""
        lV9strLast = ""
        lV10strSit = ""

        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            ' A transaction set by the caller wins. Otherwise the one stored in the thread's named
            ' slot is used, if there is one.
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
        End If
    End Sub

    Public Class OrderAttribute
        Public OrderAttributeName As vwPatientStageDataReader.Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        Public Sub New(ByVal orderAttributeName As vwPatientStageDataReader.Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        Public Sub New(ByVal orderAttributeName As vwPatientStageDataReader.Attribute)
            Me.OrderAttributeName = orderAttributeName
            ' Defaults the flag to True, which GetOrderString renders without DESC for the main
            ' order.
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class
End Class
