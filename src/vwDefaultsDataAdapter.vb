' Loads rows of the xDefaults table whose DefaultKey contains a search key into the typed
' vwDefaultsDataSet, either all at once or one page at a time, and counts such rows. Each keyed
' Fill or FillPage resets state with Initialize, stores the key both in the cached fill parameter
' and in AV8strKey, rebuilds the ORDER BY text from Order, then runs executePrivate, which builds
' the SQL, copies rows into the set and disposes the DataStore through Cleanup. The Filter text
' and the optional Transaction, taken from a thread data slot when unset, shape every query. The
' IDataAdapter members are kept minimal: Update throws, and neither schema nor table mappings are
' read.
Imports System.Data.Common
Imports System.Resources
Imports System.Text
Imports Deklarit.Data
Imports Deklarit.Utils

Public Class vwDefaultsDataAdapter
  Implements System.Data.IDataAdapter, IvwDefaultsDataAdapter

#Region "Order Members"

  'For the default, empty array passed to Order Property
  Private orderArray As ArrayList

  'For Ascending filter
  Private orderString As String

  'For Descending filter - used only on SQL server cursor
  Private reverseOrderString As String

  ''' <summary>
  ''' Its members are used as indexes into attributeNames, so DefaultID is 0, DefaultKey 1 and
  ''' DefaultValue 2; a new member needs a matching entry there at the same position.
  ''' </summary>
  Public Enum Attribute
    DefaultID
    DefaultKey
    DefaultValue
  End Enum

  'must be the same order as ATTRIBUTE enum
  Private Shared attributeNames() As String = {
   "TM1.[DefaultID]", _
   "TM1.[DefaultKey]", _
   "TM1.[DefaultValue]" _
    }
    
  ''' <summary>
  ''' Pairs a column with a sort direction; the SQL column text is looked up once in the
  ''' constructor, so changing OrderAttributeName afterwards does not change OrderAttributeString,
  ''' which is what GetOrderString uses.
  ''' </summary>
  Public Class OrderAttribute

    '''  Where
    '''    Set orderAttributeAscending to True for ascending, False for descending
    '''    Set orderAttributeName to the Attribute enum for the table/attribute pair
    Public Sub New( _
      ByVal orderAttributeName As Attribute, _
      ByVal orderAttributeAscending As Boolean _
      )
      MyBase.New()

      Me.OrderAttributeName = orderAttributeName
      Me.OrderAttributeAscending = orderAttributeAscending

      OrderAttributeString = attributeNames(CType(Me.OrderAttributeName, Integer))

    End Sub

    '''   The default sort order is assumed to be ascending.  
    Public Sub New( orderAttributeName as Attribute)
      MyBase.New()

      Me.OrderAttributeName = orderAttributeName
      Me.OrderAttributeAscending = true

      OrderAttributeString = attributeNames(CType(orderAttributeName, Integer))
          
    End Sub
    
    Public OrderAttributeName As Attribute
    Public OrderAttributeAscending As Boolean

    ' This is internal storage for the string
    Public OrderAttributeString As String

  End Class


#Region "public GetOrderString"

  ' Get SQL server syntax equivalent to the ArrayList of OrderAttributes passed in
  ' TM1.[DefaultID] ends the clause when the list lacks it, so no two rows tie.
  Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

    ' Worked example: an empty list adds nothing in the loop and the result is " ORDER BY
    ' TM1.[DefaultID]"; one descending DefaultKey entry with AscendingOrder True gives " ORDER BY
    ' TM1.[DefaultKey] DESC, TM1.[DefaultID]".
    Dim orderString As String = ""
    Dim orderSep As String = ""

    If (ListOrder.Count > 0) Then
      orderSep = " ORDER BY "
    End If


    For Each orderAttribute As OrderAttribute In ListOrder

      ' An entry gets no DESC when its flag equals AscendingOrder, so passing False flips every
      ' listed direction; the DefaultID appended at the end stays ascending either way.
      If orderAttribute.OrderAttributeAscending = AscendingOrder Then
        orderString = _
            orderString & orderSep & " " & orderAttribute.OrderAttributeString
      Else
        orderString = _
            orderString & orderSep & " " & orderAttribute.OrderAttributeString & " DESC"
      End If
      ' Only the first column gets the ORDER BY prefix; every later one is joined with a comma.
      orderSep = ", "
    Next

    If Not orderString.Contains("TM1.[DefaultID]") Then orderString = orderString & If(orderString = "", " ORDER BY ", ", ") & "TM1.[DefaultID]"
    Return orderString
  End Function

#End Region

#End Region

#Region "Public Properties"


  ''' <summary>
  ''' Set by each Fill and FillPage to the set being filled; executePrivate and AddRowXdefaults add
  ''' rows to it.
  ''' </summary>
  Private vwDefaultsSet As vwDefaultsDataSet

  Public Property Transaction() As IDbTransaction
    Get
      Return daCurrentTransaction
    End Get
    Set(ByVal Value As IDbTransaction)
      daCurrentTransaction = Value
    End Set
  End Property

#Region "Implementation of IDataAdapter"

#Region "MissingOperations"

  ''' <summary>
  ''' The getter always reports Passthrough and the setter discards whatever is assigned.
  ''' </summary>
  Public Property [MissingMappingAction]() As System.Data.MissingMappingAction _
        Implements System.Data.IDataAdapter.MissingMappingAction
    Get
      Return System.Data.MissingMappingAction.Passthrough
    End Get
    Set(ByVal Value As System.Data.MissingMappingAction)
    End Set
  End Property

  ''' <summary>
  ''' Likewise fixed: the getter always reports Ignore and assignments are discarded.
  ''' </summary>
  Public Property [MissingSchemaAction]() As System.Data.MissingSchemaAction _
        Implements System.Data.IDataAdapter.MissingSchemaAction
    Get
      Return System.Data.MissingSchemaAction.Ignore
    End Get
    Set(ByVal Value As System.Data.MissingSchemaAction)
    End Set
  End Property

#End Region

  ''' <summary>
  ''' A new, empty collection is created on each read, so mappings added to it are not kept and no
  ''' fill applies any.
  ''' </summary>
  Public ReadOnly Property [TableMappings]() As System.Data.ITableMappingCollection _
        Implements System.Data.IDataAdapter.TableMappings
    Get
      Dim dataTableMappings As DataTableMappingCollection = New DataTableMappingCollection()

      Return dataTableMappings
    End Get
  End Property

  ''' <summary>
  ''' No schema is read from the database; the tables already in dataSet are returned as they are,
  ''' and a set with no tables gives a zero-length array.
  ''' </summary>
  Public Overridable Function [FillSchema](ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) _
    As System.Data.DataTable() _
    Implements System.Data.IDataAdapter.FillSchema
    Dim dataTables(dataSet.Tables.Count - 1) As DataTable

      ' just return same tables
    dataSet.Tables.CopyTo(dataTables, 0)
    Return dataTables
  End Function

  ''' <summary>
  ''' Rows are never written back through this adapter; every call throws.
  ''' </summary>
  Public Overridable Function [Update](ByVal dataSet As System.Data.DataSet) _
            As Integer Implements System.Data.IDataAdapter.Update

    Throw New InvalidOperationException
    End Function

#End Region

#End Region

#Region "Public Methods"

#Region "nonstandard Fill methods"

  Private fillDataParameters As DbParameter()

  ''' <summary>
  ''' Built once on the first call as a single AnsiString parameter named strKey from the SqlClient
  ''' factory, then cached so SetFillParameters and the key-less Fill overloads share its Value.
  ''' </summary>
  Public Overridable Function [GetFillParameters]() As IDataParameter() Implements IDataAdapter.GetFillParameters

    If fillDataParameters Is Nothing Then
      Dim dataProviderFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

      Dim strKeyParameter As DbParameter = dataProviderFactory.CreateParameter()
      strKeyParameter.ParameterName = "strKey"
      strKeyParameter.DbType = System.Data.DbType.AnsiString

      fillDataParameters = New DbParameter() {strKeyParameter}
    End If

    Return fillDataParameters

  End Function

  ''' <summary>
  ''' Remembers the key in the shared parameter so a later Fill or FillPage without a key argument
  ''' can reuse it.
  ''' </summary>
  Private Sub [SetFillParameters]( _
    ByVal strKey As String _
  )
    If fillDataParameters Is Nothing Then
      GetFillParameters()
    End If
    fillDataParameters(0).Value = strKey
  End Sub

  ''' <summary>
  ''' Loads every matching row into dataSet and returns how many were added.
  ''' </summary>
  Public Overridable Function [Fill]( _
    ByVal dataSet as vwDefaultsDataSet, _
    ByVal strKey as String _
  ) As Integer Implements IvwDefaultsDataAdapter.Fill
    ' Rows already in the table are counted first so that the result is only the number added by
    ' this call.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

    ' Resets the per-call fields, including AV8strKey, so the key has to be stored after this
    ' call, not before.
    Initialize()

      ' Set the local variables
      '
    vwDefaultsSet = dataSet
    SetFillParameters(strKey)
    ' executePrivate reads the key from this field, not from the fill parameter.
    AV8strKey = strKey

      ' Calculate the ORDER string
      '
      'LT-2612 Order is applied even when count is below maxRows
    orderString = GetOrderString(Order, true)
    ' Both order strings are recomputed from Order on every fill so changes to Order after
    ' construction take effect.
    reverseOrderString = GetOrderString(Order, false)

      ' To fill the complete result set (without Paging) simply
      ' call the executePrivate method with startRow=0 and
      ' maxRows=-1, so, that the complete result set is returned.
      '
    Try
      Me.executePrivate(0,  - 1)

    Finally
      ' Runs even when the query throws, disposing the DataStore.
      Cleanup()
    End Try

      ' Returns the number of rows fetched.
      '
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' startRow is the number of matching rows to skip, and maxRows is the most rows to add. A
  ''' negative maxRows ignores startRow and loads every row. The return value is the number of rows added.
  ''' </summary>
  Public Overridable Function [FillPage]( _
    ByVal dataSet As vwDefaultsDataSet, _
    ByVal strKey As String, _
    ByVal startRow As Integer, _
    ByVal maxRows As Integer _
  ) As Integer Implements IvwDefaultsDataAdapter.FillPage
    ' Same sequence as the keyed Fill, except that the caller's paging values reach executePrivate
    ' unchanged.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

    Initialize()

      ' Set the local variables
      '
    vwDefaultsSet = dataSet
    SetFillParameters(strKey)
    AV8strKey = strKey

      ' Calculate the ORDER string
      '
      'LT-2612 Order is applied even when count is below maxRows
    orderString = GetOrderString(Order, true)
    reverseOrderString = GetOrderString(Order, false)

    Try
      ' Example: startRow 20 and maxRows 10 asks for the 21st to 30th matching rows in Order's
      ' order.
      Me.executePrivate(startRow, maxRows)
    Finally
      Cleanup()
    End Try

      ' Returns the number of rows fetched.

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' The count is taken with the key condition and Filter, inside Transaction when one is set.
  ''' </summary>
  Public Overridable Function [GetRecordCount](ByVal strKey as String) _
    As Integer Implements IvwDefaultsDataAdapter.GetRecordCount

    Dim recordCount As Integer 

    Try
      ' Storing the key here also means a later key-less Fill or FillPage will search with it.
      SetFillParameters(strKey)
      recordCount = GetInternalRecordCount(strKey)
    Finally
      ' Disposes the DataStore after counting, even when the count query fails.
      Cleanup()
    End Try

    Return recordCount
  End Function

  ''' <summary>
  ''' Counts matching rows with COUNT(*) using the same WHERE text as executePrivate, so the paging
  ''' bounds agree with the rows the page query sees; executePrivate calls it directly for pages
  ''' after the first.
  ''' </summary>
  Private Function GetInternalRecordCount( _
    ByVal strKey as String _
  )  _
    As Integer

    Dim whereString As String

    ' A set Transaction supplies its own connection so the count runs inside that transaction;
    ' otherwise a read-only connection is opened.
    if  not daCurrentTransaction Is Nothing then
      connxDefaultsSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
    else
      connxDefaultsSelect1 = dsDefault.GetReadOnlyConnection()
    end if

    ' filterString goes straight before the key condition; when Filter was never set it is
    ' Nothing, which concatenates as an empty string.
    whereString  = " WHERE " + filterString + "  TM1.[DefaultKey] like '%' + @strKey + '%'"
    scmdbuf = "SELECT COUNT(*) FROM [xDefaults] TM1" + whereString + "  "

    cmxDefaultsSelect1 = connxDefaultsSelect1.GetCommand(scmdbuf, False)

    ' The parameter is added only when the command has none, so a command that already carries
    ' @strKey does not get a second one.
    if cmxDefaultsSelect1.IDbCommand.Parameters.Count = 0 Then
      cmxDefaultsSelect1.IDbCommand.Parameters.Add( _
        dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50)  _
      )
    End If

    ' Trailing blanks are trimmed and the key is padded with '%' up to the 50-character parameter
    ' size; the extra wildcards match anything, so "abc" still matches any DefaultKey containing
    ' abc.
    lV8strKey = StringUtil.PadRight(StringUtil.RTrim(strKey), 50, "%")

    cmxDefaultsSelect1.SetParameter(0, lV8strKey)

    ' NoRecords is ORed into the existing mask, keeping any flags already set.
    cmxDefaultsSelect1.ErrorMask = _
      cmxDefaultsSelect1.ErrorMask Or ErrorMask.NoRecords

    xDefaultsSelect1 = cmxDefaultsSelect1.FetchData()

    ' A NULL in the single result column is taken as a count of 0.
    if xDefaultsSelect1.IsDBNull(0) then
      m_RecordCount = 0
    else
      m_RecordCount = xDefaultsSelect1.GetInt32(0)
    end if

    xDefaultsSelect1.Close()

    ' Only the connection is closed here; the DataStore itself is disposed by the caller's
    ' Cleanup.
    dsDefault.CloseConnection( connxDefaultsSelect1 )

    return m_RecordCount

  End Function


  ''' <summary>
  ''' An untyped set cannot be filled directly, so a fresh typed set is filled and merged into the
  ''' caller's set, and the count returned is that of the fresh set.
  ''' </summary>
  Public Overridable Function [Fill](ByVal dataSet As System.Data.DataSet) _
            As Integer Implements System.Data.IDataAdapter.Fill, IvwDefaultsDataAdapter.Fill

      '
      ' Redirect the call to the extended method.  If
      ' the parameters are of the same type as the
      ' class's property, there is no need for a new
      ' Fill() that returns a row count.
      '
    vwDefaultsSet = TryCast(dataSet, vwDefaultsDataSet)

    If Not vwDefaultsSet Is Nothing Then
      ' A typed set goes to the key-less overload, which needs a key stored by an earlier keyed
      ' call.
      Return Fill(vwDefaultsSet)
    Else
      vwDefaultsSet = New vwDefaultsDataSet
      Fill(vwDefaultsSet)
      DataSet.Merge(vwDefaultsSet)
      Return vwDefaultsSet.Tables(0).Rows.Count
    End If
  End Function

  ''' <summary>
  ''' Same redirection as Fill(DataSet), passing the paging values through to the typed overload.
  ''' </summary>
  Public Overridable Function [FillPage](ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) _
            As Integer Implements IvwDefaultsDataAdapter.FillPage

      '
      ' Redirect the call to the extended method.  If
      ' the parameters is of the same type as the
      ' class's property, there is no need for a new
      ' FillPage() that returns a row count.
      '

    vwDefaultsSet = TryCast(dataSet, vwDefaultsDataSet)

    If Not vwDefaultsSet Is Nothing Then
      Return FillPage(vwDefaultsSet, startRow, maxRows)
    Else
      vwDefaultsSet = New vwDefaultsDataSet
      FillPage(vwDefaultsSet, startRow, maxRows)
      DataSet.Merge(vwDefaultsSet)
      Return vwDefaultsSet.Tables(0).Rows.Count
    End If
  End Function

#End Region


#End Region

#Region "non-standard Fill methods"

  ''' <summary>
  ''' Reuses the key left in the shared fill parameter by an earlier keyed Fill, FillPage or
  ''' GetRecordCount; with none stored it throws ArgumentException.
  ''' </summary>
  Public Overridable Function [Fill]( _
    ByVal dataSet As vwDefaultsDataSet _
  ) As Integer Implements IvwDefaultsDataAdapter.Fill
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

    If fillDataParameters Is Nothing OrElse fillDataParameters(0).Value Is Nothing Then
      Throw New ArgumentException()
    Else
      Fill(dataSet, _
        fillDataParameters(0).Value.ToString() _
      )
    End If

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Paged counterpart of the key-less Fill, with the same stored-key requirement.
  ''' </summary>
  Public Overridable Function [FillPage]( _
    ByVal dataSet As vwDefaultsDataSet, _
    ByVal startRow As Integer, ByVal maxRows As Integer _
  ) As Integer Implements IvwDefaultsDataAdapter.FillPage
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

    If fillDataParameters Is Nothing OrElse fillDataParameters(0).Value Is Nothing Then
      Throw New ArgumentException()
    Else
      FillPage(dataSet, _
        fillDataParameters(0).Value.ToString(), _
        startRow, maxRows _
      )
    End If

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

#End Region ' End of "non-standard Fill methods"


#Region "protected function executePrivate"


  ''' <summary>
  ''' Builds one of three SELECT forms and copies each fetched row into the typed table: the whole
  ''' result when maxRows is negative, a TOP query for a first page, or a nested NOT IN query for
  ''' later pages.
  ''' </summary>
  Public Sub executePrivate( _
    ByVal startRow As Integer, _
    ByVal maxRows  As Integer _
  )
    Dim iRecordCount as Integer ' added for tracker#<54936>

    Dim xDefaultsSelectCount As Integer 

    ' Runs on the current transaction's connection when one is set, as the count query does.
    if  not daCurrentTransaction Is Nothing then
      connxDefaultsSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
    else
      connxDefaultsSelect2 = dsDefault.GetReadOnlyConnection()
    end if

    ' Kept in a field because the paged query below repeats it in two of its subqueries.
    m_WhereString = " WHERE " + filterString + "  TM1.[DefaultKey] like '%' + @strKey + '%'"
      ' Fetch limited rows from database
      '
    If maxRows >= 0 Then
      If startRow = 0 Then
        ' Example: startRow 0 and maxRows 10 gives SELECT TOP 10 with the current ORDER BY, with
        ' no count query needed.
        scmdbuf = "SELECT TOP " & maxRows.ToString() & "  TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue] FROM [xDefaults] TM1" & m_WhereString & "" & orderString & ""
      Else
        Dim emptyWhere As String = ""
        ' m_WhereString always begins with WHERE at this point, so the comparison gives AND, which
        ' joins the NOT IN condition onto the key condition.
        If m_WhereString.TrimEnd(" "c).CompareTo(emptyWhere.TrimEnd(" "c)) = 0 Then
          sWhereSep = " WHERE " 
        Else
          sWhereSep = " AND " 
        End If

        ' A separate COUNT query decides whether the requested page holds any rows at all.
        iRecordCount = GetInternalRecordCount(AV8strKey) 
        ' Example: with 25 matching rows, startRow 20 and maxRows 10 gives 5, startRow 30 gives 0,
        ' and with 40 rows the same request gives 10.
        m_TopRowCount = IIf(iRecordCount >= startRow + maxRows, maxRows, IIf(iRecordCount >= startRow, iRecordCount - startRow, 0)) 

        ' A page starting past the last matching row adds no rows and returns before any page
        ' query is built.
        If m_TopRowCount = 0 Then
          Exit Sub
        End if

        ' The innermost query takes the IDs of the first startRow rows in order, the middle one
        ' the next maxRows IDs not among them, and the outer query returns those rows sorted
        ' again; this relies on orderString giving the same order in all three parts.
        scmdbuf = "SELECT TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue] " & _
            "FROM [xDefaults] TM1 WHERE TM1.[DefaultID] IN " & _
            "( SELECT TOP " & maxRows.ToString() & " TM1.[DefaultID] " & _
            " FROM [xDefaults] TM1" & m_WhereString & "" & sWhereSep & "TM1.[DefaultID] " & _
            "NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[DefaultID] " & _
            " FROM [xDefaults] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""

      End If
    Else
      ' A negative maxRows ignores startRow and selects every matching row.
      scmdbuf = "SELECT TM1.[DefaultID], TM1.[DefaultKey], TM1.[DefaultValue] FROM [xDefaults] TM1" & m_WhereString & "" & orderString & " "
    End If
    
    cmxDefaultsSelect2 = connxDefaultsSelect2.GetCommand(scmdbuf, False)

    If cmxDefaultsSelect2.IDbCommand.Parameters.Count = 0 Then
      cmxDefaultsSelect2.IDbCommand.Parameters.Add( _
        dsDefault.GetDbParameter("@strKey", DbType.AnsiString, 50)  _
      )
    End If

    ' Same key padding as in GetInternalRecordCount, built from the key stored by Fill or
    ' FillPage.
    lV8strKey = StringUtil.PadRight(StringUtil.RTrim(AV8strKey), 50, "%")

    cmxDefaultsSelect2.SetParameter(0, lv8strKey)

    cmxDefaultsSelect2.ErrorMask = _
      cmxDefaultsSelect2.ErrorMask Or ErrorMask.NoRecords

    xDefaultsSelect2 = cmxDefaultsSelect2.FetchData()

    
    ' Stops when the reader is exhausted or maxRows rows have been added; with maxRows -1 the
    ' count, starting at 0, never equals it, so every row is read.
    While cmxDefaultsSelect2.HasMoreRows and xDefaultsSelectCount <> maxRows

      ' Each getter also sets the matching IsNull flag, which decides below whether DBNull is
      ' stored in the row.
      m_DefaultID = dsDefault.Db.GetInt64(xDefaultsSelect2, 0, m__DefaultIDIsNull)
      m_DefaultKey = dsDefault.Db.GetString(xDefaultsSelect2, 1, m__DefaultKeyIsNull)
      m_DefaultValue = dsDefault.Db.GetString(xDefaultsSelect2, 2, m__DefaultValueIsNull)

        ' Translate from host variables into CURSOR
        '
      rowxDefaults  = vwDefaultsSet.xDefaults.NewxDefaultsRow()

      rowxDefaults("DefaultID") = IIf(m__DefaultIDIsNull, Convert.DBNull, m_DefaultID )
      rowxDefaults("DefaultKey") = IIf(m__DefaultKeyIsNull, Convert.DBNull, m_DefaultKey )
      rowxDefaults("DefaultValue") = IIf(m__DefaultValueIsNull, Convert.DBNull, m_DefaultValue )

      Me.AddRowXdefaults 

      xDefaultsSelectCount = xDefaultsSelectCount + 1

      ' The current row is copied before Read advances, so HasMoreRows tracks whether another row
      ' is waiting.
      cmxDefaultsSelect2.HasMoreRows = xDefaultsSelect2.Read() 
    End While

    xDefaultsSelect2.Close()

    dsDefault.CloseConnection( connxDefaultsSelect2 )
    ' Disposes the DataStore; the calling Fill or FillPage calls Cleanup again in its Finally
    ' block.
    Cleanup()
  End Sub


  Protected Sub Cleanup() 
        dsDefault.Dispose() 
  End Sub
#End Region
  ''' <summary>
  ''' AcceptChanges marks the new row Unchanged, so loaded data does not show up as pending inserts
  ''' in the set.
  ''' </summary>
  Private Sub AddRowXdefaults() 
    vwDefaultsSet.xDefaults.AddxDefaultsRow(rowxDefaults) 
    rowxDefaults.AcceptChanges() 
  End Sub

#Region "Filter Property"

  Private filterCondition As String 

  ''' <summary>
  ''' Setting it also rebuilds filterString through QueryHelper, which every later query places in
  ''' its WHERE clause; the getter returns the raw text.
  ''' </summary>
  Public Property Filter() As String Implements IvwDefaultsDataAdapter.Filter
    Get
      Filter = filterCondition
    End Get
    Set(ByVal value As String)
          filterCondition = value
          filterString = QueryHelper.AddFilterString(filterCondition)
    End Set
  End Property
#End Region


#Region "Order Property"

  ''' <summary>
  ''' The getter returns the stored list itself, so entries added to it take effect at the next Fill
  ''' or FillPage.
  ''' </summary>
  Public Property Order() As ArrayList
    Get
      Order = orderArray
    End Get
    Set(ByVal Value As ArrayList)
      orderArray = Value
    End Set
  End Property

#Region "protected Init_order_xxxx"

  ' Init_order for Each table
  Private Sub Init_order_Xdefaults ()

    ' Starts with an empty list, which GetOrderString turns into ordering by DefaultID alone.
    Order = New ArrayList()

  End Sub

#End Region

#End Region

  ''' <summary>
  ''' Returns the SQL column text for an Attribute, the same text OrderAttribute uses in ORDER BY
  ''' clauses.
  ''' </summary>
  Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
    Return attributeNames(CType(attribute, Integer))
  End Function

#Region "Private Members"


  ' parameter(s) for fill command
  ' 
  Private daCurrentTransaction As IDbTransaction
  ''' <summary>
  ''' Derived from Filter by its setter; Nothing until Filter is set.
  ''' </summary>
  Private filterString As String
  Private filterStringCond As String 
  Private rowxDefaults As vwDefaultsDataSet.xDefaultsRow
  Private m_RecordCount As Integer
  Private m_TopRowCount As Integer 
  Private m_DefaultID AS Int64 
  Private scmdbuf As String 
  Private m_WhereString As String 
  Private sWhereSep As String 
  Private m__DefaultIDIsNull as Boolean = False
  Private m__DefaultKeyIsNull as Boolean = False
  Private m_DefaultKey AS String 
  Private m__DefaultValueIsNull as Boolean = False
  Private m_DefaultValue AS String 
  ''' <summary>
  ''' Search key for the current fill, read by executePrivate.
  ''' </summary>
  Private AV8strKey as String 
  Private lV8strKey as String 
  ''' <summary>
  ''' Created once in the constructor; Cleanup disposes it.
  ''' </summary>
  Private dsDefault as DataStore 

  Private resourceManager As System.Resources.ResourceManager
  Private resourceManagerTables As System.Resources.ResourceManager
#Region "Cursor Private Members"

  ''' <summary>
  ''' The Select1 objects serve the COUNT query and the Select2 objects the row query.
  ''' </summary>
  Private connxDefaultsSelect1 As ReadOnlyConnection
  Private cmxDefaultsSelect1 As ReadOnlyCommand

  Private xDefaultsSelect1 As IDataReader
  Private connxDefaultsSelect2 As ReadOnlyConnection
  Private cmxDefaultsSelect2 As ReadOnlyCommand

  Private xDefaultsSelect2 As IDataReader

#End Region

#End Region

#Region "Constructors"

          '*******************************************************
          ' added on 09/23/2008 for tracker 54936 to replace the constructor without the dsdefault connection
          '*******************************************************
  Public Sub New(  )
    ' The SQL Server handler and the SqlClient provider name are fixed here, with the connection
    ' string taken from Configuration.
    dsDefault = New DataStore( New SqlServerHandler(), "System.Data.SqlClient", _
               Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName )

    Init_order_Xdefaults()  
    ' With the empty initial Order this gives " ORDER BY TM1.[DefaultID]".
    orderString = GetOrderString(Order, True)
    reverseOrderString = GetOrderString(Order, False) 
  End Sub


#End Region

#Region "Private Methods"
  ''' <summary>
  ''' Resets the per-call fields so values from an earlier fill do not carry into the next query.
  ''' </summary>
  Private Sub Initialize()
      
      resourceManager = Deklarit.Utils.ResourceManager.Instance
      resourceManagerTables = new System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())


      AV8strKey = "" 
      scmdbuf = "" 
      m_WhereString = "" 
      lV8strKey = "" 
      m_RecordCount = 0 
      sWhereSep = "" 
      m_TopRowCount = 0 
      m__DefaultIDIsNull = False
      m_DefaultID = 0 
      m__DefaultKeyIsNull = False
      m_DefaultKey = "" 
      m__DefaultValueIsNull = False
      m_DefaultValue = "" 
      ' When no usable transaction is set, one is taken from the thread's named data slot; if that
      ' slot holds nothing, Transaction stays Nothing and queries open their own read-only
      ' connection.
      If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
        Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
      End If
  End Sub

#End Region

End Class
