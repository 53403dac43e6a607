' Searches patients joined to their site by partial first name, last name, stage, outcome and site
' description, plus an exact active flag, and hands the open IDataReader to the caller. Open
' resets state through init_reader and Initialize, creates a fresh DataStore, builds the WHERE and
' ORDER BY text, binds six parameters and runs the query. Sort order comes from the Order list of
' OrderAttribute entries, which GetOrderString turns into SQL, and extra conditions come from
' Filter. The caller must call Close or Dispose to close the reader and connection and dispose the
' store.
Imports Deklarit.Data

Public Class vwPatientDataReader
	Implements IDisposable

       
#Region "Initialization"
       ''' <summary>
       ''' Transaction passed to GetReadWriteConnection; when empty or finished, Initialize replaces
       ''' it with the one stored in the thread's named data slot.
       ''' </summary>
       Private daCurrentTransaction As IDbTransaction
       Private filterCondition As String
       ''' <summary>
       ''' SQL produced from filterCondition by QueryHelper.AddFilterString and placed straight
       ''' after WHERE; if Filter was never set it is Nothing, which VB string concatenation treats
       ''' as empty.
       ''' </summary>
       Private filterString As String
       Private filterStringCond As String
       Private orderString As String
       Private reverseOrderString As String
       Private orderArray As ArrayList

       Private scmdbuf As String
       Private m_WhereString As String
       ' true if close/dispose have been called 
       Private m_Disposed As Boolean
       Private m_Closed As Boolean
       ''' <summary>
       ''' Search values after trimming and '%' padding, kept so the bound parameter values stay
       ''' referenced until the next Initialize.
       ''' </summary>
       Private lV8strFirs As String
       Private lV9strLast As String
       Private lV10strSta As String
       Private lV11strOut As String
       Private lV12strSit As String


       ''' <summary>
       ''' Starts with an empty Order, so both order strings are empty until entries are added.
       ''' </summary>
       Public Sub New()
		Init_order_Ptpatient()
		orderString = GetOrderString(Order, True)
		reverseOrderString = GetOrderString(Order, False)
       End Sub

       ''' <summary>
       ''' Calling Open again on the same instance first disposes the previous reader, connection
       ''' and store. Initialize then sets m_Disposed back to False, which Dispose had set to True.
       ''' </summary>
       Private Sub init_reader()
           If Not m_Disposed AndAlso dsDefault IsNot Nothing Then Me.Dispose()
           Me.Initialize()

           ' Recomputed on every Open so entries added to Order after construction take effect.
           orderString = GetOrderString(Order, True)
           reverseOrderString = GetOrderString(Order, False)

           ' A new store is needed each time because Dispose, through Cleanup, has disposed the
           ' previous one.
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

#End Region


       Private dsDefault As DataStore
       Private connDefault As ReadWriteConnection

       Private cmptPatientSelect3 As ReadWriteCommand
       Private ptPatientSelect3 As IDataReader

       ''' <summary>
       ''' ptPatient lookup by First and Last Name
       ''' </summary>
       Public Function Open(ByVal strFirstName As String, ByVal strLastName As String, ByVal strStage As String, ByVal strOutcome As String, ByVal strSite As String, ByVal blnPatientIsActive As Boolean) As IDataReader
           Call init_reader()

           m_Closed = False

           connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

           ' Each text criterion is wrapped in '%' on both sides, so it matches anywhere in the
           ' column; only PatientIsActive must match exactly.
           m_WhereString = " WHERE " + filterString + " " + " (TM1.[PatientFirstName] like '%' + @strFirstName + '%') AND (TM1.[PatientLastName] like '%' + @strLastName + '%') AND (TM1.[PatientCurrentStage] like '%' + @strStage + '%') AND (TM1.[PatientCurrentStageOutcome] like '%' + @strOutcome + '%') AND (T2.[SiteDescription] like '%' + @strSite + '%') AND (TM1.[PatientIsActive] = @blnPatientIsActive)"

           scmdbuf = "SELECT TM1.[PatientID], TM1.[PatientFirstName], TM1.[PatientLastName], TM1.[PatientDOB], TM1.[PatientSex], TM1.[PatientReferralDate], T2.[SiteDescription], TM1.[PatientSleepStudyDate], TM1.[PatientBMI], TM1.[PatientESS], TM1.[PatientBerlinPos], TM1.[PatientAHI], TM1.[PatientCurrentStage], TM1.[PatientCurrentStageOutcome], TM1.[PatientNotes], TM1.[PatientIsActive], TM1.[PatientTherapyInfoSymptoms], TM1.[PatientTherapyInfoMachineName], TM1.[PatientTherapyInfoMachineSerial], TM1.[SiteID] FROM ([ptPatient] TM1 INNER JOIN [ptSite] T2 ON T2.[SiteID] = TM1.[SiteID])" & m_WhereString & " " & orderString & "  "

           cmptPatientSelect3 = connDefault.GetCommand(scmdbuf, False)

           ' Parameters are added only when the command has none, so a command that already
           ' carries them gets no duplicates; their order must match SetParameter indexes 0 to 5.
           If cmptPatientSelect3.IDbCommand.Parameters.Count = 0 Then
               cmptPatientSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strFirstName", DbType.AnsiString, 50))
               cmptPatientSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strLastName", DbType.AnsiString, 50))
               cmptPatientSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strStage", DbType.AnsiString, 250))
               cmptPatientSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strOutcome", DbType.AnsiString, 250))
               cmptPatientSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSite", DbType.AnsiString, 50))
               cmptPatientSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnPatientIsActive", DbType.Boolean))
           End If

           ' Example: "Ann  " trims to "Ann", then gets '%' appended up to the 50-character
           ' parameter size, so it still matches any first name containing "Ann"; an empty value
           ' becomes all '%' and matches any non-null name.
           lV8strFirs = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strFirstName), 50, "%")
           lV9strLast = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strLastName), 50, "%")
           lV10strSta = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strStage), 250, "%")
           lV11strOut = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strOutcome), 250, "%")
           lV12strSit = Deklarit.Utils.StringUtil.PadRight(Deklarit.Utils.StringUtil.RTrim(strSite), 50, "%")

           cmptPatientSelect3.SetParameter(0, lV8strFirs)
           cmptPatientSelect3.SetParameter(1, lV9strLast)
           cmptPatientSelect3.SetParameter(2, lV10strSta)
           cmptPatientSelect3.SetParameter(3, lV11strOut)
           cmptPatientSelect3.SetParameter(4, lV12strSit)
           cmptPatientSelect3.SetParameter(5, blnPatientIsActive)

           cmptPatientSelect3.ErrorMask = cmptPatientSelect3.ErrorMask Or ErrorMask.EOFExpected
           ' Without a transaction the configured reader behavior is used; inside a transaction
           ' CommandBehavior.Default is used, so the configured behavior never applies to a
           ' connection the transaction shares.
           ptPatientSelect3 = cmptPatientSelect3.ExecuteReader(IIf(daCurrentTransaction Is Nothing, Configuration.ReaderCommandBehavior, CommandBehavior.Default))

           ' The reader stays open on connDefault; closing it alone leaves the connection and
           ' store open until Close or Dispose is called here.
           Return ptPatientSelect3
       End Function

       ' 
       ' Dispose: close and dispose reader
       ' 
       Public Sub Dispose() Implements System.IDisposable.Dispose
           ' Makes a repeated Dispose or Close a no-op until the next Open resets the flag.
           If Me.m_Disposed Then Return

           Me.m_Disposed = True

           ' Nested Finally blocks ensure the connection is closed and the store disposed even
           ' when closing the reader throws.
           Try
               If ptPatientSelect3 IsNot Nothing Then ptPatientSelect3.Close()
           Finally
               Try
                   If connDefault IsNot Nothing Then connDefault.Close()
               Finally
                   Me.Cleanup()
               End Try
           End Try
       End Sub

       ' 
       ' Close: close and dispose reader
       ' 
       Public Sub Close()
           Me.Dispose()
       End Sub

#Region "Order"
       Public Property Order() As ArrayList
           Get
               Return orderArray
           End Get
           Set(ByVal Value As ArrayList)
               orderArray = Value
           End Set
       End Property

       ''' <summary>
       ''' Each entry whose direction equals AscendingOrder is emitted plainly and the others get
       ''' DESC. For example, [FirstName ascending, DOB descending] with True gives " ORDER BY
       ''' TM1.[PatientFirstName],  TM1.[PatientDOB] DESC", while False reverses both directions. An
       ''' empty list returns "".
       ''' </summary>
       Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
           Dim aattrib As vwPatientDataReader.OrderAttribute
           Dim mbuf As String = ""
           Dim sbuf As String = ""

           If ListOrder.Count > 0 Then
               sbuf = " ORDER BY "
           End If

           For Each aattrib In ListOrder
               If aattrib.OrderAttributeAscending = AscendingOrder Then
                   mbuf = mbuf & sbuf & " " & aattrib.OrderAttributeString
               Else
                   mbuf = mbuf & sbuf & " " & aattrib.OrderAttributeString & " DESC"
               End If
               ' The first entry follows " ORDER BY " and later ones follow a comma.
               sbuf = ", "
           Next

           Return mbuf
       End Function

#End Region

#Region "Filter"
       Public Property Filter() As String
           Get
               Return filterCondition
           End Get
           Set(ByVal Value As String)
               filterCondition = Value
               ' The SQL form is rebuilt on each set, so it only reaches a query through a later
               ' Open.
               filterString = QueryHelper.AddFilterString(filterCondition)
           End Set
       End Property
#End Region

       Private Sub Init_order_Ptpatient()
           Me.Order = New ArrayList
       End Sub


       ''' <summary>
       ''' Each value is used as an index into attributeNames, so its position must match the array
       ''' entry for the same column.
       ''' </summary>
       Public Enum Attribute
           PatientID = 0
           PatientFirstName
           PatientLastName
           PatientDOB
           PatientSex
           PatientReferralDate
           SiteDescription
           PatientSleepStudyDate
           PatientBMI
           PatientESS
           PatientBerlinPos
           PatientAHI
           PatientCurrentStage
           PatientCurrentStageOutcome
           PatientNotes
           PatientIsActive
           PatientTherapyInfoSymptoms
           PatientTherapyInfoMachineName
           PatientTherapyInfoMachineSerial

       End Enum

       ''' <summary>
       ''' One sort key for Order; the column's SQL text is resolved once, at construction, from
       ''' attributeNames.
       ''' </summary>
       Public Class OrderAttribute
           Public OrderAttributeName As Attribute 'N.B. Attribute enumerator is in this class
           Public OrderAttributeAscending As Boolean
           Public OrderAttributeString As String

           Public Sub New(ByVal attributeName As Attribute, ByVal ascending As Boolean)
               Me.OrderAttributeName = attributeName
               Me.OrderAttributeAscending = ascending
               Me.OrderAttributeString = vwPatientDataReader.attributeNames(Me.OrderAttributeName)
           End Sub

           Public Sub New(ByVal attributeName As Attribute)
               Me.OrderAttributeName = attributeName
               ' With no direction given, the key sorts ascending.
               Me.OrderAttributeAscending = True
               Me.OrderAttributeString = vwPatientDataReader.attributeNames(Me.OrderAttributeName)
           End Sub
       End Class

       Public Shared Function GetAttributeName(ByVal attributeValue As Attribute) As String
           Return vwPatientDataReader.attributeNames(attributeValue)
       End Function

       ''' <summary>
       ''' Column expressions using the TM1 and T2 aliases from Open's FROM clause, listed in
       ''' Attribute enum order.
       ''' </summary>
       Private Shared attributeNames As String() = {
       "TM1.[PatientID]",
       "TM1.[PatientFirstName]",
       "TM1.[PatientLastName]",
       "TM1.[PatientDOB]",
       "TM1.[PatientSex]",
       "TM1.[PatientReferralDate]",
       "T2.[SiteDescription]",
       "TM1.[PatientSleepStudyDate]",
       "TM1.[PatientBMI]",
       "TM1.[PatientESS]",
       "TM1.[PatientBerlinPos]",
       "TM1.[PatientAHI]",
       "TM1.[PatientCurrentStage]",
       "TM1.[PatientCurrentStageOutcome]",
       "TM1.[PatientNotes]",
       "TM1.[PatientIsActive]",
       "TM1.[PatientTherapyInfoSymptoms]",
       "TM1.[PatientTherapyInfoMachineName]",
       "TM1.[PatientTherapyInfoMachineSerial]"
       }

       ' 
       ' Cleanup 
       ' 
       ' Dispose ADO objects, should never throw exception
       ' 
       Protected Sub Cleanup()
           ' Releases only the store; the reader and connection are closed in Dispose before this
           ' runs.
           If dsDefault IsNot Nothing Then dsDefault.Dispose()
       End Sub

       ' 
       ' Initialize
       '	Initialize instance members not handled by .NET Framework (I.e. not reference members)
       ' 
       Private Sub Initialize()
           ' Clears per-query state left by an earlier Open before a new query is built.
           m_Disposed = False
           m_Closed = False

           scmdbuf = ""
           m_WhereString = ""

           lV8strFirs = ""
           lV9strLast = ""
           lV10strSta = ""
           lV11strOut = ""
           lV12strSit = ""

           'The transaction may have been set either through 
           'client-side demarcation (i.e. pre code) or using 
           'transaction.generate 
           If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
               ' An ADO.NET transaction whose Connection is Nothing has already been committed or
               ' rolled back, so it is replaced by the one stored in the thread's named data slot.
               Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
           End If
       End Sub

   End Class
