Option Strict Off
Option Explicit On

Imports Deklarit
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Data.Common


Public Class ptStageDataAdapter
    Implements System.Data.IDataAdapter, IptStageDataAdapter
    Private ptStageSet As ptStageDataSet
    Private daCurrentTransaction As IDbTransaction
    Private rowptStage As ptStageDataSet.ptStageRow

    Private fillDataParameters As DbParameter()

    'Revision No.: 30
    '------------------------

    Private ReadOnly m_SelectString30 As String = "TM1.[StageID], TM1.[StageDescription], TM1.[StageIsActive]"

    Private RcdFound30 As Short
    Private IsModified As Short
    Private recordCount As Integer
    Private m_TopRowCount As Integer
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private _Gxremove As Boolean
    Private dsDefault As DataStore
    Private resourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager
    Private connptStageSelect1 As ReadOnlyConnection
    Private cmptStageSelect1 As ReadOnlyCommand
    Private ptStageSelect1 As IDataReader
    Private connDefault As ReadWriteConnection
    Private connptStageSelect4 As ReadOnlyConnection
    Private cmptStageSelect4 As ReadOnlyCommand
    Private ptStageSelect4 As IDataReader
    Private Gx_mode As StatementType
    Private sMode30 As StatementType
    Private m__StageDescriptionOriginal As Object
    Private m__StageIsActiveOriginal As Object

    Public Sub New()
        MyBase.New()
    End Sub


    Private Sub InitializeMembers()
        ptStageSet = New ptStageDataSet
        Initialize()
        dsDefault = New DataStore(New SqlServerHandler, "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
         
    End Sub


#Region "Properties"

    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal value As IDbTransaction)
            daCurrentTransaction = value
        End Set
    End Property

    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
            ' Method is not used.
        End Set
    End Property

    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
            ' Method is not used.
        End Set
    End Property

    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            Dim tableMapping As New System.Data.Common.DataTableMappingCollection
            Return tableMapping
        End Get
    End Property

    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As System.Data.SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
        ' Empty implementation.
        ' This is so no exception is thrown if called.
        Dim dataTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(dataTables, 0)
        Return dataTables
    End Function

#End Region

#Region "Fill"

    ''' <summary>
    ''' Fills a dataset with row specified by dataRecord.
    ''' </summary>
    ''' <param name="dataSet">A strongly-typed dataset.</param>
    ''' <param name="dataRecord">The data record to base the fill on.</param>
    '''
    Public Overridable Overloads Function Fill(ByVal dataSet As ptStageDataSet, ByVal dataRecord As IDataRecord) As Integer
         
         
        Return Fill(dataSet, CType(dataRecord("StageID"), Long)) 
         
    End Function

    Public Overridable Overloads Function Fill(ByVal dataSet As ptStageDataSet, ByVal dataRecord As DataRow) As Integer
         
         
        Return Fill(dataSet, CType(dataRecord("StageID"), Long)) 
         
    End Function

    ''' <summary>
    ''' Fills a data set with a record identified by tableName and its primary key(s)
    ''' </summary>
    ''' <param name="dataSet">The strongly-typed data set.</param>
    ''' <param name="stageID">Identifies the record to fetch.</param>
    ''' 
    Public Overridable Overloads Function Fill(ByVal dataSet As ptStageDataSet, ByVal stageID As Long) As Integer Implements IptStageDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
     
        If (Not (FillByStageID(dataSet, stageID))) Then
            Throw New ptStageNotFoundException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("inex"), resourceManagerTables.GetString("ptStage")))
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore

    End Function


    Public Overridable Overloads Function Fill(ByVal dataSet As ptStageDataSet) As Integer Implements IptStageDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        
            
        If Not fillDataParameters Is Nothing AndAlso Not fillDataParameters(0).Value Is Nothing Then
            Fill(dataSet, Long.Parse(fillDataParameters(0).Value.ToString()))
        Else
             Try

                    InitializeMembers()
                    ptStageSet = dataSet
                    LoadChildPtstage(0, -1)
                    dataSet.AcceptChanges()
             Finally
                    Cleanup()
             End Try

        End If

        Return dataSet.Tables(0).Rows.Count - rowsBefore
        
    End Function

    Public Overridable Overloads Function FillByStageID(ByVal dataSet As ptStageDataSet, ByVal stageID As Long) As Boolean Implements IptStageDataAdapter.FillByStageID
         
        InitializeMembers()
        ptStageSet = dataSet
        
        rowptStage = ptStageSet.ptStage.NewptStageRow
        rowptStage.StageID = stageID

         Try
            LoadByStageID(0, -1)
            dataSet.AcceptChanges()
         Finally
            Cleanup()
         End Try

        If RcdFound30 = 0 Then
            Return False
        End If
       
        Return True 
    End Function


    ''' <summary>
    ''' Fills an untyped dataset with the current record
    ''' </summary>
    ''' <param name="dataSet">An untyped dataset.</param>
    '''
    Public Overridable Overloads Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IptStageDataAdapter.Fill
        ptStageSet = TryCast(dataSet, ptStageDataSet)
        If Not ptStageSet Is Nothing Then
            Return Fill(ptStageSet)
        End If
        ptStageSet = New ptStageDataSet
        Fill(ptStageSet)
        dataSet.Merge(ptStageSet)
        Return ptStageSet.Tables(0).Rows.Count
    End Function
    'revision 30
    Public Overridable Overloads Function FillPage(ByVal dataSet As ptStageDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IptStageDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count

        InitializeMembers()
        ptStageSet = dataSet

         Try
            LoadChildPtstage(startRow, maxRows)
            dataSet.AcceptChanges()
         Finally
            Cleanup()
         End Try

        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Returns a count of all the rows which would be returned by fill.
    ''' </summary>
    ''' <returns>The number of rows that would be returned by fill.</returns>
    Public Overridable Function GetRecordCount() As Integer Implements IptStageDataAdapter.GetRecordCount
        Try
            InitializeMembers()
            Return GetInternalRecordCount()
        Finally
            Cleanup()
        End Try

    End Function

    Private Function GetInternalRecordCount() As Integer

        connptStageSelect1 = dsDefault.GetReadOnlyConnection()

        cmptStageSelect1 = connptStageSelect1.GetCommand("SELECT COUNT(*) FROM [ptStage] WITH (NOLOCK) ", False)
        ptStageSelect1 = cmptStageSelect1.FetchData()
        If ptStageSelect1.IsDBNull(0) Then
            recordCount = 0
        Else
            recordCount = ptStageSelect1.GetInt32(0)
        End If
        ptStageSelect1.Close()
        dsDefault.CloseConnection(connptStageSelect1)
        Return recordCount

    End Function

    ''' <summary>
    ''' Gets the fill parameters.  This version of the method is primarily for use in web methods.
    ''' </summary>
    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters

        'List the parameters that are in the where clause of the default (ID) select.
        If (fillDataParameters Is Nothing) Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim param As DbParameter = factory.CreateParameter
            param.ParameterName = "StageID"
            param.DbType = DbType.Int64
            fillDataParameters = New DbParameter() {param}
        End If

        Return fillDataParameters

    End Function

#End Region

#Region "Update"


    Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update, IptStageDataAdapter.Update

        InitializeMembers()
        ptStageSet = TryCast(dataSet, ptStageDataSet)

        connDefault = dsDefault.GetReadWriteConnection(daCurrentTransaction)

        Dim row As ptStageDataSet.ptStageRow
        Dim ex As System.Exception

        If Not ptStageSet Is Nothing Then


            Try

                connDefault.BeginTransaction()
                For Each row In ptStageSet.ptStage

                    rowptStage = row
                    If (Helpers.IsRowChanged(rowptStage)) Then
                        ReadRowPtstage()
                        If (rowptStage.RowState = DataRowState.Added) Then
                            InsertPtstage()
                        Else
                            If _Gxremove Then
                                Delete()
                            Else
                                UpdatePtstage()
                            End If

                        End If
                    End If
                Next

                connDefault.Commit()
                dataSet.AcceptChanges()

            Catch ex
                connDefault.Rollback()
                Throw ex
            Finally
                Cleanup()
            End Try
        Else
            Cleanup()
            Throw New ArgumentException(resourceManager.GetString("nulldset"))
        End If

        Return 0

    End Function

#End Region

#Region "Data Relation Methods"

    Private Sub LoadRowPtstage()
        AddRowPtstage()

    End Sub

    Private Sub ReadRowPtstage()

        Gx_mode = Utils.Mode.FromRowState(rowptStage.RowState)
        If Not (rowptStage.RowState = DataRowState.Added) Then
            m__StageDescriptionOriginal = rowptStage("StageDescription", DataRowVersion.Original)
            m__StageIsActiveOriginal = rowptStage("StageIsActive", DataRowVersion.Original)
        Else
            m__StageDescriptionOriginal = rowptStage("StageDescription")
            m__StageIsActiveOriginal = rowptStage("StageIsActive")
        End If
        _Gxremove = (rowptStage.RowState = DataRowState.Deleted)
        If _Gxremove Then
            rowptStage = CType(DataSetUtil.CloneOriginalDataRow(rowptStage), ptStageDataSet.ptStageRow)
        End If
    End Sub

#End Region

#Region "Primary Key Exists methods"

    Private Sub GetByPrimaryKey()
        Dim cmptStageSelect1 As ReadOnlyCommand
        Dim connptStageSelect1 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()

        cmptStageSelect1 = connptStageSelect1.GetCommand("SELECT [StageID], [StageDescription], [StageIsActive] FROM [ptStage] WITH (NOLOCK) WHERE [StageID] = @StageID ", False)
        Dim ptStageSelect1 As IDataReader
        If cmptStageSelect1.IDbCommand.Parameters.Count = 0 Then
           
                cmptStageSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
        End If
         
        cmptStageSelect1.SetParameter(0, rowptStage("StageID"))
        
        ptStageSelect1 = cmptStageSelect1.FetchData()
        If cmptStageSelect1.HasMoreRows Then
            RcdFound30 = 1
            rowptStage("StageID") = dsDefault.Db.GetInt64(ptStageSelect1, 0)
            rowptStage("StageDescription") = dsDefault.Db.GetString(ptStageSelect1, 1)
            rowptStage("StageIsActive") = dsDefault.Db.GetBoolean(ptStageSelect1, 2)
            sMode30 = Gx_mode
            Gx_mode = StatementType.Select
             
            Gx_mode = sMode30
        Else
            RcdFound30 = 0
        End If
        ptStageSelect1.Close()
        dsDefault.CloseConnection(connptStageSelect1)
    End Sub

    Private Sub CheckOptimisticConcurrencyPtstage()
        Dim cmptStageUpd As ReadWriteCommand

        If (Not (Gx_mode = System.Data.StatementType.Insert)) Then
            cmptStageUpd = connDefault.GetCommand("SELECT [StageID], [StageDescription], [StageIsActive] FROM [ptStage] WITH (UPDLOCK) WHERE [StageID] = @StageID ", False)
            If cmptStageUpd.IDbCommand.Parameters.Count = 0 Then
               
                    cmptStageUpd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
            End If
             
            cmptStageUpd.SetParameter(0, rowptStage("StageID"))
            
            Dim daptStageUpd As System.Data.IDataReader = cmptStageUpd.FetchData()
            If (cmptStageUpd.Locked) Then
                daptStageUpd.Close()
                Throw New ptStageDataLockedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("lock"), resourceManagerTables.GetString("ptStage")))
            End If
            If (cmptStageUpd.HasMoreRows = False) OrElse ( _
                (Not StringUtil.ObjectStringEquals(m__StageDescriptionOriginal, dsDefault.Db.GetString(daptStageUpd, 1))) OrElse _
                    (Not m__StageIsActiveOriginal.Equals(dsDefault.Db.GetBoolean(daptStageUpd, 2)))) Then
                daptStageUpd.Close()
                Throw New ptStageDataChangedException(String.Format(System.Globalization.CultureInfo.InvariantCulture, resourceManager.GetString("waschg"), resourceManagerTables.GetString("ptStage")))
            End If
            daptStageUpd.Close()
        End If
    End Sub

#End Region

#Region "Insert"

    Private Sub InsertPtstage()
        CheckOptimisticConcurrencyPtstage()
        
        AfterConfirmPtstage()
        Dim insertCmd As ReadWriteCommand
        insertCmd = connDefault.GetCommand("INSERT INTO [ptStage] ([StageDescription], [StageIsActive]) VALUES (@StageDescription, @StageIsActive); SELECT SCOPE_IDENTITY()", False)
        If insertCmd.IDbCommand.Parameters.Count = 0 Then
            
                insertCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageDescription", DbType.AnsiString, 250))
            
            
                insertCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageIsActive", DbType.Boolean))
            
        End If
        
        insertCmd.ErrorMask = insertCmd.ErrorMask Or CType(16, ErrorMask)
        
        insertCmd.SetParameter(0, rowptStage("StageDescription"))
        insertCmd.SetParameter(1, rowptStage("StageIsActive"))
        Dim ptStageReader As IDataReader = insertCmd.FetchData()
        
        rowptStage.StageID = Convert.ToInt64(ptStageReader.GetDecimal(0))
        ptStageReader.Close()


        OnptStageUpdated(New ptStageEventArgs(rowptStage, StatementType.Insert))
        
        EndLevelPtstage()

    End Sub

#End Region

#Region "Update"

    Private Sub UpdatePtstage()
        CheckOptimisticConcurrencyPtstage()
        
        AfterConfirmPtstage()
        Dim updateCmd As ReadWriteCommand
        updateCmd = connDefault.GetCommand("UPDATE [ptStage] SET [StageDescription]=@StageDescription, [StageIsActive]=@StageIsActive  WHERE [StageID] = @StageID", False)
        If updateCmd.IDbCommand.Parameters.Count = 0 Then
            
                updateCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageDescription", DbType.AnsiString, 250))
            
            
                updateCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageIsActive", DbType.Boolean))
            
            
                updateCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
            
        End If
        
        updateCmd.SetParameter(0, rowptStage("StageDescription"))
        updateCmd.SetParameter(1, rowptStage("StageIsActive"))
        updateCmd.SetParameter(2, rowptStage("StageID"))
        updateCmd.ExecuteStmt()
        
        OnptStageUpdated(New ptStageEventArgs(rowptStage, StatementType.Update))
        
        EndLevelPtstage()
     
    End Sub

#End Region

#Region "Delete"

    ''' <summary>Delete statement</summary>
    Private Sub Delete()
        
        Gx_mode = StatementType.Delete
        CheckOptimisticConcurrencyPtstage()
        
        AfterConfirmPtstage()
        Dim deleteCmd As ReadWriteCommand
        deleteCmd = connDefault.GetCommand("DELETE FROM [ptStage]  WHERE [StageID] = @StageID", False)
        If deleteCmd.IDbCommand.Parameters.Count = 0 Then
            
                deleteCmd.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
            
        End If
        
        deleteCmd.ErrorMask = deleteCmd.ErrorMask Or CType(2, ErrorMask)
        deleteCmd.SetParameter(0, rowptStage("StageID"))
        deleteCmd.ExecuteStmt()
        If deleteCmd.ForeignKeyError Then
                CheckDeleteErrorsPtstage()
        End If
        OnptStageUpdated(New ptStageEventArgs(rowptStage, StatementType.Delete))
        rowptStage.Delete()
        sMode30 = Gx_mode
        Gx_mode = StatementType.Delete
         
        EndLevelPtstage()
        Gx_mode = sMode30

    End Sub


#End Region

#Region "Delete Error Checking"

    'Revision No.: 30
    '------------------------
    Private Sub CheckDeleteErrorsPtstage()
        
        Dim cmptStageSelect1 As ReadOnlyCommand
        Dim connptStageSelect1 As ReadOnlyConnection = dsDefault.GetReadOnlyConnection()
        cmptStageSelect1 = connptStageSelect1.GetCommand("SELECT TOP 1 [PatientStageID] FROM [ptPatientStage] WITH (NOLOCK) WHERE [StageID] = @StageID ", False)
        Dim ptStageSelect1 As IDataReader
        If cmptStageSelect1.IDbCommand.Parameters.Count = 0 Then
               
                cmptStageSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
        End If
         
        cmptStageSelect1.SetParameter(0, rowptStage("StageID"))
         
        ptStageSelect1 = cmptStageSelect1.FetchData()
        If (cmptStageSelect1.HasMoreRows) Then
            ptStageSelect1.Close()
            dsDefault.CloseConnection(connptStageSelect1)
            Throw New ptPatientStageInvalidDeleteException(String.Format(resourceManager.GetString("del"), "ptPatientStage"))
        End If
        ptStageSelect1.Close()
        dsDefault.CloseConnection(connptStageSelect1)
      
    End Sub


#End Region

#Region "End of Level methods"

    Private Sub EndLevelPtstage()
        
        IsModified = 0
    End Sub

#End Region

#Region "Load Data by primary key"

    
    Private Sub ScanByStageID(ByVal startRow As Integer, ByVal maxRows As Integer)
        connptStageSelect4 = dsDefault.GetReadOnlyConnection()

        
        
        m_WhereString = " WHERE TM1.[StageID] = @StageID"
        
        

         
        If (maxRows >= 0) Then
                If (startRow = 0) Then
                    scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString30 & " FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[StageID]"
                Else
                    If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                        sWhereSep = " WHERE "
                    Else
                        sWhereSep = " AND "
                    End If
                    Dim totalRows As Integer = GetInternalRecordCount()
                    m_TopRowCount =  CInt(IIf((totalRows >= (startRow + maxRows)), maxRows, IIf((totalRows >= startRow), (totalRows - startRow), 0)))
                    If (m_TopRowCount = 0) Then Return
                    scmdbuf = "SELECT " & m_SelectString30 & " FROM [ptStage] TM1 WITH (NOLOCK) WHERE TM1.[StageID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[StageID]  FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & "" & sWhereSep & "TM1.[StageID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[StageID]  FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[StageID]) ORDER BY TM1.[StageID]) ORDER BY TM1.[StageID]"
                End If
        Else
            scmdbuf = "SELECT " & m_SelectString30 & " FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[StageID] "
        End If
         
        cmptStageSelect4 = connptStageSelect4.GetCommand(scmdbuf, False)
        If cmptStageSelect4.IDbCommand.Parameters.Count = 0 Then
               
                cmptStageSelect4.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@StageID", DbType.Int64))
        End If
         
        cmptStageSelect4.SetParameter(0, rowptStage("StageID"))
         
        ptStageSelect4 = cmptStageSelect4.FetchData()
        RcdFound30 = 0
        
        ScanLoadPtstage()
        LoadDataPtstage(maxRows)
        
         
    End Sub

#End Region

#Region "Scan methods"

    Private Sub ScanStartPtstage(ByVal startRow As Integer, ByVal maxRows As Integer)

        connptStageSelect4 = dsDefault.GetReadOnlyConnection()

        
        m_WhereString = ""
        
         
        If (maxRows >= 0) Then
                If (startRow = 0) Then
                    scmdbuf = "SELECT TOP " & maxRows.ToString() & "  " & m_SelectString30 & " FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[StageID]"
                Else
                     
                    If m_WhereString.TrimEnd(" "c) = "".TrimEnd(" "c) Then
                        sWhereSep = " WHERE "
                    Else
                        sWhereSep = " AND "
                    End If
                    Dim totalRows As Integer = GetInternalRecordCount()
                    m_TopRowCount = CInt(IIf((totalRows >= (startRow + maxRows)), maxRows, IIf((totalRows >= startRow), (totalRows - startRow), 0)))
                    If (m_TopRowCount = 0) Then Return
                    scmdbuf = "SELECT " & m_SelectString30 & " FROM [ptStage] TM1 WITH (NOLOCK) WHERE TM1.[StageID] IN ( SELECT TOP " & maxRows.ToString() & " TM1.[StageID]  FROM [ptStage] TM1 WITH (NOLOCK) WHERE TM1.[StageID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[StageID]  FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[StageID]) ORDER BY TM1.[StageID]) ORDER BY TM1.[StageID]"
                End If
        Else  
            scmdbuf = "SELECT " & m_SelectString30 & " FROM [ptStage] TM1 WITH (NOLOCK)" & m_WhereString & " ORDER BY TM1.[StageID] "
        End If
         
        
        
        cmptStageSelect4 = connptStageSelect4.GetCommand(scmdbuf, False)
        ptStageSelect4 = cmptStageSelect4.FetchData()
        RcdFound30 = 0
        
        ScanLoadPtstage()
        LoadDataPtstage(maxRows)
        
         
    End Sub

    Private Sub ScanNextPtstage()

        cmptStageSelect4.HasMoreRows = ptStageSelect4.Read()
        RcdFound30 = 0
        
        ScanLoadPtstage()

    End Sub


    Private Sub ScanLoadPtstage()
        Gx_mode = StatementType.Select
        
        If (cmptStageSelect4.HasMoreRows) Then
            RcdFound30 = 1
            rowptStage("StageID") = dsDefault.Db.GetInt64(ptStageSelect4, 0)
            rowptStage("StageDescription") = dsDefault.Db.GetString(ptStageSelect4, 1)
            rowptStage("StageIsActive") = dsDefault.Db.GetBoolean(ptStageSelect4, 2)
            
        End If
    End Sub

    Private Sub ScanEndPtstage()
        ptStageSelect4.Close()
        dsDefault.CloseConnection(connptStageSelect4)
    End Sub

#End Region

#Region "AfterConfirm methods"

    Private Sub AfterConfirmPtstage()
        
        OnptStageUpdating(New ptStageEventArgs(rowptStage, Gx_mode))
    End Sub

#End Region

#Region "Create New Row methods"

    Private Sub CreateNewRowPtstage()
        
        rowptStage = ptStageSet.ptStage.NewptStageRow
        
    End Sub

#End Region

#Region "Load Entire Dataset methods"

    Private Sub LoadChildPtstage(ByVal startRow As Integer, ByVal maxRows As Integer)
        CreateNewRowPtstage()
        'Turn off constraints to improve performance
        Dim EC As Boolean = ptStageSet.EnforceConstraints
        ptStageSet.ptStage.BeginLoadData()
        
        ScanStartPtstage(startRow, maxRows)
        ptStageSet.ptStage.EndLoadData()
        ptStageSet.EnforceConstraints = EC
    End Sub

    Private Sub LoadDataPtstage(ByVal maxRows As Integer)
        Dim count As Integer = 0
        If (RcdFound30 <> 0) Then
            ScanLoadPtstage()
            'With While condition, we adjust count at the beginning of Loop then we add already loaded row
            'and then Create New Row of Child for next Read
            While ((RcdFound30 <> 0) AndAlso count <> maxRows)
                count = count + 1
                LoadRowPtstage()
                CreateNewRowPtstage()
                'We read the Child Row and check condition in While
                ScanNextPtstage()
            End While
        End If
        If (count > 0) Then
            RcdFound30 = 1
        End If
        ScanEndPtstage()
        If (ptStageSet.ptStage.Count > 0) Then
            rowptStage = ptStageSet.ptStage(ptStageSet.ptStage.Count - 1)
        End If
    End Sub

    Private Sub LoadByStageID(ByVal startRow As Integer, ByVal maxRows As Integer)        
        'Turn off constraints to improve performance
        Dim EC As Boolean = ptStageSet.EnforceConstraints
        ptStageSet.ptStage.BeginLoadData()
        ScanByStageID(startRow, maxRows)
        ptStageSet.ptStage.EndLoadData()
        ptStageSet.EnforceConstraints = EC
        If (ptStageSet.ptStage.Count > 0) Then
            rowptStage = ptStageSet.ptStage(ptStageSet.ptStage.Count - 1)
        End If
    End Sub


#End Region

#Region "Add Row methods"

    Private Sub AddRowPtstage()
        ptStageSet.ptStage.AddptStageRow(rowptStage)
    End Sub
#End Region

#Region "Events"

    Public Event ptStageUpdated As ptStageUpdateEventHandler

    Private Sub OnptStageUpdated(ByVal e As ptStageEventArgs)
        
        RaiseEvent ptStageUpdated(Me, e)
    
    End Sub

     

    Public Event ptStageUpdating As ptStageUpdateEventHandler

    Private Sub OnptStageUpdating(ByVal e As ptStageEventArgs)
        
        RaiseEvent ptStageUpdating(Me, e)
    
    End Sub

     

#End Region

#Region "Cleanup methods"

    Protected Sub Cleanup()
         
        dsDefault.Dispose()

    End Sub

#End Region

#Region "Private Methods"

    Private Sub Initialize()
        
        resourceManager = Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly)
        
        RcdFound30 = 0
        scmdbuf = ""
        recordCount = 0
         
        _Gxremove = False
        
        m__StageDescriptionOriginal = New Object()
        m__StageIsActiveOriginal = New Object()
        
        IsModified = 0
         
        m_WhereString = ""
        sWhereSep = ""
        m_TopRowCount = 0
         
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData(System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If
    End Sub


#End Region

#Region "Events"

    Public Class ptStageEventArgs
        Inherits EventArgs

        Private m_statementType As StatementType
        Private m_dataRow As ptStageDataSet.ptStageRow

        Public Sub New(ByVal row As ptStageDataSet.ptStageRow, ByVal statementType As StatementType)
            m_dataRow = row
            m_statementType = statementType
        End Sub

        Public ReadOnly Property StatementType() As StatementType
            Get
                Return m_statementType
            End Get
        End Property

        Public Property Row() As ptStageDataSet.ptStageRow
            Get
                Return m_dataRow
            End Get
            Set(ByVal value As ptStageDataSet.ptStageRow)
                m_dataRow = value
            End Set
        End Property

    End Class

    Public Delegate Sub ptStageUpdateEventHandler(ByVal sender As Object, ByVal e As ptStageEventArgs)

#End Region

#Region "Exceptions"

    <Serializable()> Public Class ptStageNotFoundException
        Inherits DataNotFoundException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Serializable()> Public Class ptStageDataLockedException
        Inherits DataLockedException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Serializable()> Public Class ptStageDataChangedException
        Inherits DataChangedException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class


    <Serializable()> Public Class ptPatientStageInvalidDeleteException
        Inherits InvalidDeleteException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

#End Region

End Class 
