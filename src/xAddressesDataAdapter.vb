' Loads rows of the SQL Server table xAddresses into an xAddressesDataSet and writes the dataset's
' pending changes back, through a Deklarit DataStore and its read-only and read-write connections.
' Every public fill, count or update call first runs InitializeMembers to get a fresh DataStore
' and reset state, then disposes that DataStore in Cleanup. A fill seeds a detached row with its
' filter key, a Scan method builds and opens the SELECT, and LoadDataXaddresses copies each reader
' row into the table. Update writes changed rows inside one transaction, checking each against its
' original values under an update lock and raising Updating and Updated around each write.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Resources
Imports Deklarit.Data
Imports Deklarit.Utils

''' <summary>
''' The Business Dataset Adapter for Xaddresses.
''' </summary>
Public Class xAddressesDataAdapter
  Implements System.Data.IDataAdapter
  Implements IxAddressesDataAdapter

  ''' <summary>
  ''' Target dataset of the current call. InitializeMembers replaces it with an empty one, and each
  ''' public method then points it at the caller's dataset, so every load and write below works on
  ''' that object.
  ''' </summary>
  Private xAddressesSet As xAddressesDataSet
  ''' <summary>
  ''' Transaction passed to GetReadWriteConnection by Update. Initialize fills it from the thread's
  ''' named data slot when it is Nothing or when its Connection is Nothing.
  ''' </summary>
  Private daCurrentTransaction As System.Data.IDbTransaction
  ''' <summary>
  ''' Row buffer shared by the scan, load and write methods. A fill seeds it with the filter key,
  ''' the scans overwrite its columns from the reader, and Update points it at each changed row in
  ''' turn.
  ''' </summary>
  Private rowxAddresses As xAddressesDataSet.xAddressesRow
  ''' <summary>
  ''' Created by GetFillParameters and read by Fill(xAddressesDataSet); while it is Nothing that
  ''' overload always takes the load-all path.
  ''' </summary>
  Private fillDataParameters() As DbParameter
  ''' <summary>
  ''' Column list shared by every scan query. Its order fixes the reader ordinals 0 to 8 used in
  ''' ScanLoadXaddresses, so a column added or moved here must be matched there.
  ''' </summary>
  Private ReadOnly m_SelectString13 As String = "TM1.[AddressID], TM1.[AddressLine1], TM1.[AddressLine2], TM1.[SuburbID], TM1.[StateID], TM1.[AddressTypeID], TM1.[PostcodeID], TM1.[CountryID], TM1.[CompanyID]"

  ''' <summary>
  ''' Signature of the two events below; e carries the row being written and the kind of statement.
  ''' </summary>
  Public Delegate Sub xAddressesUpdateEventHandler(ByVal sender As Object, ByVal e As xAddressesEventArgs)

  ''' <summary>
  ''' Raised after an insert, update or delete has run and passed its key checks, still inside the
  ''' transaction opened by Update, so a later failure in the same call rolls that write back.
  ''' </summary>
  Public Event xAddressesUpdated As xAddressesUpdateEventHandler
  ''' <summary>
  ''' Raised before each write, after the concurrency check, with the statement type held in
  ''' Gx_mode, and before the row's values are bound to the command.
  ''' </summary>
  Public Event xAddressesUpdating As xAddressesUpdateEventHandler

  ''' <summary>
  ''' A class to pass back to the client via the xAddressUpdate events.
  ''' </summary>
  Public Class xAddressesEventArgs
    Inherits System.EventArgs

    Private m_statementType As StatementType
    Private m_dataRow As xAddressesDataSet.xAddressesRow

    ''' <summary>
    ''' Stores the row reference itself, so a handler that edits the columns of e.Row edits the very
    ''' row the adapter binds to its command.
    ''' </summary>
    Public Sub New(ByVal row As xAddressesDataSet.xAddressesRow, ByVal statementType As StatementType)
      MyBase.New()
      Me.m_dataRow = row
      Me.m_statementType = statementType
    End Sub

    Public ReadOnly Property StatementType() As StatementType
      Get
        Return m_statementType
      End Get
    End Property

    ''' <summary>
    ''' Setting Row only replaces the reference held by these args; the adapter keeps writing
    ''' through its own reference.
    ''' </summary>
    Public Property Row() As xAddressesDataSet.xAddressesRow
      Get
        Return m_dataRow
      End Get
      Set(ByVal Value As xAddressesDataSet.xAddressesRow)
        m_dataRow = Value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' 1 when the last scan or key read found a row, else 0. LoadDataXaddresses sets it back to 1
  ''' once any row was loaded, and FillByAddressID turns it into its Boolean result.
  ''' </summary>
  Private RcdFound13 As Int16
  Private IsModified As Int16
  ''' <summary>
  ''' Result of the last count query; each GetInternalRecordCount method overwrites it and also
  ''' returns it.
  ''' </summary>
  Private recordCount As Integer
  ''' <summary>
  ''' Rows left for the requested page, computed in each paged scan; zero makes the scan return
  ''' before any query is sent.
  ''' </summary>
  Private m_TopRowCount As Integer
  ''' <summary>
  ''' SQL text of the current scan, rebuilt by each Scan method before its command is fetched.
  ''' </summary>
  Private scmdbuf As String
  ''' <summary>
  ''' Filter of the current scan with a leading space, or empty for the unfiltered scan; the paged
  ''' SQL splices it into the middle query and into the skip subquery.
  ''' </summary>
  Private m_WhereString As String
  ''' <summary>
  ''' Joins the page condition to m_WhereString: WHERE when that string is empty, AND otherwise.
  ''' </summary>
  Private sWhereSep As String
  ''' <summary>
  ''' True while the row being written was deleted in the dataset; set by ReadRowXaddresses and read
  ''' by Update to choose Delete.
  ''' </summary>
  Private _Gxremove As Boolean
  ''' <summary>
  ''' Carries the result of the first half of the concurrency comparison into the second half.
  ''' </summary>
  Private _Condition As Boolean

  ''' <summary>
  ''' DataStore built by InitializeMembers for a single public call and disposed by Cleanup; every
  ''' connection and parameter of that call comes from it.
  ''' </summary>
  Private dsDefault As DataStore
  ''' <summary>
  ''' Message texts looked up by key (inex, lock, waschg, noupdate, nulldset, refinterror); inex,
  ''' lock and waschg are used as format strings that take a table name.
  ''' </summary>
  Private resourceManager As System.Resources.ResourceManager
  ''' <summary>
  ''' Table display names from the Tables resource of this assembly, inserted into the messages
  ''' above.
  ''' </summary>
  Private resourceManagerTables As System.Resources.ResourceManager

  ''' <summary>
  ''' Each numbered connection, command and reader set belongs to one query: sets 1 to 6 to the
  ''' filtered counts, 7 to the full count, and 10 to the scan shared by every Scan method.
  ''' </summary>
  Private connxAddressesSelect1 As ReadOnlyConnection
  Private cmxAddressesSelect1 As ReadOnlyCommand
  Private xAddressesSelect1 As IDataReader
  Private connxAddressesSelect2 As ReadOnlyConnection
  Private cmxAddressesSelect2 As ReadOnlyCommand
  Private xAddressesSelect2 As IDataReader
  Private connxAddressesSelect3 As ReadOnlyConnection
  Private cmxAddressesSelect3 As ReadOnlyCommand
  Private xAddressesSelect3 As IDataReader
  Private connxAddressesSelect4 As ReadOnlyConnection
  Private cmxAddressesSelect4 As ReadOnlyCommand
  Private xAddressesSelect4 As IDataReader
  Private connxAddressesSelect5 As ReadOnlyConnection
  Private cmxAddressesSelect5 As ReadOnlyCommand
  Private xAddressesSelect5 As IDataReader
  Private connxAddressesSelect6 As ReadOnlyConnection
  Private cmxAddressesSelect6 As ReadOnlyCommand
  Private xAddressesSelect6 As IDataReader
  Private connxAddressesSelect7 As ReadOnlyConnection
  Private cmxAddressesSelect7 As ReadOnlyCommand
  Private xAddressesSelect7 As IDataReader
  ''' <summary>
  ''' Read-write connection opened by Update for its whole transaction; the concurrency check and
  ''' the insert, update and delete commands all run on it.
  ''' </summary>
  Private connDefault As ReadWriteConnection
  Private connxAddressesSelect10 As ReadOnlyConnection
  Private cmxAddressesSelect10 As ReadOnlyCommand
  Private xAddressesSelect10 As IDataReader
  ''' <summary>
  ''' Statement type of the current row write. ReadRowXaddresses derives it from the row state,
  ''' Delete sets it to Delete, and scans set it to Select.
  ''' </summary>
  Private Gx_mode As System.Data.StatementType
  ''' <summary>
  ''' Holds the previous Gx_mode around code that changes it for a moment.
  ''' </summary>
  Private sMode13 As System.Data.StatementType

  ''' <summary>
  ''' Column values as the dataset first read them, set by ReadRowXaddresses and compared by
  ''' CheckOptimisticConcurrencyXaddresses with the stored row.
  ''' </summary>
  Private m__AddressLine1Original, m__AddressLine2Original, m__SuburbIDOriginal, m__StateIDOriginal, m__AddressTypeIDOriginal, m__PostcodeIDOriginal, m__CountryIDOriginal, m__CompanyIDOriginal As Object

  ''' <summary>
  ''' Thrown by Fill(dataSet, addressID) when no row has the requested AddressID.
  ''' </summary>
  <Serializable()> _
   Public Class xAddressesNotFoundException
    Inherits Deklarit.DataNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown by CheckIntegrityErrorsXaddresses when no xAddressTypes row has the written row's
  ''' AddressTypeID.
  ''' </summary>
  <Serializable()> _
   Public Class xAddressTypesForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown by CheckIntegrityErrorsXaddresses when no xSuburbs row has the written row's SuburbID.
  ''' </summary>
  <Serializable()> _
   Public Class xSuburbsForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown by CheckIntegrityErrorsXaddresses when no xStates row has the written row's StateID.
  ''' </summary>
  <Serializable()> _
   Public Class xStatesForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown by CheckIntegrityErrorsXaddresses when no xPostcodes row has the written row's
  ''' PostcodeID.
  ''' </summary>
  <Serializable()> _
   Public Class xPostcodesForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown by CheckIntegrityErrorsXaddresses when no xCountries row has the written row's
  ''' CountryID.
  ''' </summary>
  <Serializable()> _
   Public Class xCountriesForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown by CheckIntegrityErrorsXaddresses when no xCompanies row has the written row's
  ''' CompanyID.
  ''' </summary>
  <Serializable()> _
   Public Class xCompaniesForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown when a write reports a foreign key error yet all six parent rows are found, or when
  ''' a delete is blocked by rows that still reference the address.
  ''' </summary>
  <Serializable()> _
   Public Class ForeignKeyNotFoundException
    Inherits Deklarit.ForeignKeyNotFoundException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown when the update-locked read in CheckOptimisticConcurrencyXaddresses reports the row as
  ''' locked.
  ''' </summary>
  <Serializable()> _
   Public Class xAddressesDataLockedException
    Inherits Deklarit.DataLockedException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Thrown when the stored row is gone or any of its columns differs from the value the dataset
  ''' originally read.
  ''' </summary>
  <Serializable()> _
   Public Class xAddressesDataChangedException
    Inherits Deklarit.DataChangedException

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ' This constructor is needed for serialization.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

  ''' <summary>
  ''' Runs at the start of every public data method: a fresh dataset, a fresh DataStore and reset
  ''' per-call state, so scan and write state from an earlier call does not carry over.
  ''' </summary>
  Private Sub InitializeMembers()
    xAddressesSet = New xAddressesDataSet
    ' Initialize runs before the DataStore exists; it only sets resources, counters, placeholders
    ' and the transaction.
    Initialize()
    ' Uses the SqlClient provider with the configured connection string and the same thread slot
    ' name Initialize reads the transaction from.
    dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
  End Sub

  ''' <summary>
  ''' Set or Get the Transaction to be used by the DataAdapter
  ''' </summary>    
  Public Property Transaction() As System.Data.IDbTransaction
    Get
      Return daCurrentTransaction
    End Get
    Set(ByVal value As System.Data.IDbTransaction)
      daCurrentTransaction = value
    End Set
  End Property

  ''' <summary>
  ''' Always reports Passthrough; a value assigned here is dropped.
  ''' </summary>
  Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
    Get
      Return System.Data.MissingMappingAction.Passthrough
    End Get
    Set(ByVal Value As System.Data.MissingMappingAction)

    End Set
  End Property

  ''' <summary>
  ''' Always reports Ignore; the setter keeps nothing.
  ''' </summary>
  Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
    Get
      Return System.Data.MissingSchemaAction.Ignore
    End Get
    Set(ByVal Value As System.Data.MissingSchemaAction)

    End Set
  End Property

  ''' <summary>
  ''' Returns a new empty collection on each call, so mappings added to it are not kept.
  ''' </summary>
  Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
    Get
      Return New Common.DataTableMappingCollection
    End Get
  End Property

  ''' <summary>
  ''' Adds no schema: returns the dataset's existing tables as an array and ignores schemaType. An
  ''' empty dataset gives an upper bound of -1 and so an empty array.
  ''' </summary>
  Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
    Dim dt(dataSet.Tables.Count - 1) As DataTable
    dataSet.Tables.CopyTo(dt, 0)
    Return dt
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> from a existing data record.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function Fill(ByVal dataSet As xAddressesDataSet, ByVal dataRecord As System.Data.IDataRecord) As Integer
    ' Reads the AddressID column of the record; a value CLng cannot convert throws before any
    ' database work starts.
    Return Fill(dataSet, CLng(dataRecord.Item("AddressID")))
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> from a existing data record.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function Fill(ByVal dataSet As xAddressesDataSet, ByVal dataRecord As System.Data.DataRow) As Integer
    ' Same as the IDataRecord overload, reading the key from the DataRow's current value.
    Return Fill(dataSet, CLng(dataRecord("AddressID")))
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function Fill(ByVal dataSet As xAddressesDataSet, ByVal addressID As Long) As Integer Implements IxAddressesDataAdapter.Fill
    ' A missing AddressID raises xAddressesNotFoundException; otherwise the result is the number of rows added.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    ' FillByAddressID does the load and reports through RcdFound13 whether any row came back.
    If Not FillByAddressID(dataSet, addressID) Then
      ' The message is the inex text formatted with the xAddresses table name.
      Throw New xAddressesNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xAddresses")))
    End If
    ' Rows this call added: for example 3 rows before and 4 after gives 1.
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function Fill(ByVal dataSet As xAddressesDataSet) As Integer Implements IxAddressesDataAdapter.Fill
    ' Once GetFillParameters has been called, this overload fills by the AddressID in that
    ' parameter, when its Value is set; that Value must be a number, or the parse throws.
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    ' Takes the parameter path only when GetFillParameters created the array and a Value was
    ' assigned. A DBNull Value also passes this test and reaches Long.Parse, which fails on its
    ' empty text.
    If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
      ' Goes through the key overload, so a missing row throws xAddressesNotFoundException instead
      ' of returning 0.
      Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
    Else
      Try
        ' Loads every row ordered by AddressID; startRow 0 with maxRows -1 means no skipping and
        ' no limit.
        InitializeMembers()
        xAddressesSet = CType(dataSet, xAddressesDataSet)
        LoadChildXaddresses(0, -1)
        ' Accepts every pending change in the dataset, not only the loaded rows, so edits made
        ' before this call stop being pending too.
        dataSet.AcceptChanges()
      Finally
        ' Disposes the DataStore even when the load throws.
        Cleanup()
      End Try
    End If
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillByAddressID(ByVal dataSet As xAddressesDataSet, ByVal addressID As Long) As Boolean Implements IxAddressesDataAdapter.FillByAddressID
    ' Reset first: InitializeMembers replaces xAddressesSet, so the buffer row below has to be
    ' created after it.
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    ' The new row is not added to the table. It holds the key the scan binds as its parameter,
    ' then becomes the buffer the first result row is copied into.
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.AddressID = addressID
    Try
      ' startRow 0 and maxRows -1 select every row with this AddressID without paging.
      LoadByAddressID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    ' Read after Cleanup; RcdFound13 is 1 when at least one row was loaded and 0 otherwise.
    If RcdFound13 = 0 Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillByPostcodeID(ByVal dataSet As xAddressesDataSet, ByVal postcodeID As Long) As Integer Implements IxAddressesDataAdapter.FillByPostcodeID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    ' The seeded PostcodeID is the value ScanByPostcodeID binds to @PostcodeID.
    rowxAddresses.PostcodeID = postcodeID
    Try
      LoadByPostcodeID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    ' Rows this call added: 10 rows before and 14 after gives 4.
    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillPageByPostcodeID(ByVal dataSet As xAddressesDataSet, ByVal postcodeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPageByPostcodeID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.PostcodeID = postcodeID
    Try
      ' Skips startRow matches in AddressID order and adds at most maxRows; a negative maxRows
      ' loads every match and startRow is then not used.
      LoadByPostcodeID(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <param name="postcodeID"></param>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCountByPostcodeID(ByVal postcodeID As Long) As Integer Implements IxAddressesDataAdapter.GetRecordCountByPostcodeID
    Dim theCount As Integer
    Try
      InitializeMembers()
      ' The count opens and closes its own read-only connection; Cleanup then disposes the
      ' DataStore.
      theCount = GetInternalRecordCountByPostcodeID(postcodeID)
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts rows with this PostcodeID; ScanByPostcodeID also calls it with the seeded key to size a
  ''' page.
  ''' </summary>
  Private Function GetInternalRecordCountByPostcodeID(ByVal postcodeID As Long) As Integer
    connxAddressesSelect1 = dsDefault.GetReadOnlyConnection
    ' NOLOCK reads without waiting on other transactions' locks, so the count can include rows
    ' that are not yet committed.
    cmxAddressesSelect1 = connxAddressesSelect1.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) WHERE [PostcodeID] = @PostcodeID ", False)
    ' Parameters are added only when the command has none, so a command handed back with its
    ' parameter already in place does not get a second one.
    If cmxAddressesSelect1.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    End If
    cmxAddressesSelect1.SetParameter(0, postcodeID)
    xAddressesSelect1 = cmxAddressesSelect1.FetchData()
    ' A NULL first column counts as 0.
    If xAddressesSelect1.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect1.GetInt32(0)
    End If
    ' The reader is closed before the connection is handed back to the DataStore.
    xAddressesSelect1.Close()
    dsDefault.CloseConnection(connxAddressesSelect1)
    Return recordCount
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillByAddressTypeID(ByVal dataSet As xAddressesDataSet, ByVal addressTypeID As Long) As Integer Implements IxAddressesDataAdapter.FillByAddressTypeID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    ' The seeded AddressTypeID is the value ScanByAddressTypeID binds to its parameter.
    rowxAddresses.AddressTypeID = addressTypeID
    Try
      LoadByAddressTypeID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillPageByAddressTypeID(ByVal dataSet As xAddressesDataSet, ByVal addressTypeID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPageByAddressTypeID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.AddressTypeID = addressTypeID
    Try
      ' Same paging rule as FillPageByPostcodeID, filtered on AddressTypeID.
      LoadByAddressTypeID(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <param name="addressTypeID"></param>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCountByAddressTypeID(ByVal addressTypeID As Long) As Integer Implements IxAddressesDataAdapter.GetRecordCountByAddressTypeID
    Dim theCount As Integer
    Try
      InitializeMembers()
      theCount = GetInternalRecordCountByAddressTypeID(addressTypeID)
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts rows with this AddressTypeID; ScanByAddressTypeID passes the seeded row's value to size
  ''' a page.
  ''' </summary>
  Private Function GetInternalRecordCountByAddressTypeID(ByVal addressTypeID As Long) As Integer
    connxAddressesSelect2 = dsDefault.GetReadOnlyConnection
    cmxAddressesSelect2 = connxAddressesSelect2.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) WHERE [AddressTypeID] = @AddressTypeID ", False)
    If cmxAddressesSelect2.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If
    cmxAddressesSelect2.SetParameter(0, addressTypeID)
    xAddressesSelect2 = cmxAddressesSelect2.FetchData()
    ' A NULL first column counts as 0, as in the other counts.
    If xAddressesSelect2.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect2.GetInt32(0)
    End If
    xAddressesSelect2.Close()
    dsDefault.CloseConnection(connxAddressesSelect2)
    Return recordCount
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillByStateID(ByVal dataSet As xAddressesDataSet, ByVal stateID As Long) As Integer Implements IxAddressesDataAdapter.FillByStateID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    ' The seeded StateID is the value ScanByStateID binds to @StateID.
    rowxAddresses.StateID = stateID
    Try
      LoadByStateID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillPageByStateID(ByVal dataSet As xAddressesDataSet, ByVal stateID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPageByStateID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.StateID = stateID
    Try
      ' Skips startRow matching rows in AddressID order and adds at most maxRows.
      LoadByStateID(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <param name="stateID"></param>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCountByStateID(ByVal stateID As Long) As Integer Implements IxAddressesDataAdapter.GetRecordCountByStateID
    Dim theCount As Integer
    Try
      InitializeMembers()
      theCount = GetInternalRecordCountByStateID(stateID)
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts rows with this StateID; ScanByStateID passes the seeded row's value when startRow is
  ''' above 0.
  ''' </summary>
  Private Function GetInternalRecordCountByStateID(ByVal stateID As Long) As Integer
    connxAddressesSelect3 = dsDefault.GetReadOnlyConnection
    cmxAddressesSelect3 = connxAddressesSelect3.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) WHERE [StateID] = @StateID ", False)
    If cmxAddressesSelect3.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect3.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
    End If
    cmxAddressesSelect3.SetParameter(0, stateID)
    xAddressesSelect3 = cmxAddressesSelect3.FetchData()
    If xAddressesSelect3.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect3.GetInt32(0)
    End If
    xAddressesSelect3.Close()
    dsDefault.CloseConnection(connxAddressesSelect3)
    Return recordCount
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillBySuburbID(ByVal dataSet As xAddressesDataSet, ByVal suburbID As Long) As Integer Implements IxAddressesDataAdapter.FillBySuburbID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    ' The seeded SuburbID is the value ScanBySuburbID binds to @SuburbID.
    rowxAddresses.SuburbID = suburbID
    Try
      LoadBySuburbID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillPageBySuburbID(ByVal dataSet As xAddressesDataSet, ByVal suburbID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPageBySuburbID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.SuburbID = suburbID
    Try
      ' Skips startRow matching rows in AddressID order and adds at most maxRows.
      LoadBySuburbID(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <param name="suburbID"></param>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCountBySuburbID(ByVal suburbID As Long) As Integer Implements IxAddressesDataAdapter.GetRecordCountBySuburbID
    Dim theCount As Integer
    Try
      InitializeMembers()
      theCount = GetInternalRecordCountBySuburbID(suburbID)
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts rows with this SuburbID; ScanBySuburbID passes the seeded row's value to size a page.
  ''' </summary>
  Private Function GetInternalRecordCountBySuburbID(ByVal suburbID As Long) As Integer
    connxAddressesSelect4 = dsDefault.GetReadOnlyConnection
    cmxAddressesSelect4 = connxAddressesSelect4.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) WHERE [SuburbID] = @SuburbID ", False)
    If cmxAddressesSelect4.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
    End If
    cmxAddressesSelect4.SetParameter(0, suburbID)
    xAddressesSelect4 = cmxAddressesSelect4.FetchData()
    If xAddressesSelect4.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect4.GetInt32(0)
    End If
    xAddressesSelect4.Close()
    dsDefault.CloseConnection(connxAddressesSelect4)
    Return recordCount
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillByCountryID(ByVal dataSet As xAddressesDataSet, ByVal countryID As Long) As Integer Implements IxAddressesDataAdapter.FillByCountryID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    ' The seeded CountryID is the value ScanByCountryID binds to @CountryID.
    rowxAddresses.CountryID = countryID
    Try
      LoadByCountryID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillPageByCountryID(ByVal dataSet As xAddressesDataSet, ByVal countryID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPageByCountryID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.CountryID = countryID
    Try
      ' Skips startRow matching rows in AddressID order and adds at most maxRows.
      LoadByCountryID(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <param name="countryID"></param>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCountByCountryID(ByVal countryID As Long) As Integer Implements IxAddressesDataAdapter.GetRecordCountByCountryID
    Dim theCount As Integer
    Try
      InitializeMembers()
      theCount = GetInternalRecordCountByCountryID(countryID)
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts rows with this CountryID; ScanByCountryID passes the seeded row's value to size a page.
  ''' </summary>
  Private Function GetInternalRecordCountByCountryID(ByVal countryID As Long) As Integer
    connxAddressesSelect5 = dsDefault.GetReadOnlyConnection
    cmxAddressesSelect5 = connxAddressesSelect5.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) WHERE [CountryID] = @CountryID ", False)
    If cmxAddressesSelect5.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect5.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
    End If
    cmxAddressesSelect5.SetParameter(0, countryID)
    xAddressesSelect5 = cmxAddressesSelect5.FetchData()
    If xAddressesSelect5.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect5.GetInt32(0)
    End If
    xAddressesSelect5.Close()
    dsDefault.CloseConnection(connxAddressesSelect5)
    Return recordCount
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillByCompanyID(ByVal dataSet As xAddressesDataSet, ByVal companyID As Long) As Integer Implements IxAddressesDataAdapter.FillByCompanyID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    ' The seeded CompanyID is the value ScanByCompanyID binds to @CompanyID.
    rowxAddresses.CompanyID = companyID
    Try
      LoadByCompanyID(0, -1)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Fills a <see cref="xAddressesDataSet">xAddressesDataSet</see> and returns a xAddressesDataSet containing the data obtained from the Select.
  ''' </summary>
  ''' <param name="dataSet">a <see cref="xAddressesDataSet">xAddressesDataSet</see>
  ''' ...</param>
  Public Overridable Function FillPageByCompanyID(ByVal dataSet As xAddressesDataSet, ByVal companyID As Long, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPageByCompanyID
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
    rowxAddresses.CompanyID = companyID
    Try
      ' Skips startRow matching rows in AddressID order and adds at most maxRows.
      LoadByCompanyID(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <param name="companyID"></param>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCountByCompanyID(ByVal companyID As Long) As Integer Implements IxAddressesDataAdapter.GetRecordCountByCompanyID
    Dim theCount As Integer
    Try
      InitializeMembers()
      theCount = GetInternalRecordCountByCompanyID(companyID)
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts rows with this CompanyID; ScanByCompanyID passes the seeded row's value to size a page.
  ''' </summary>
  Private Function GetInternalRecordCountByCompanyID(ByVal companyID As Long) As Integer
    connxAddressesSelect6 = dsDefault.GetReadOnlyConnection
    cmxAddressesSelect6 = connxAddressesSelect6.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) WHERE [CompanyID] = @CompanyID ", False)
    If cmxAddressesSelect6.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect6.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
    End If
    cmxAddressesSelect6.SetParameter(0, companyID)
    xAddressesSelect6 = cmxAddressesSelect6.FetchData()
    If xAddressesSelect6.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect6.GetInt32(0)
    End If
    xAddressesSelect6.Close()
    dsDefault.CloseConnection(connxAddressesSelect6)
    Return recordCount
  End Function

  Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IxAddressesDataAdapter.Fill
    ' A DataSet that is not an xAddressesDataSet is filled through a typed copy merged into it.
    xAddressesSet = TryCast(dataSet, xAddressesDataSet)
    ' A typed dataset takes the typed overload, which loads all rows or, when the fill parameter
    ' has a Value, the single AddressID.
    If Not xAddressesSet Is Nothing Then
      Return Fill(CType(xAddressesSet, xAddressesDataSet))
    Else
      ' Any other DataSet gets a typed copy filled and merged in; Merge matches tables by name,
      ' and the count returned is the copy's row count.
      xAddressesSet = New xAddressesDataSet
      Fill(xAddressesSet)
      ' xAddressesSet still refers to the copy here, because the typed Fill sets the field back to
      ' the dataset it was given.
      dataSet.Merge(xAddressesSet)
      Return xAddressesSet.Tables(0).Rows.Count
    End If
  End Function

  ''' <summary>
  ''' Pages over the whole table in AddressID order; ScanStartXaddresses turns startRow and maxRows
  ''' into the query.
  ''' </summary>
  Public Overridable Function FillPage(ByVal dataSet As xAddressesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IxAddressesDataAdapter.FillPage
    Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
    InitializeMembers()
    xAddressesSet = CType(dataSet, xAddressesDataSet)
    Try
      LoadChildXaddresses(startRow, maxRows)
      dataSet.AcceptChanges()
    Finally
      Cleanup()
    End Try

    Return dataSet.Tables(0).Rows.Count - rowsBefore
  End Function

  ''' <summary>
  ''' Returns the record count obtained from the Select.
  ''' </summary>
  ''' <remarks>Simply calls the internal record count function (necessary because this may be called from multiple scan methods).</remarks>
  Public Overridable Function GetRecordCount() As Integer Implements IxAddressesDataAdapter.GetRecordCount
    Dim theCount As Integer
    Try
      InitializeMembers()
      ' Counts every row of xAddresses on a read-only connection of this call's DataStore.
      theCount = GetInternalRecordCount()
    Finally
      Cleanup()
    End Try
    Return theCount
  End Function

  ''' <summary>
  ''' Counts all rows of xAddresses; the unfiltered paged scan uses it to size a page.
  ''' </summary>
  Private Function GetInternalRecordCount() As Integer
    connxAddressesSelect7 = dsDefault.GetReadOnlyConnection
    cmxAddressesSelect7 = connxAddressesSelect7.GetCommand("SELECT COUNT(*) FROM [xAddresses] WITH (NOLOCK) ", False)
    xAddressesSelect7 = cmxAddressesSelect7.FetchData()
    If xAddressesSelect7.IsDBNull(0) Then
      recordCount = 0
    Else
      recordCount = xAddressesSelect7.GetInt32(0)
    End If
    xAddressesSelect7.Close()
    dsDefault.CloseConnection(connxAddressesSelect7)
    Return recordCount
  End Function

  ''' <summary>
  ''' Builds the array once through the SqlClient provider factory and returns the same array later,
  ''' so a Value the caller sets on it stays in effect for later Fill(xAddressesDataSet) calls on
  ''' this adapter.
  ''' </summary>
  Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
    If fillDataParameters Is Nothing Then
      Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")

      Dim parameter1 As DbParameter = factory.CreateParameter
      ' Only the Value of this parameter is read, by Fill; the name is not bound to any command.
      parameter1.ParameterName = "AddressID"
      parameter1.DbType = DbType.Int64

      fillDataParameters = New DbParameter() {parameter1}
    End If
    Return fillDataParameters
  End Function

  Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements IDataAdapter.Update, IxAddressesDataAdapter.Update
    InitializeMembers()
    ' A DataSet that is not an xAddressesDataSet leaves the field Nothing and ends in the
    ' ArgumentException below.
    xAddressesSet = TryCast(dataSet, xAddressesDataSet)
    ' The connection is taken before the type check, bound to the Transaction property's value.
    connDefault = dsDefault.GetReadWriteConnection(Me.daCurrentTransaction)
    Dim Ixaddresses As xAddressesDataSet.xAddressesRow
    If Not xAddressesSet Is Nothing Then
      Try
        ' The row writes run between this BeginTransaction and Commit; the first exception stops
        ' the loop and goes to Rollback.
        connDefault.BeginTransaction()
        ' Rows are written in table order, so a failure on one row leaves every later row
        ' unwritten.
        For Each Ixaddresses In xAddressesSet.xAddresses
          rowxAddresses = Ixaddresses
          If Helpers.IsRowChanged(rowxAddresses) Then
            ' Captures the original values and Gx_mode, and for a deleted row swaps rowxAddresses
            ' for a clone, before the branch below picks the statement.
            ReadRowXaddresses()
            ' Added rows are inserted; other changed rows are deleted when ReadRowXaddresses
            ' flagged them, and updated otherwise.
            If rowxAddresses.RowState = DataRowState.Added Then
              InsertXaddresses()
            Else
              If _Gxremove Then
                Delete()
              Else
                UpdateXaddresses()
              End If
            End If
          End If
        Next Ixaddresses
        ' Commit comes before AcceptChanges, so the dataset is marked clean only once the database
        ' has kept the writes.
        connDefault.Commit()
        ' Removes deleted rows from the dataset and marks the rest Unchanged, including inserted
        ' rows with the AddressID taken from SCOPE_IDENTITY.
        dataSet.AcceptChanges()
      Catch ex As Exception
        ' Undoes every write of this call; the dataset keeps its pending changes because
        ' AcceptChanges was not reached.
        connDefault.Rollback()
        Throw ex
      Finally
        Cleanup()
      End Try
    Else
      ' The DataStore is disposed before the argument error is thrown.
      Cleanup()
      Throw New System.ArgumentException(resourceManager.GetString("nulldset"))
    End If
    ' Returns 0 however many rows were written.
    Return 0
  End Function

  ''' <summary>
  ''' Adds the current buffer row to the table; LoadDataXaddresses calls it once per reader row
  ''' before making a new buffer.
  ''' </summary>
  Private Sub LoadRowXaddresses()
    AddRowXaddresses()
  End Sub

  Private Sub ReadRowXaddresses()
    ' Mode.FromRowState maps the row state to the statement type later passed to the Updating
    ' event.
    Gx_mode = Mode.FromRowState(rowxAddresses.RowState)
    ' Rows that came from the database carry an Original version, and that version is what the
    ' stored row must still match.
    If Not (rowxAddresses.RowState = DataRowState.Added) Then
      m__AddressLine1Original = rowxAddresses("AddressLine1", DataRowVersion.Original)
      m__AddressLine2Original = rowxAddresses("AddressLine2", DataRowVersion.Original)
      m__SuburbIDOriginal = rowxAddresses("SuburbID", DataRowVersion.Original)
      m__StateIDOriginal = rowxAddresses("StateID", DataRowVersion.Original)
      m__AddressTypeIDOriginal = rowxAddresses("AddressTypeID", DataRowVersion.Original)
      m__PostcodeIDOriginal = rowxAddresses("PostcodeID", DataRowVersion.Original)
      m__CountryIDOriginal = rowxAddresses("CountryID", DataRowVersion.Original)
      m__CompanyIDOriginal = rowxAddresses("CompanyID", DataRowVersion.Original)
    Else
      ' An Added row has no Original version in ADO.NET, so its current values are taken; the
      ' concurrency check compares nothing when Gx_mode is Insert.
      m__AddressLine1Original = rowxAddresses("AddressLine1")
      m__AddressLine2Original = rowxAddresses("AddressLine2")
      m__SuburbIDOriginal = rowxAddresses("SuburbID")
      m__StateIDOriginal = rowxAddresses("StateID")
      m__AddressTypeIDOriginal = rowxAddresses("AddressTypeID")
      m__PostcodeIDOriginal = rowxAddresses("PostcodeID")
      m__CountryIDOriginal = rowxAddresses("CountryID")
      m__CompanyIDOriginal = rowxAddresses("CompanyID")
    End If
    ' Reading a deleted row's current values throws, so it is replaced by a clone holding the
    ' original values, from which Delete reads the key.
    If rowxAddresses.RowState = DataRowState.Deleted Then
      _Gxremove = True
      rowxAddresses = CType(DataSetUtil.CloneOriginalDataRow(rowxAddresses), xAddressesDataSet.xAddressesRow)
    Else
      _Gxremove = False
    End If
  End Sub

  ''' <summary>
  ''' Runs only after a write reported a foreign key error. Looks up each parent key in turn and
  ''' always ends by throwing: the exception for the first missing parent, or the general
  ''' ForeignKeyNotFoundException when all six exist.
  ''' </summary>
  Private Sub CheckIntegrityErrorsXaddresses()
    ' Each lookup uses its own read-only connection outside the write transaction, closed before
    ' the next lookup or the throw.
    Dim connxAddressTypes As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmxAddressTypes As ReadOnlyCommand = connxAddressTypes.GetCommand("SELECT [AddressTypeID] FROM [xAddressTypes] WITH (NOLOCK) WHERE [AddressTypeID] = @AddressTypeID ", False)
    If cmxAddressTypes.IDbCommand.Parameters.Count = 0 Then
      cmxAddressTypes.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If
    cmxAddressTypes.SetParameter(0, rowxAddresses.Item("AddressTypeID"))
    Dim xAddressTypes As IDataReader = cmxAddressTypes.FetchData()
    ' No row back means no parent with this key. For AddressTypeID 3 present and SuburbID 7
    ' absent, the next lookup throws xSuburbsForeignKeyNotFoundException and the last four never
    ' run.
    If Not cmxAddressTypes.HasMoreRows Then
      xAddressTypes.Close()
      dsDefault.CloseConnection(connxAddressTypes)
      Throw New xAddressTypesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xAddressTypes")))
    End If
    xAddressTypes.Close()
    dsDefault.CloseConnection(connxAddressTypes)

    Dim connxSuburbs As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmxSuburbs As ReadOnlyCommand = connxSuburbs.GetCommand("SELECT [SuburbID] FROM [xSuburbs] WITH (NOLOCK) WHERE [SuburbID] = @SuburbID ", False)
    If cmxSuburbs.IDbCommand.Parameters.Count = 0 Then
      cmxSuburbs.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
    End If
    cmxSuburbs.SetParameter(0, rowxAddresses.Item("SuburbID"))
    Dim xSuburbs As IDataReader = cmxSuburbs.FetchData()
    If Not cmxSuburbs.HasMoreRows Then
      xSuburbs.Close()
      dsDefault.CloseConnection(connxSuburbs)
      Throw New xSuburbsForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xSuburbs")))
    End If
    xSuburbs.Close()
    dsDefault.CloseConnection(connxSuburbs)

    Dim connxStates As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmxStates As ReadOnlyCommand = connxStates.GetCommand("SELECT [StateID] FROM [xStates] WITH (NOLOCK) WHERE [StateID] = @StateID ", False)
    If cmxStates.IDbCommand.Parameters.Count = 0 Then
      cmxStates.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
    End If
    cmxStates.SetParameter(0, rowxAddresses.Item("StateID"))
    Dim xStates As IDataReader = cmxStates.FetchData()
    If Not cmxStates.HasMoreRows Then
      xStates.Close()
      dsDefault.CloseConnection(connxStates)
      Throw New xStatesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xStates")))
    End If
    xStates.Close()
    dsDefault.CloseConnection(connxStates)

    Dim connxPostcodes As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmxPostcodes As ReadOnlyCommand = connxPostcodes.GetCommand("SELECT [PostcodeID] FROM [xPostcodes] WITH (NOLOCK) WHERE [PostcodeID] = @PostcodeID ", False)
    If cmxPostcodes.IDbCommand.Parameters.Count = 0 Then
      cmxPostcodes.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    End If
    cmxPostcodes.SetParameter(0, rowxAddresses.Item("PostcodeID"))
    Dim xPostcodes As IDataReader = cmxPostcodes.FetchData()
    If Not cmxPostcodes.HasMoreRows Then
      xPostcodes.Close()
      dsDefault.CloseConnection(connxPostcodes)
      Throw New xPostcodesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xPostcodes")))
    End If
    xPostcodes.Close()
    dsDefault.CloseConnection(connxPostcodes)

    Dim connxCountries As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmxCountries As ReadOnlyCommand = connxCountries.GetCommand("SELECT [CountryID] FROM [xCountries] WITH (NOLOCK) WHERE [CountryID] = @CountryID ", False)
    If cmxCountries.IDbCommand.Parameters.Count = 0 Then
      cmxCountries.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
    End If
    cmxCountries.SetParameter(0, rowxAddresses.Item("CountryID"))
    Dim xCountries As IDataReader = cmxCountries.FetchData()
    If Not cmxCountries.HasMoreRows Then
      xCountries.Close()
      dsDefault.CloseConnection(connxCountries)
      Throw New xCountriesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCountries")))
    End If
    xCountries.Close()
    dsDefault.CloseConnection(connxCountries)

    Dim connxCompanies As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmxCompanies As ReadOnlyCommand = connxCompanies.GetCommand("SELECT [CompanyID] FROM [xCompanies] WITH (NOLOCK) WHERE [CompanyID] = @CompanyID ", False)
    If cmxCompanies.IDbCommand.Parameters.Count = 0 Then
      cmxCompanies.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
    End If
    cmxCompanies.SetParameter(0, rowxAddresses.Item("CompanyID"))
    Dim xCompanies As IDataReader = cmxCompanies.FetchData()
    If Not cmxCompanies.HasMoreRows Then
      xCompanies.Close()
      dsDefault.CloseConnection(connxCompanies)
      Throw New xCompaniesForeignKeyNotFoundException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("xCompanies")))
    End If
    xCompanies.Close()
    dsDefault.CloseConnection(connxCompanies)

    ' Reached only when all six parent keys were found.
    Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
  End Sub

  ''' <summary>
  ''' Reads one row by AddressID into rowxAddresses and sets RcdFound13 to 1 when found and 0 when
  ''' not.
  ''' </summary>
  Private Sub GetByPrimaryKey()
    Dim connDefault As ReadOnlyConnection = dsDefault.GetReadOnlyConnection
    Dim cmDefault As ReadOnlyCommand = connDefault.GetCommand("SELECT [AddressID], [AddressLine1], [AddressLine2], [SuburbID], [StateID], [AddressTypeID], [PostcodeID], [CountryID], [CompanyID] FROM [xAddresses] WITH (NOLOCK) WHERE [AddressID] = @AddressID ", False)
    If cmDefault.IDbCommand.Parameters.Count = 0 Then
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressID", DbType.Int64))
    End If
    cmDefault.SetParameter(0, rowxAddresses.Item("AddressID"))
    Dim xDefault As IDataReader = cmDefault.FetchData()
    If cmDefault.HasMoreRows Then
      RcdFound13 = 1
      ' Reader ordinals follow the column order of the SELECT above.
      rowxAddresses.Item("AddressID") = dsDefault.Db.GetInt64(xDefault, 0)
      rowxAddresses.Item("AddressLine1") = dsDefault.Db.GetString(xDefault, 1)
      rowxAddresses.Item("AddressLine2") = dsDefault.Db.GetString(xDefault, 2)
      rowxAddresses.Item("SuburbID") = dsDefault.Db.GetInt64(xDefault, 3)
      rowxAddresses.Item("StateID") = dsDefault.Db.GetInt64(xDefault, 4)
      rowxAddresses.Item("AddressTypeID") = dsDefault.Db.GetInt64(xDefault, 5)
      rowxAddresses.Item("PostcodeID") = dsDefault.Db.GetInt64(xDefault, 6)
      rowxAddresses.Item("CountryID") = dsDefault.Db.GetInt64(xDefault, 7)
      rowxAddresses.Item("CompanyID") = dsDefault.Db.GetInt64(xDefault, 8)
      sMode13 = Gx_mode
      Gx_mode = System.Data.StatementType.Select
      Gx_mode = sMode13
    Else
      RcdFound13 = 0
    End If
    xDefault.Close()
    dsDefault.CloseConnection(connDefault)
  End Sub

  Private Sub CheckOptimisticConcurrencyXaddresses()
    ' Runs for every Gx_mode except Insert, since an insert has no stored row to compare.
    If Not (Gx_mode = System.Data.StatementType.Insert) Then
      ' UPDLOCK on the read-write connection holds an update lock on the row until the transaction
      ' ends, so another writer cannot change it between this check and the write.
      Dim cmDefault As ReadWriteCommand = connDefault.GetCommand("SELECT [AddressID], [AddressLine1], [AddressLine2], [SuburbID], [StateID], [AddressTypeID], [PostcodeID], [CountryID], [CompanyID] FROM [xAddresses] WITH (UPDLOCK) WHERE [AddressID] = @AddressID ", False)
      If cmDefault.IDbCommand.Parameters.Count = 0 Then
        cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressID", DbType.Int64))
      End If
      cmDefault.SetParameter(0, rowxAddresses.Item("AddressID"))
      Dim xDefault As IDataReader = cmDefault.FetchData()
      If cmDefault.Locked Then
        xDefault.Close()
        Throw New xAddressesDataLockedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("xAddresses")))
      End If
      ' Reset for each row, because the If below only sets it to True and a True left from an
      ' earlier row would fail this one.
      _Condition = False
      ' A missing row short-circuits before any column is read. Strings go through
      ' StringUtil.ObjectStringEquals and keys through Equals on the boxed original, so an
      ' original SuburbID of 5 against a stored 6 counts as changed.
      If (Not cmDefault.HasMoreRows) OrElse _
        (Not StringUtil.ObjectStringEquals(Me.m__AddressLine1Original, dsDefault.Db.GetString(xDefault, 1))) OrElse _
        (Not StringUtil.ObjectStringEquals(Me.m__AddressLine2Original, dsDefault.Db.GetString(xDefault, 2))) OrElse _
        (Not m__SuburbIDOriginal.Equals(dsDefault.Db.GetInt64(xDefault, 3))) OrElse _
        (Not m__StateIDOriginal.Equals(dsDefault.Db.GetInt64(xDefault, 4))) OrElse _
        (Not m__AddressTypeIDOriginal.Equals(dsDefault.Db.GetInt64(xDefault, 5))) Then
        _Condition = True
      End If
      ' With _Condition True, OrElse skips the remaining reads, so an empty reader is not read
      ' here either.
      If _Condition OrElse _
        (Not m__PostcodeIDOriginal.Equals(dsDefault.Db.GetInt64(xDefault, 6))) OrElse _
        (Not m__CountryIDOriginal.Equals(dsDefault.Db.GetInt64(xDefault, 7))) OrElse _
        (Not m__CompanyIDOriginal.Equals(dsDefault.Db.GetInt64(xDefault, 8))) Then
        xDefault.Close()
        Throw New xAddressesDataChangedException(String.Format(CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("xAddresses")))
      End If
      ' Closes the reader on the success path; the lock taken by the SELECT stays with the
      ' transaction.
      xDefault.Close()
    End If
  End Sub

  Private Sub InsertXaddresses()
    ' Compares nothing when Gx_mode is Insert.
    CheckOptimisticConcurrencyXaddresses()
    ' Updating is raised before the parameters are bound, so column edits a handler makes on e.Row
    ' are what get inserted.
    AfterConfirmXaddresses()
    ' AddressID is left out of the column list; the batch returns the new identity through
    ' SCOPE_IDENTITY(), which only sees identities made in the same scope.
    Dim cmDefault As ReadWriteCommand = connDefault.GetCommand("INSERT INTO [xAddresses] ([AddressLine1], [AddressLine2], [SuburbID], [StateID], [AddressTypeID], [PostcodeID], [CountryID], [CompanyID]) VALUES (@AddressLine1, @AddressLine2, @SuburbID, @StateID, @AddressTypeID, @PostcodeID, @CountryID, @CompanyID); SELECT SCOPE_IDENTITY()", False)
    If cmDefault.IDbCommand.Parameters.Count = 0 Then
      ' Both address lines are sent as ANSI strings of size 50.
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressLine1", DbType.AnsiString, 50))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressLine2", DbType.AnsiString, 50))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
    End If
    ' Adds foreign key and unique index errors to the command's ErrorMask; the outcome is then
    ' read from DupKey and ForeignKeyError below.
    cmDefault.ErrorMask = cmDefault.ErrorMask Or ErrorMask.ForeignKeyError
    cmDefault.ErrorMask = cmDefault.ErrorMask Or ErrorMask.UniqueIndexError
    cmDefault.SetParameter(0, rowxAddresses.Item("AddressLine1"))
    cmDefault.SetParameter(1, rowxAddresses.Item("AddressLine2"))
    cmDefault.SetParameter(2, rowxAddresses.Item("SuburbID"))
    cmDefault.SetParameter(3, rowxAddresses.Item("StateID"))
    cmDefault.SetParameter(4, rowxAddresses.Item("AddressTypeID"))
    cmDefault.SetParameter(5, rowxAddresses.Item("PostcodeID"))
    cmDefault.SetParameter(6, rowxAddresses.Item("CountryID"))
    cmDefault.SetParameter(7, rowxAddresses.Item("CompanyID"))
    Dim IdentityReader As IDataReader = cmDefault.FetchData()
    ' A duplicate key throws here and, through Update's catch, rolls back every write of the call.
    If cmDefault.DupKey Then
      IdentityReader.Close()
      Throw New Deklarit.DuplicateKeyException(resourceManager.GetString("noupdate"))
    End If
    If Not cmDefault.ForeignKeyError AndAlso Not cmDefault.DupKey Then
      ' SCOPE_IDENTITY returns a numeric value, read as Decimal and converted: 1042D becomes
      ' 1042L, written to the row so the dataset holds the database key.
      rowxAddresses.AddressID = Convert.ToInt64(IdentityReader.GetDecimal(0))
      IdentityReader.Close()
    End If
    ' CheckIntegrityErrorsXaddresses always throws, so the Updated event below is raised only for
    ' an insert without key errors.
    If cmDefault.ForeignKeyError Then
      CheckIntegrityErrorsXaddresses()
    End If
    OnxAddressesUpdated(New xAddressesEventArgs(rowxAddresses, StatementType.Insert))
    EndLevelXaddresses()
  End Sub

  Private Sub UpdateXaddresses()
    ' Fails on a lock or on any column differing from its original before anything is written.
    CheckOptimisticConcurrencyXaddresses()
    AfterConfirmXaddresses()
    ' Every column is rewritten from the row whether it changed or not; AddressID is bound last,
    ' as the ninth parameter, for the WHERE.
    Dim cmDefault As ReadWriteCommand = connDefault.GetCommand("UPDATE [xAddresses] SET [AddressLine1]=@AddressLine1, [AddressLine2]=@AddressLine2, [SuburbID]=@SuburbID, [StateID]=@StateID, [AddressTypeID]=@AddressTypeID, [PostcodeID]=@PostcodeID, [CountryID]=@CountryID, [CompanyID]=@CompanyID  WHERE [AddressID] = @AddressID", False)
    If cmDefault.IDbCommand.Parameters.Count = 0 Then
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressLine1", DbType.AnsiString, 50))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressLine2", DbType.AnsiString, 50))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressID", DbType.Int64))
    End If
    ' Only the foreign key error is added to the mask for this statement.
    cmDefault.ErrorMask = cmDefault.ErrorMask Or ErrorMask.ForeignKeyError
    cmDefault.SetParameter(0, rowxAddresses.Item("AddressLine1"))
    cmDefault.SetParameter(1, rowxAddresses.Item("AddressLine2"))
    cmDefault.SetParameter(2, rowxAddresses.Item("SuburbID"))
    cmDefault.SetParameter(3, rowxAddresses.Item("StateID"))
    cmDefault.SetParameter(4, rowxAddresses.Item("AddressTypeID"))
    cmDefault.SetParameter(5, rowxAddresses.Item("PostcodeID"))
    cmDefault.SetParameter(6, rowxAddresses.Item("CountryID"))
    cmDefault.SetParameter(7, rowxAddresses.Item("CompanyID"))
    cmDefault.SetParameter(8, rowxAddresses.Item("AddressID"))
    ' Runs the statement without reading a result.
    cmDefault.ExecuteStmt()
    ' A failed parent reference ends in one of the lookup exceptions, so Updated is not raised for
    ' it.
    If cmDefault.ForeignKeyError Then
      CheckIntegrityErrorsXaddresses()
    End If
    OnxAddressesUpdated(New xAddressesEventArgs(rowxAddresses, StatementType.Update))
    EndLevelXaddresses()
  End Sub

  Private Sub Delete()
    ' Set before the check so the stored row is compared with the originals captured by
    ' ReadRowXaddresses.
    Gx_mode = System.Data.StatementType.Delete
    CheckOptimisticConcurrencyXaddresses()
    AfterConfirmXaddresses()
    Dim cmDefault As ReadWriteCommand = connDefault.GetCommand("DELETE FROM [xAddresses] " & " WHERE [AddressID] = @AddressID", False)
    If cmDefault.IDbCommand.Parameters.Count = 0 Then
      cmDefault.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressID", DbType.Int64))
    End If
    ' On a DELETE a foreign key error means other rows still reference this address.
    cmDefault.ErrorMask = cmDefault.ErrorMask Or ErrorMask.ForeignKeyError
    cmDefault.SetParameter(0, rowxAddresses.Item("AddressID"))
    cmDefault.ExecuteStmt()
    If cmDefault.ForeignKeyError Then
      ' No parent lookup runs for a delete; the general exception carries the refinterror text.
      Throw New ForeignKeyNotFoundException(resourceManager.GetString("refinterror"))
    End If
    OnxAddressesUpdated(New xAddressesEventArgs(rowxAddresses, StatementType.Delete))
    ' rowxAddresses is the clone ReadRowXaddresses made, so this acts on the clone; the dataset's
    ' own row leaves at AcceptChanges in Update.
    rowxAddresses.Delete()
    sMode13 = Gx_mode
    ' Gx_mode is held at Delete across EndLevelXaddresses, then restored from sMode13.
    Gx_mode = System.Data.StatementType.Delete
    EndLevelXaddresses()
    Gx_mode = sMode13
  End Sub

  Private Sub EndLevelXaddresses()
    ' Cleared after each completed write.
    IsModified = 0
  End Sub

  ''' <summary>
  ''' Query for one AddressID: no paging when maxRows is negative, TOP maxRows when startRow is 0,
  ''' and otherwise a nested query that skips the first startRow keys in AddressID order.
  ''' </summary>
  Private Sub ScanByAddressID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    m_WhereString = " WHERE TM1.[AddressID] = @AddressID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        rowCount = GetInternalRecordCount()
        ' Rows left for the page: with 25 matches, startRow 20 and maxRows 10, 25 is below 30 but
        ' not below 20, giving 5; with startRow 30 it gives 0.
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        ' An empty page returns before any query is sent, so nothing is loaded and RcdFound13
        ' keeps the 0 set by Initialize.
        If m_TopRowCount = 0 Then
          Return
        End If
        ' The innermost query lists the first startRow keys, the middle one takes the next maxRows
        ' keys not in that list, and the outer one returns their full rows sorted by AddressID.
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressID", DbType.Int64))
    End If
    ' The key is read from the seeded row buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("AddressID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    ' Cleared before ScanLoadXaddresses sets it from the first read.
    RcdFound13 = 0
    ScanLoadXaddresses()
    ' Copies the result into the table, up to maxRows rows, then closes the reader and connection.
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanByCompanyID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' The filter appears in both the middle and the innermost query, so skip and take both count
    ' only this company's rows.
    m_WhereString = " WHERE TM1.[CompanyID] = @CompanyID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Sizes the page with the count of rows for the seeded CompanyID.
        rowCount = GetInternalRecordCountByCompanyID(rowxAddresses.CompanyID)
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CompanyID", DbType.Int64))
    End If
    ' Binds the CompanyID the public fill seeded into the buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("CompanyID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanByCountryID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' Filter on the seeded CountryID, shared by the middle and innermost queries of the paged
    ' form.
    m_WhereString = " WHERE TM1.[CountryID] = @CountryID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Sizes the page with the count of rows for the seeded CountryID.
        rowCount = GetInternalRecordCountByCountryID(rowxAddresses.CountryID)
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@CountryID", DbType.Int64))
    End If
    ' Binds the CountryID the public fill seeded into the buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("CountryID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanBySuburbID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' Filter on the seeded SuburbID, shared by the middle and innermost queries of the paged form.
    m_WhereString = " WHERE TM1.[SuburbID] = @SuburbID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Sizes the page with the count of rows for the seeded SuburbID.
        rowCount = GetInternalRecordCountBySuburbID(rowxAddresses.SuburbID)
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@SuburbID", DbType.Int64))
    End If
    ' Binds the SuburbID the public fill seeded into the buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("SuburbID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanByStateID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' Filter on the seeded StateID, shared by the middle and innermost queries of the paged form.
    m_WhereString = " WHERE TM1.[StateID] = @StateID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Sizes the page with the count of rows for the seeded StateID.
        rowCount = GetInternalRecordCountByStateID(rowxAddresses.StateID)
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StateID", DbType.Int64))
    End If
    ' Binds the StateID the public fill seeded into the buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("StateID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanByAddressTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' Filter on the seeded AddressTypeID, shared by the middle and innermost queries of the paged
    ' form.
    m_WhereString = " WHERE TM1.[AddressTypeID] = @AddressTypeID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Sizes the page with the count of rows for the seeded AddressTypeID.
        rowCount = GetInternalRecordCountByAddressTypeID(rowxAddresses.AddressTypeID)
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@AddressTypeID", DbType.Int64))
    End If
    ' Binds the AddressTypeID the public fill seeded into the buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("AddressTypeID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanByPostcodeID(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' Filter on the seeded PostcodeID, shared by the middle and innermost queries of the paged
    ' form.
    m_WhereString = " WHERE TM1.[PostcodeID] = @PostcodeID"
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' Sizes the page with the count of rows for the seeded PostcodeID.
        rowCount = GetInternalRecordCountByPostcodeID(rowxAddresses.PostcodeID)
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & "" & Me.sWhereSep & "TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    If cmxAddressesSelect10.IDbCommand.Parameters.Count = 0 Then
      cmxAddressesSelect10.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@PostcodeID", DbType.Int64))
    End If
    ' Binds the PostcodeID the public fill seeded into the buffer.
    cmxAddressesSelect10.SetParameter(0, rowxAddresses.Item("PostcodeID"))
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanStartXaddresses(ByVal startRow As Integer, ByVal maxRows As Integer)
    connxAddressesSelect10 = dsDefault.GetReadOnlyConnection()
    ' No filter: the paged SQL below writes its own WHERE before the NOT IN.
    m_WhereString = ""
    Dim rowCount As Integer
    If (maxRows >= 0) Then
      If (startRow = 0) Then
        scmdbuf = "SELECT TOP " & maxRows.ToString + "  " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]"
      Else
        If m_WhereString.TrimEnd(" "c) = String.Empty.TrimEnd(" "c) Then
          sWhereSep = " WHERE "
        Else
          sWhereSep = " AND "
        End If
        ' The whole-table count sizes the page.
        rowCount = GetInternalRecordCount()
        m_TopRowCount = CInt(IIf(rowCount >= (startRow + maxRows), maxRows, IIf(rowCount >= startRow, rowCount - startRow, 0)))
        If m_TopRowCount = 0 Then
          Return
        End If
        ' For startRow 40 and maxRows 20 this returns the rows at positions 41 to 60 in AddressID
        ' order.
        scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] IN ( SELECT TOP " & maxRows.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK) WHERE TM1.[AddressID] NOT IN ( SELECT TOP " & startRow.ToString + " TM1.[AddressID]  FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]) ORDER BY TM1.[AddressID]"
      End If
    Else
      scmdbuf = "SELECT " & m_SelectString13 & " FROM [xAddresses] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[AddressID] "
    End If
    cmxAddressesSelect10 = connxAddressesSelect10.GetCommand(scmdbuf, False)
    ' The unfiltered query has no parameter to bind.
    xAddressesSelect10 = cmxAddressesSelect10.FetchData()
    RcdFound13 = 0
    ScanLoadXaddresses()
    LoadDataXaddresses(maxRows)
  End Sub

  Private Sub ScanNextXaddresses()
    ' Advances the reader and stores whether a row was read, which ScanLoadXaddresses tests.
    cmxAddressesSelect10.HasMoreRows = xAddressesSelect10.Read()
    ' Cleared so a reader with no further row leaves it at 0 and ends the load loop.
    RcdFound13 = 0
    ScanLoadXaddresses()
  End Sub

  Private Sub ScanLoadXaddresses()
    ' Scans count as Select for Gx_mode.
    Gx_mode = System.Data.StatementType.Select
    ' Copies the current reader row into the buffer by ordinal, in the order of m_SelectString13.
    ' With no current row the buffer is left alone and RcdFound13 stays as the caller set it.
    If cmxAddressesSelect10.HasMoreRows Then
      RcdFound13 = 1
      rowxAddresses.Item("AddressID") = dsDefault.Db.GetInt64(xAddressesSelect10, 0)
      rowxAddresses.Item("AddressLine1") = dsDefault.Db.GetString(xAddressesSelect10, 1)
      rowxAddresses.Item("AddressLine2") = dsDefault.Db.GetString(xAddressesSelect10, 2)
      rowxAddresses.Item("SuburbID") = dsDefault.Db.GetInt64(xAddressesSelect10, 3)
      rowxAddresses.Item("StateID") = dsDefault.Db.GetInt64(xAddressesSelect10, 4)
      rowxAddresses.Item("AddressTypeID") = dsDefault.Db.GetInt64(xAddressesSelect10, 5)
      rowxAddresses.Item("PostcodeID") = dsDefault.Db.GetInt64(xAddressesSelect10, 6)
      rowxAddresses.Item("CountryID") = dsDefault.Db.GetInt64(xAddressesSelect10, 7)
      rowxAddresses.Item("CompanyID") = dsDefault.Db.GetInt64(xAddressesSelect10, 8)
    End If
  End Sub

  Private Sub ScanEndXaddresses()
    ' Closes the reader before handing the connection back; called once at the end of every load
    ' that ran a query.
    xAddressesSelect10.Close()
    dsDefault.CloseConnection(connxAddressesSelect10)
  End Sub

  Private Sub AfterConfirmXaddresses()
    ' Raised with the current Gx_mode; each write calls it after its concurrency check.
    OnxAddressesUpdating(New xAddressesEventArgs(rowxAddresses, Gx_mode))
  End Sub

  Private Sub CreateNewRowXaddresses()
    ' Detached buffer for the next reader row; it joins the table only through AddRowXaddresses.
    rowxAddresses = xAddressesSet.xAddresses.NewxAddressesRow
  End Sub

  ''' <summary>
  ''' Unfiltered form of the LoadBy methods, with a fresh buffer because no key has to be seeded.
  ''' </summary>
  Private Sub LoadChildXaddresses(ByVal startRow As Integer, ByVal maxRows As Integer)
    CreateNewRowXaddresses()
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    ' BeginLoadData suspends notifications, index upkeep and constraints while rows are added;
    ' EndLoadData turns them back on and throws if the loaded rows break a constraint.
    xAddressesSet.xAddresses.BeginLoadData()
    ScanStartXaddresses(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    ' Restores EnforceConstraints to the value it had before loading.
    xAddressesSet.EnforceConstraints = enforce
  End Sub

  ''' <summary>
  ''' Adds reader rows until the reader runs out or maxRows rows were added; a negative maxRows
  ''' never equals the count, so it means no limit.
  ''' </summary>
  Private Sub LoadDataXaddresses(ByVal maxRows As Integer)
    Dim rowCount As Integer = 0
    If Not RcdFound13 = 0 Then
      ScanLoadXaddresses()
      ' With maxRows 2 and three rows waiting, two rows are added and the third is read into the
      ' new buffer but not added.
      While (Not RcdFound13 = 0) AndAlso Not (rowCount = maxRows)
        rowCount = rowCount + 1
        LoadRowXaddresses()
        ' The added row is now in the table, so a new buffer is made before the next read
        ' overwrites columns.
        CreateNewRowXaddresses()
        ScanNextXaddresses()
      End While
    End If
    ' The last ScanNextXaddresses leaves RcdFound13 at 0 when the reader is exhausted, so it is
    ' set back to 1 when anything was loaded.
    If rowCount > 0 Then
      RcdFound13 = 1
    End If
    ' Runs whether or not any row was found, closing the reader and returning the connection.
    ScanEndXaddresses()
    If xAddressesSet.xAddresses.Count > 0 Then
      ' Points rowxAddresses at the table's last row, which can be a row that was there before
      ' this load.
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Suspends loading checks, runs the scan, restores them, and points rowxAddresses at the table's
  ''' last row; the other LoadBy methods follow the same steps.
  ''' </summary>
  Private Sub LoadByAddressID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanByAddressID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Same steps as LoadByAddressID with the PostcodeID scan.
  ''' </summary>
  Private Sub LoadByPostcodeID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanByPostcodeID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Same steps as LoadByAddressID with the AddressTypeID scan.
  ''' </summary>
  Private Sub LoadByAddressTypeID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanByAddressTypeID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Same steps as LoadByAddressID with the StateID scan.
  ''' </summary>
  Private Sub LoadByStateID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanByStateID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Same steps as LoadByAddressID with the SuburbID scan.
  ''' </summary>
  Private Sub LoadBySuburbID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanBySuburbID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Same steps as LoadByAddressID with the CountryID scan.
  ''' </summary>
  Private Sub LoadByCountryID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanByCountryID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  ''' <summary>
  ''' Same steps as LoadByAddressID with the CompanyID scan.
  ''' </summary>
  Private Sub LoadByCompanyID(ByVal startRow As Integer, ByVal maxRows As Integer)
    Dim enforce As Boolean = xAddressesSet.EnforceConstraints
    xAddressesSet.xAddresses.BeginLoadData()
    ScanByCompanyID(startRow, maxRows)
    xAddressesSet.xAddresses.EndLoadData()
    xAddressesSet.EnforceConstraints = enforce
    If (xAddressesSet.xAddresses.Count > 0) Then
      rowxAddresses = CType(xAddressesSet.xAddresses(xAddressesSet.xAddresses.Count - 1), xAddressesDataSet.xAddressesRow)
    End If
  End Sub

  Private Sub AddRowXaddresses()
    ' After this the row belongs to the table, so it can no longer serve as the buffer.
    xAddressesSet.xAddresses.AddxAddressesRow(rowxAddresses)
  End Sub

  Private Sub OnxAddressesUpdated(ByVal e As xAddressesEventArgs)
    ' Handlers run synchronously inside the write, so an exception a handler throws rolls back the
    ' whole Update.
    RaiseEvent xAddressesUpdated(Me, e)
  End Sub

  Private Sub OnxAddressesUpdating(ByVal e As xAddressesEventArgs)
    ' Handlers run before the statement; an exception thrown here stops the write and rolls back
    ' the transaction.
    RaiseEvent xAddressesUpdating(Me, e)
  End Sub

  Protected Sub Cleanup()
    ' Disposes the per-call DataStore; a later call works because InitializeMembers builds a new
    ' one.
    dsDefault.Dispose()
  End Sub

  Private Sub Initialize()
    ' Shared message resources for the exception texts.
    resourceManager = Deklarit.Utils.ResourceManager.Instance
    ' Table names come from the Tables resource in this assembly.
    resourceManagerTables = New System.Resources.ResourceManager("Tables", GetType(xAddressesDataAdapter).Assembly)
    RcdFound13 = 0
    scmdbuf = ""
    recordCount = 0
    _Gxremove = False
    ' Fresh Object placeholders until ReadRowXaddresses stores the real values; a bare Object
    ' equals only itself.
    m__AddressLine1Original = New Object
    m__AddressLine2Original = New Object
    m__SuburbIDOriginal = New Object
    m__StateIDOriginal = New Object
    m__AddressTypeIDOriginal = New Object
    m__PostcodeIDOriginal = New Object
    m__CountryIDOriginal = New Object
    m__CompanyIDOriginal = New Object
    _Condition = False
    IsModified = 0
    m_WhereString = ""
    sWhereSep = ""
    m_TopRowCount = 0
    ' When no transaction was set, the one stored in the thread's named slot is used. Once set,
    ' the property keeps it for later calls on this adapter until it completes.
    If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
      ' The slot named by DeklaritTransaction.TransactionSlotName is read from the current thread,
      ' so a transaction placed there on another thread is not seen.
      Me.Transaction = CType(Threading.Thread.GetData(Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), System.Data.IDbTransaction)
    End If
  End Sub

End Class
