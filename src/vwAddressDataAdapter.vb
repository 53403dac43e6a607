' Loads one company's addresses into the xAddresses table of a vwAddressDataSet, with each address
' joined to its suburb, state, postcode, country and address type names; Update throws, so the
' adapter only reads. The company-id Fill and FillPage methods reset per-call state, store the
' company id in both fillDataParameters and AV8intComp, rebuild the ORDER BY text from Order, and
' then call executePrivate. executePrivate builds one of three SQL shapes, runs it on a DataStore
' connection (on the transaction's connection when one is set), and copies each reader row into a
' typed row. Filter, Order and Transaction persist between calls and feed every query. The
' overloads without a company id reuse the value left in fillDataParameters by an earlier call,
' and throw ArgumentException when there is none.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports Microsoft.Practices.EnterpriseLibrary.Security
Imports Microsoft.Practices.EnterpriseLibrary.PolicyInjection

Imports Deklarit.Utils
Imports Deklarit.Data


Imports System.Resources
Imports DeklaritLibrary
Imports DeklaritLibrary.Constants

Public Class vwAddressDataAdapter
    Implements IDataAdapter, IvwAddressDataAdapter

   ''' <summary>
   ''' Every Fill and FillPage entry point assigns this before executePrivate runs, because
   ''' executePrivate and AddRowXaddresses write their rows into it.
   ''' </summary>
   Dim vwAddressSet As vwAddressDataSet      'data set to which the Fill methods will add rows

   ''' <summary>
   ''' Initialize may replace this with the transaction held in the thread's named data slot, so a
   ''' transaction started elsewhere on the same thread is picked up.
   ''' </summary>
   Private daCurrentTransaction As IDbTransaction      'Current transaction

   ''' <summary>
   ''' Holds the raw text given to Filter; filterString holds the form produced by
   ''' QueryHelper.AddFilterString, which is spliced into the WHERE clauses.
   ''' </summary>
   Private filterCondition As String
   Private filterString As String
   Private filterStringCond As String

   ''' <summary>
   ''' These strings are rebuilt from Order on every fill, so changes made to Order after
   ''' construction apply to the next query.
   ''' </summary>
   Private orderString As String
   Private reverseOrderString As String

   ''' <summary>
   ''' With the default order of CompanyID ascending, orderString becomes " ORDER BY
   ''' TM1.[CompanyID], TM1.[AddressID]" and the reverse string becomes " ORDER BY  TM1.[CompanyID]
   ''' DESC, TM1.[AddressID]".
   ''' </summary>
   Public Sub New()
       Init_order_Xaddresses()
       orderString = GetOrderString(Order, True)
       reverseOrderString = GetOrderString(Order, False)
   End Sub

   ''' <summary>
   ''' Builds an ORDER BY clause from a list of OrderAttribute items; each item in the list must be
   ''' an OrderAttribute, or the For Each cast fails.
   ''' </summary>
   Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String
       Dim result As String = ""
       Dim sep As String = ""
       If ListOrder.Count > 0 Then
           sep = " ORDER BY "
       End If

       For Each orderAttrib As OrderAttribute In ListOrder
           ' When AscendingOrder is True, each attribute keeps its own direction. When it is
           ' False, each direction is flipped: ascending attributes get DESC and descending
           ' attributes lose it.
           If orderAttrib.OrderAttributeAscending = AscendingOrder Then
               result = result & sep & " " & orderAttrib.OrderAttributeString
           Else
               result = result & sep & " " & orderAttrib.OrderAttributeString & " DESC"
           End If
           sep = ", "
       Next
       ' AddressID is appended as a final key, so rows that tie on the other keys still come out
       ' in a fixed order; the paging query relies on this for stable page boundaries. An empty
       ' list gives " ORDER BY TM1.[AddressID]", and the appended key never gets DESC.
       If Not result.Contains("TM1.[AddressID]") Then result = result & If(result = "", " ORDER BY ", ", ") & "TM1.[AddressID]"
       Return result
   End Function

   ''' <summary>
   ''' The setter discards its value, so the action is always Passthrough.
   ''' </summary>
   Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements IDataAdapter.MissingMappingAction
       Get
           Return System.Data.MissingMappingAction.Passthrough
       End Get
       Set(ByVal Value As System.Data.MissingMappingAction)
       End Set
   End Property

   ''' <summary>
   ''' The setter discards its value, so the action is always Ignore.
   ''' </summary>
   Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements IDataAdapter.MissingSchemaAction
       Get
           Return System.Data.MissingSchemaAction.Ignore
       End Get
       Set(ByVal Value As System.Data.MissingSchemaAction)
       End Set
   End Property

   ''' <summary>
   ''' Returns a new empty collection on each call, so any mapping added to it is lost.
   ''' </summary>
   Public ReadOnly Property TableMappings() As ITableMappingCollection Implements IDataAdapter.TableMappings
       Get
           Dim mappings As New DataTableMappingCollection()
           Return mappings
       End Get
   End Property

   ''' <summary>
   ''' Ignores schemaType and leaves the DataSet unchanged; it returns its existing tables as an
   ''' array, which is empty when the set has no tables.
   ''' </summary>
   Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements IDataAdapter.FillSchema
       Dim result As DataTable()
       ReDim result(dataSet.Tables.Count - 1)
       dataSet.Tables.CopyTo(result, 0)
       Return result
   End Function

   Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update
       Throw New InvalidOperationException()
   End Function

   Private fillDataParameters() As DbParameter
   Public Overridable Function GetFillParameters() As IDataParameter() Implements IDataAdapter.GetFillParameters
       ' Creates the single Int32 parameter through the SqlClient provider factory on first use
       ' and reuses it afterwards; its Value stays unset until SetFillParameters or the caller
       ' assigns it.
       If fillDataParameters Is Nothing Then
           Dim pa As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
           Dim paramintCompanyID As DbParameter = pa.CreateParameter
           paramintCompanyID.ParameterName = "intCompanyID"
           paramintCompanyID.DbType = DbType.Int32

           fillDataParameters = New DbParameter() {paramintCompanyID}

       End If
       Return fillDataParameters
   End Function

   ''' <summary>
   ''' Stores the company id where the Fill and FillPage overloads without a company id can read it
   ''' back.
   ''' </summary>
   Private Sub SetFillParameters(ByVal intCompanyID As Integer)

       If fillDataParameters Is Nothing Then
           GetFillParameters()
       End If
       fillDataParameters(0).Value = intCompanyID


   End Sub
   ''' <summary>
   ''' Returns the number of rows loaded.
   ''' </summary>
   Public Overridable Function Fill(ByVal dataSet As vwAddressDataSet, ByVal intCompanyID As Integer) As Integer Implements IvwAddressDataAdapter.Fill
       ' The table may already hold rows, so the row count is measured before the fill and the
       ' method returns only the number of rows added.
       Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

       ' Initialize zeroes AV8intComp, so the company id must be assigned after this call and not
       ' before.
       Initialize()
       vwAddressSet = CType(dataSet, vwAddressDataSet)
       SetFillParameters(intCompanyID)
       AV8intComp = intCompanyID
       orderString = GetOrderString(Order, True)
       reverseOrderString = GetOrderString(Order, False)

       Try


           ' A maxRows of -1 selects the unpaged query, and the row counter in executePrivate can
           ' never reach -1, so every matching row is read.
           executePrivate(0, -1)

       Finally
           ' The Finally block disposes the data store even when the query throws.
           Cleanup()

       End Try
       Return dataSet.Tables(0).Rows.Count - rowsBefore

   End Function

   ''' <summary>
   ''' startRow is the number of ordered rows to skip and maxRows is the page size; for example,
   ''' (20, 10) loads rows 21 to 30.
   ''' </summary>
   Public Overridable Function FillPage(ByVal dataSet As vwAddressDataSet, ByVal intCompanyID As Integer, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAddressDataAdapter.FillPage
       Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

       Initialize()
       vwAddressSet = CType(dataSet, vwAddressDataSet)
       SetFillParameters(intCompanyID)
       AV8intComp = intCompanyID
       orderString = GetOrderString(Order, True)
       reverseOrderString = GetOrderString(Order, False)

       Try


           executePrivate(startRow, maxRows)

       Finally
           Cleanup()

       End Try
       Return dataSet.Tables(0).Rows.Count - rowsBefore

   End Function


   ''' <summary>
   ''' Does not call Initialize, so it uses only a Transaction already set on the property. It also
   ''' stores the company id, so a later Fill without a company id uses this one.
   ''' </summary>
   Public Overridable Function GetRecordCount(ByVal intCompanyID As Integer) As Integer Implements IvwAddressDataAdapter.GetRecordCount


       Dim returnValue As Integer

       Try
           SetFillParameters(intCompanyID)
           returnValue = GetInternalRecordCount(intCompanyID)

       Finally
           Cleanup()

       End Try
       Return returnValue


   End Function

   ''' <summary>
   ''' Holds the result of the most recent count query.
   ''' </summary>
   Private m_RecordCount As Integer
   Private connxAddressesSelect1 As ReadOnlyConnection
   Private cmxAddressesSelect1 As ReadOnlyCommand
   Private xAddressesSelect1 As IDataReader

   Private Function GetInternalRecordCount(ByVal intCompanyID As Integer) As Integer

       ' Inside a transaction the count runs on the transaction's connection, as the data query does.
       If Not daCurrentTransaction Is Nothing Then
           ' Inside a transaction the count runs on the transaction's own connection, so it sees
           ' the transaction's uncommitted rows.
           connxAddressesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
       Else
           connxAddressesSelect1 = dsDefault.GetReadOnlyConnection()
       End If
       ' The count uses the same joins, filter and company test as the data query, so paging
       ' arithmetic matches the rows actually selectable; a Nothing filterString concatenates as
       ' empty text.
       Dim whereCondition As String = " WHERE " & filterString & "  TM1.[CompanyID] = @intCompanyID"
       scmdbuf = "SELECT COUNT(*) FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID])" + whereCondition + "  "
       cmxAddressesSelect1 = connxAddressesSelect1.GetCommand(scmdbuf, False)
       ' Adds @intCompanyID only when the command has no parameters yet, so position 0 always
       ' exists for SetParameter and is never added twice.
       If cmxAddressesSelect1.IDbCommand.Parameters.Count = 0 Then cmxAddressesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int32))
       cmxAddressesSelect1.SetParameter(0, intCompanyID)
       cmxAddressesSelect1.ErrorMask = cmxAddressesSelect1.ErrorMask Or CType(1, ErrorMask)

       xAddressesSelect1 = cmxAddressesSelect1.FetchData()

       ' A DBNull count is treated as zero rows.
       If xAddressesSelect1.IsDBNull(0) Then
           m_RecordCount = 0
       Else
           m_RecordCount = xAddressesSelect1.GetInt32(0)
       End If
       ' The reader and connection are closed here because executePrivate calls this method in the
       ' middle of its own work and goes on to use its own connection.
       xAddressesSelect1.Close()
       dsDefault.CloseConnection(connxAddressesSelect1)

       Return m_RecordCount

   End Function


   ' this Fill method wraps all other Fill methods
   Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Fill, IvwAddressDataAdapter.Fill

       ' A typed set is filled directly. Any other DataSet is filled through a new
       ' vwAddressDataSet that is then merged in, and the row count of that new set is returned.
       vwAddressSet = TryCast(dataSet, vwAddressDataSet)
       If Not vwAddressSet Is Nothing Then
           Return Fill(vwAddressSet)

       Else
           vwAddressSet = New vwAddressDataSet
           Fill(vwAddressSet)
           dataSet.Merge(vwAddressSet)

           Return vwAddressSet.Tables(0).Rows.Count

       End If
   End Function


   ' this FillPage method wraps all other FillPage methods
   Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAddressDataAdapter.FillPage

       ' Same routing as the untyped Fill, but passing the page bounds through.
       vwAddressSet = TryCast(dataSet, vwAddressDataSet)
       If Not vwAddressSet Is Nothing Then
           Return FillPage(vwAddressSet, startRow, maxRows)

       Else

           vwAddressSet = New vwAddressDataSet
           FillPage(vwAddressSet, startRow, maxRows)
           dataSet.Merge(vwAddressSet)
           Return vwAddressSet.Tables(0).Rows.Count

       End If
   End Function

   ' this method implements the above wrapper methods
   Public Overridable Function Fill(ByVal dataSet As vwAddressDataSet) As Integer Implements IvwAddressDataAdapter.Fill
       ' Needs a company id already stored by an earlier call or by setting
       ' GetFillParameters()(0).Value; for example, after Fill(ds, 7), calling Fill(ds) loads
       ' company 7 again and appends those rows.
       Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

       ' The stored value is read back through ToString and Integer.Parse, so a value that does
       ' not parse as an Integer throws here.
       If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then

           Fill(dataSet, Integer.Parse(fillDataParameters(0).Value.ToString()))

       Else
           Throw New ArgumentException()

       End If
       Return dataSet.Tables(0).Rows.Count - rowsBefore

   End Function

   ' this method implements the above wrapper methods
   Public Overridable Function FillPage(ByVal dataSet As vwAddressDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwAddressDataAdapter.FillPage
       Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count


       If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then

           FillPage(dataSet, Integer.Parse(fillDataParameters(0).Value.ToString()), startRow, maxRows)

       Else
           Throw New ArgumentException()

       End If
       Return dataSet.Tables(0).Rows.Count - rowsBefore
   End Function


   Private connxAddressesSelect2 As ReadOnlyConnection
   Private cmxAddressesSelect2 As ReadOnlyCommand
   Private xAddressesSelect2 As IDataReader

   ''' <summary>
   ''' Runs the query for AV8intComp and appends rows to vwAddressSet; callers must set both first,
   ''' as the Fill and FillPage methods do.
   ''' </summary>
   Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)


       If Not daCurrentTransaction Is Nothing Then
           connxAddressesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
       Else
           connxAddressesSelect2 = dsDefault.GetReadOnlyConnection()
       End If


       ' The filter text goes ahead of the company test, and the same WHERE text is reused at
       ' every level of the paged query.
       m_WhereString = " WHERE " & filterString & "  TM1.[CompanyID] = @intCompanyID"
       ' A negative maxRows means no paging; a maxRows of zero yields no rows, because the read
       ' loop stops before the first row.
       If maxRows >= 0 Then
           ' The first page needs no rows skipped, so a plain TOP with the ORDER BY is enough.
           If startRow = 0 Then


               scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[AddressID], T6.[AddressTypeName], TM1.[AddressLine1], TM1.[AddressLine2], T2.[SuburbName], T4.[PostcodeNumber], T3.[StateName], T5.[CountryName], TM1.[AddressTypeID], TM1.[SuburbID], TM1.[StateID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID])" & m_WhereString & "" & orderString & ""
           Else
               ' m_WhereString always begins with WHERE at this point, so the separator comes out
               ' as AND.
               If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                   sWhereSep = " WHERE "
               Else
                   sWhereSep = " AND "
               End If
               Dim rowcount As Integer
               ' The count call overwrites scmdbuf, so the paged SQL must be built after it, as it
               ' is below.
               rowcount = GetInternalRecordCount(AV8intComp)
               ' Clamps the page to the rows that exist. With 25 rows: startRow 20 and maxRows 10
               ' give 5, startRow 30 gives 0, and with 40 rows the result is the full 10.
               m_TopRowCount = CType(IIf(rowcount >= (startRow + maxRows), maxRows, IIf(rowcount >= startRow, rowcount - startRow, 0)), Integer)
               ' A page that starts at or past the last row returns without running the data
               ' query.
               If m_TopRowCount = 0 Then Exit Sub


               ' The innermost TOP startRow selects the AddressIDs to skip, the middle TOP maxRows
               ' selects the next ids in the same order, and the outer query loads full rows for
               ' those ids and sorts them again; all three levels must share orderString for the
               ' pages to line up.
               scmdbuf = "SELECT TM1.[AddressID], T6.[AddressTypeName], TM1.[AddressLine1], TM1.[AddressLine2], T2.[SuburbName], T4.[PostcodeNumber], T3.[StateName], T5.[CountryName], TM1.[AddressTypeID], TM1.[SuburbID], TM1.[StateID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID]) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[AddressID]  FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID])" & m_WhereString & "" & sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[AddressID]  FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID])" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
           End If
       Else


           scmdbuf = "SELECT TM1.[AddressID], T6.[AddressTypeName], TM1.[AddressLine1], TM1.[AddressLine2], T2.[SuburbName], T4.[PostcodeNumber], T3.[StateName], T5.[CountryName], TM1.[AddressTypeID], TM1.[SuburbID], TM1.[StateID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID] FROM ((((([xAddresses] TM1 INNER JOIN [xSuburbs] T2 ON T2.[SuburbID] = TM1.[SuburbID]) INNER JOIN [xStates] T3 ON T3.[StateID] = TM1.[StateID]) INNER JOIN [xPostcodes] T4 ON T4.[PostcodeID] = TM1.[PostcodeID]) INNER JOIN [xCountries] T5 ON T5.[CountryID] = TM1.[CountryID]) INNER JOIN [xAddressTypes] T6 ON T6.[AddressTypeID] = TM1.[AddressTypeID])" & m_WhereString & "" & orderString & " "
       End If
       cmxAddressesSelect2 = connxAddressesSelect2.GetCommand(scmdbuf, False)
       If cmxAddressesSelect2.IDbCommand.Parameters.Count = 0 Then cmxAddressesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@intCompanyID", DbType.Int32))
       ' AV8intComp must already hold the company id; Initialize resets it to zero.
       cmxAddressesSelect2.SetParameter(0, AV8intComp)
       cmxAddressesSelect2.ErrorMask = cmxAddressesSelect2.ErrorMask Or CType(1, ErrorMask)

       ' The loop reads the current row before advancing, so it relies on FetchData leaving the
       ' reader on the first row with HasMoreRows set to match.
       xAddressesSelect2 = cmxAddressesSelect2.FetchData()


       Dim Counter As Integer
       Counter = 0
       ' The Counter test stops a paged read at maxRows; with -1 it never matches, so the loop
       ' runs until the reader is exhausted.
       While cmxAddressesSelect2.HasMoreRows AndAlso Counter <> maxRows
           ' Column ordinals 0 to 13 follow the SELECT list order, which all three query shapes
           ' share; reordering the select list means renumbering these reads.
           m_AddressID = dsDefault.Db.GetInt64(xAddressesSelect2, 0, m__AddressIDIsNull)
           m_AddressTypeName = dsDefault.Db.GetString(xAddressesSelect2, 1, m__AddressTypeNameIsNull)
           m_AddressLine1 = dsDefault.Db.GetString(xAddressesSelect2, 2, m__AddressLine1IsNull)
           m_AddressLine2 = dsDefault.Db.GetString(xAddressesSelect2, 3, m__AddressLine2IsNull)
           m_SuburbName = dsDefault.Db.GetString(xAddressesSelect2, 4, m__SuburbNameIsNull)
           m_PostcodeNumber = dsDefault.Db.GetString(xAddressesSelect2, 5, m__PostcodeNumberIsNull)
           m_StateName = dsDefault.Db.GetString(xAddressesSelect2, 6, m__StateNameIsNull)
           m_CountryName = dsDefault.Db.GetString(xAddressesSelect2, 7, m__CountryNameIsNull)
           m_AddressTypeID = dsDefault.Db.GetInt64(xAddressesSelect2, 8, m__AddressTypeIDIsNull)
           m_SuburbID = dsDefault.Db.GetInt64(xAddressesSelect2, 9, m__SuburbIDIsNull)
           m_StateID = dsDefault.Db.GetInt64(xAddressesSelect2, 10, m__StateIDIsNull)
           m_PostcodeID = dsDefault.Db.GetInt64(xAddressesSelect2, 11, m__PostcodeIDIsNull)
           m_CountryID = dsDefault.Db.GetInt64(xAddressesSelect2, 12, m__CountryIDIsNull)
           m_CompanyID = dsDefault.Db.GetInt64(xAddressesSelect2, 13, m__CompanyIDIsNull)


           m_SuburbName = dsDefault.Db.GetString(xAddressesSelect2, 4, m__SuburbNameIsNull)
           m_StateName = dsDefault.Db.GetString(xAddressesSelect2, 6, m__StateNameIsNull)
           m_PostcodeNumber = dsDefault.Db.GetString(xAddressesSelect2, 5, m__PostcodeNumberIsNull)
           m_CountryName = dsDefault.Db.GetString(xAddressesSelect2, 7, m__CountryNameIsNull)
           m_AddressTypeName = dsDefault.Db.GetString(xAddressesSelect2, 1, m__AddressTypeNameIsNull)

           ' Each value is written as DBNull when its null flag is set; IIf evaluates both
           ' branches, so the value field is boxed either way.
           rowxAddresses = vwAddressSet.xAddresses.NewxAddressesRow()
           rowxAddresses("AddressID") = IIf(m__AddressIDIsNull, System.Convert.DBNull, m_AddressID)
           rowxAddresses("AddressTypeName") = IIf(m__AddressTypeNameIsNull, System.Convert.DBNull, m_AddressTypeName)
           rowxAddresses("AddressLine1") = IIf(m__AddressLine1IsNull, System.Convert.DBNull, m_AddressLine1)
           rowxAddresses("AddressLine2") = IIf(m__AddressLine2IsNull, System.Convert.DBNull, m_AddressLine2)
           rowxAddresses("SuburbName") = IIf(m__SuburbNameIsNull, System.Convert.DBNull, m_SuburbName)
           rowxAddresses("PostcodeNumber") = IIf(m__PostcodeNumberIsNull, System.Convert.DBNull, m_PostcodeNumber)
           rowxAddresses("StateName") = IIf(m__StateNameIsNull, System.Convert.DBNull, m_StateName)
           rowxAddresses("CountryName") = IIf(m__CountryNameIsNull, System.Convert.DBNull, m_CountryName)
           rowxAddresses("AddressTypeID") = IIf(m__AddressTypeIDIsNull, System.Convert.DBNull, m_AddressTypeID)
           rowxAddresses("CompanyID") = IIf(m__CompanyIDIsNull, System.Convert.DBNull, m_CompanyID)
           ' Adds the row to the table and marks it unchanged.
           AddRowXaddresses()
           Counter = Counter + 1
           cmxAddressesSelect2.HasMoreRows = xAddressesSelect2.Read()
       End While
       ' On the path that reaches here, the reader, then the connection, then the data store are
       ' released, in that order.
       xAddressesSelect2.Close()
       dsDefault.CloseConnection(connxAddressesSelect2)

       Cleanup()
   End Sub


   Protected Sub Cleanup()
       dsDefault.Dispose()
   End Sub

   ''' <summary>
   ''' Created once per adapter instance, using the same transaction slot name that Initialize reads
   ''' from the thread.
   ''' </summary>
   Dim dsDefault As New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)


   ''' <summary>
   ''' AcceptChanges leaves loaded rows in the Unchanged state, so they do not appear as pending
   ''' inserts in the dataset.
   ''' </summary>
   Private Sub AddRowXaddresses()
       vwAddressSet.xAddresses.AddxAddressesRow(rowxAddresses)
       rowxAddresses.AcceptChanges()
   End Sub


   ''' <summary>
   ''' The getter returns the raw text; the transformed text takes effect on the next fill or count.
   ''' </summary>
   Public Property Filter() As String Implements IvwAddressDataAdapter.Filter
       Get
           Return filterCondition
       End Get
       Set(ByVal Value As String)
           filterCondition = Value
           filterString = QueryHelper.AddFilterString(filterCondition)
       End Set
   End Property

   ''' <summary>
   ''' When set, both the count query and the data query run on this transaction's connection and
   ''' pass the transaction along.
   ''' </summary>
   Public Property Transaction() As IDbTransaction
       Get
           Return daCurrentTransaction
       End Get
       Set(ByVal Value As IDbTransaction)
           daCurrentTransaction = Value
       End Set
   End Property

   Private orderArray As ArrayList
   ''' <summary>
   ''' Must not be Nothing before a fill, since GetOrderString reads its Count; items are applied in
   ''' list order.
   ''' </summary>
   Public Property Order() As ArrayList
       Get
           Return orderArray
       End Get
       Set(ByVal Value As ArrayList)
           orderArray = Value
       End Set
   End Property

   ''' <summary>
   ''' Pairs a sortable column with a direction; the SQL column text is looked up once, at
   ''' construction, from attributeNames by the enum's ordinal.
   ''' </summary>
   Public Class OrderAttribute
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

   ''' <summary>
   ''' Sets the default sort to CompanyID ascending; GetOrderString adds AddressID after it.
   ''' </summary>
   Private Sub Init_order_Xaddresses()

       Order = New ArrayList
       Order.Add(New OrderAttribute(Attribute.CompanyID, True))


   End Sub

   ''' <summary>
   ''' Each member's ordinal indexes attributeNames, so members and array entries must stay in the
   ''' same order; for example, SuburbName is 5, which maps to "T2.[SuburbName]".
   ''' </summary>
   Public Enum Attribute
       CompanyID
       AddressID
       AddressTypeName
       AddressLine1
       AddressLine2
       SuburbName
       PostcodeNumber
       StateName
       CountryName
       AddressTypeID
   End Enum

   ''' <summary>
   ''' The TM1 and T2 to T6 prefixes are the table aliases used in the joins of every query in this
   ''' class.
   ''' </summary>
   Private Shared attributeNames() As String = New String() {"TM1.[CompanyID]", "TM1.[AddressID]", "T6.[AddressTypeName]", "TM1.[AddressLine1]", "TM1.[AddressLine2]", "T2.[SuburbName]", "T4.[PostcodeNumber]", "T3.[StateName]", "T5.[CountryName]", "TM1.[AddressTypeID]"}
   Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
       Return attributeNames(attribute)
   End Function


   Private resourceManager As System.Resources.ResourceManager
   Private resourceManagerTables As System.Resources.ResourceManager

   ''' <summary>
   ''' Company id used by executePrivate; the Fill and FillPage methods set it after Initialize has
   ''' zeroed it.
   ''' </summary>
   Private AV8intComp As Integer
   ''' <summary>
   ''' Shared SQL buffer that both the count query and the data query overwrite.
   ''' </summary>
   Private scmdbuf As String
   Private m_WhereString As String


   Private sWhereSep As String         'WHERE or AND seperator
   Private m_TopRowCount As Integer    'rest of number of records


   ''' <summary>
   ''' Each column has a null flag and a value field; the Db getters set the flag through their
   ''' third argument, and the row copy reads both.
   ''' </summary>
   Private m__AddressIDIsNull As Boolean
   Private m_AddressID As Long

   Private m__AddressTypeNameIsNull As Boolean
   Private m_AddressTypeName As String

   Private m__AddressLine1IsNull As Boolean
   Private m_AddressLine1 As String

   Private m__AddressLine2IsNull As Boolean
   Private m_AddressLine2 As String

   Private m__SuburbNameIsNull As Boolean
   Private m_SuburbName As String

   Private m__PostcodeNumberIsNull As Boolean
   Private m_PostcodeNumber As String

   Private m__StateNameIsNull As Boolean
   Private m_StateName As String

   Private m__CountryNameIsNull As Boolean
   Private m_CountryName As String

   Private m__AddressTypeIDIsNull As Boolean
   Private m_AddressTypeID As Long

   Private m__SuburbIDIsNull As Boolean
   Private m_SuburbID As Long

   Private m__StateIDIsNull As Boolean
   Private m_StateID As Long

   Private m__PostcodeIDIsNull As Boolean
   Private m_PostcodeID As Long

   Private m__CountryIDIsNull As Boolean
   Private m_CountryID As Long

   Private m__CompanyIDIsNull As Boolean
   Private m_CompanyID As Long

   Private rowxAddresses As vwAddressDataSet.xAddressesRow

   ''' <summary>
   ''' Resets all per-row and per-query fields before a fill, so values from a previous call cannot
   ''' leak into the next one.
   ''' </summary>
   Private Sub Initialize()
       resourceManager = Deklarit.Utils.ResourceManager.Instance
       resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
       AV8intComp = 0
       scmdbuf = ""
       m_WhereString = ""
       m_RecordCount = 0
       sWhereSep = ""
       m_TopRowCount = 0
       m__AddressIDIsNull = False
       m_AddressID = 0L
       m__AddressTypeNameIsNull = False
       m_AddressTypeName = ""
       m__AddressLine1IsNull = False
       m_AddressLine1 = ""
       m__AddressLine2IsNull = False
       m_AddressLine2 = ""
       m__SuburbNameIsNull = False
       m_SuburbName = ""
       m__PostcodeNumberIsNull = False
       m_PostcodeNumber = ""
       m__StateNameIsNull = False
       m_StateName = ""
       m__CountryNameIsNull = False
       m_CountryName = ""
       m__AddressTypeIDIsNull = False
       m_AddressTypeID = 0L
       m__SuburbIDIsNull = False
       m_SuburbID = 0L
       m__StateIDIsNull = False
       m_StateID = 0L
       m__PostcodeIDIsNull = False
       m_PostcodeID = 0L
       m__CountryIDIsNull = False
       m_CountryID = 0L
       m__CompanyIDIsNull = False
       m_CompanyID = 0L
       ' Falls back to the transaction stored in the current thread's named data slot when none is
       ' set or the set one has no connection; when the slot is empty, Transaction stays Nothing
       ' and queries open their own connection.
       If Me.Transaction Is Nothing OrElse Me.Transaction.Connection Is Nothing Then Me.Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
   End Sub

End Class
