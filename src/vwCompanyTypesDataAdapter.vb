Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Resources
Imports System.Configuration
Imports System.Data.SqlClient

'''<summary>
'''To manage data for the vwCompanyTypes view references tables
'''</summary>
Public Class vwCompanyTypesDataAdapter
    Implements System.Data.IDataAdapter, IvwCompanyTypesDataAdapter

    '''<summary>
    '''Attribute names constant
    '''</summary>
    Private Shared attributeNames As String() = {"TM1.[CompanyTypeID]", "TM1.[CompanyTypeName]"}

    '''<summary>
    '''The strong typed DataSet being filled
    '''</summary>
    Private vwCompanyTypesSet As vwCompanyTypesDataSet

    '''<summary>
    '''The database transaction
    '''</summary>
    Private daCurrentTransaction As IDbTransaction

    '''<summary>
    ''' Variable to store a filter condition
    '''</summary>
    Private filterCondition As String

    '''<summary>
    ''' Variable to store a filter string
    '''</summary>
    Private filterString As String

    ''' <summary>
    ''' Variable to store a filter string including the condition
    ''' </summary>
    Private filterStringCond As String

    '''<summary>
    ''' Variable to store an order string
    '''</summary>
    Private orderString As String

    '''<summary>
    ''' Variable to store a reverse order string
    '''</summary>
    Private reverseOrderString As String

    '''<summary>
    ''' The order array list
    '''</summary>
    Private orderArray As ArrayList

    ''' <summary>
    ''' Fill Parameters
    ''' </summary>
    Private fillDataParameters As System.Data.Common.DbParameter()

    '''<summary>
    '''The vwCompanyTypesXcompanytypes row
    '''</summary>
    Private rowxCompanyTypes As vwCompanyTypesDataSet.xCompanyTypesRow

    Private m_RecordCount As Integer

    Private m_TopRowCount As Integer

    Private m_CompanyTypeID As Long

    Private scmdbuf As String

#Region "Working Variables"
    Private m_WhereString As String
    Private sWhereSep As String
    Private AV9blnShow As Boolean
    ' To check null columns status
    Private m__CompanyTypeIDIsNull As Boolean
    ' To check null columns status
    Private m__CompanyTypeNameIsNull As Boolean
    ' To check null columns status
    Private m__CompanyTypeShowIsNull As Boolean
    Private lV8strComp As String
    Private AV8strComp As String
    ' Value of the column
    Private m_CompanyTypeName As String
    ' Value of the column
    Private m_CompanyTypeShow As Boolean

    '''<summary>
    '''Used Instance variable
    '''</summary>
    Private dsDefault As Deklarit.Data.DataStore

    '''<summary>
    ''' Variable Used for normal messages
    '''</summary>
    Private resourceManager As System.Resources.ResourceManager

    '''<summary>
    '''Variable Used for messages of tables
    '''</summary>
    Private resourceManagerTables As System.Resources.ResourceManager

#End Region ' Working Variables

#Region "Fill Methods"

    '''<summary>
    '''Connection, command and reader of the count query
    '''</summary>
    Private connxCompanyTypesSelect1 As Deklarit.Data.ReadOnlyConnection
    Private cmxCompanyTypesSelect1 As Deklarit.Data.ReadOnlyCommand
    Private xCompanyTypesSelect1 As System.Data.IDataReader

    '''<summary>
    '''Connection, command and reader of the select query
    '''</summary>
    Private connxCompanyTypesSelect2 As Deklarit.Data.ReadOnlyConnection
    Private cmxCompanyTypesSelect2 As Deklarit.Data.ReadOnlyCommand
    Private xCompanyTypesSelect2 As System.Data.IDataReader

    '''<summary>
    '''An attribute to order by and its direction
    '''</summary>
    Public Class OrderAttribute
        ''' <summary>
        ''' OrderAttributeString is fixed when the attribute is constructed. Changing
        ''' OrderAttributeName afterwards does not update it, and GetOrderString uses only the
        ''' string.
        ''' </summary>
        Public OrderAttributeName As Attribute
        Public OrderAttributeAscending As Boolean
        Public OrderAttributeString As String

        '''<summary>
        '''Constructor with order attribute and ordering information
        '''</summary>
        Public Sub New(ByVal orderAttributeName As Attribute, ByVal orderAttributeAscending As Boolean)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = orderAttributeAscending
            ' The enum value indexes attributeNames, so Attribute members must keep the values
            ' 0 and 1 in the same order as the array. Any other value throws
            ' IndexOutOfRangeException.
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub

        '''<summary>
        '''Constructor with order attribute and default ascending order (true)
        '''</summary>
        Public Sub New(ByVal orderAttributeName As Attribute)
            Me.OrderAttributeName = orderAttributeName
            Me.OrderAttributeAscending = True
            Me.OrderAttributeString = attributeNames(Me.OrderAttributeName)
        End Sub
    End Class

    '''<summary>
    '''All rows constant order
    '''</summary>
    Public Enum Attribute
        ''' <summary>
        ''' These values are positions in attributeNames, so renumbering or adding a member
        ''' needs a matching array entry.
        ''' </summary>
        CompanyTypeID = 0
        CompanyTypeName = 1
    End Enum

    ''' <summary>
    ''' Constructor of this class, initializes DataStore object
    ''' for the class that uses ReadOnlyConnection
    ''' </summary>
    Public Sub New()
        ' The DataStore is created once here, and Cleanup disposes it at the end of every fill
        ' or count.
        dsDefault = New Deklarit.Data.DataStore(New Deklarit.Data.SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Xcompanytypes()
        ' Order starts empty, so both order strings start empty and queries carry no ORDER BY
        ' until Order is filled.
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

    '''<summary>
    ''' The current database transaction
    '''</summary>
    Public Property Transaction() As IDbTransaction
        Get
            Return daCurrentTransaction
        End Get
        Set(ByVal Value As IDbTransaction)
            daCurrentTransaction = Value
        End Set
    End Property

    '''<summary>
    '''The order ArrayList containing the attributes to order by.  Use Visual Studio's Server
    ''' Explorer to view the types of the columns of the table(s) being used.  In order to ascertain the
    ''' type of the column, you should consult the database administrator.
    '''</summary>
    Public Property Order() As ArrayList
        Get
            Return Me.orderArray
        End Get
        Set(ByVal Value As ArrayList)
            Me.orderArray = Value
        End Set
    End Property

    '''<summary>
    '''Returns the SQL ORDER BY clause, based on the current ORDER list
    ''' TM1.[CompanyTypeID] ends the clause when the list lacks it, so no two rows tie.
    '''</summary>
    '''<param name="ListOrder">ArrayList containing the columns to order by</param>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim OrderString As String = ""
        Dim OrderColumn As OrderAttribute
        Dim interCommaString As String = ""

        ' Order must not be Nothing, and every element must be this class's OrderAttribute.
        ' The reader's nested OrderAttribute is a different type and fails the cast in the
        ' loop.
        If ListOrder.Count > 0 Then
            interCommaString = " ORDER BY "
        End If

        For Each OrderColumn In ListOrder

            ' A column gets DESC when its own direction differs from the requested one, so
            ' passing False flips every column. Example: Name ascending and ID descending give
            ' " ORDER BY  TM1.[CompanyTypeName],  TM1.[CompanyTypeID] DESC" for True; for
            ' False the DESC moves to Name.
            If OrderColumn.OrderAttributeAscending = AscendingOrder Then
                OrderString += (interCommaString & " " & OrderColumn.OrderAttributeString)
            Else
                OrderString += (interCommaString & " " & OrderColumn.OrderAttributeString & " DESC")
            End If

            ' Only the first column follows ORDER BY; later columns are joined with a comma.
            interCommaString = ", "
        Next

        If Not OrderString.Contains("TM1.[CompanyTypeID]") Then OrderString = OrderString & If(OrderString = "", " ORDER BY ", ", ") & "TM1.[CompanyTypeID]"
        Return OrderString
    End Function

#Region "IDataAdapter Implementation"

    ''' <summary>
    ''' Not implemented
    ''' </summary>
    ''' <value cref="System.Data.MissingMappingAction">System.Data.MissingMappingAction.Passthrough</value>
    Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' The setter ignores its value and the getter always returns Passthrough.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    ''' <summary>
    ''' Not implemented
    ''' </summary>
    ''' <value cref="System.Data.MissingSchemaAction">System.Data.MissingSchemaAction.Ignore</value>
    Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            ' The setter ignores its value and the getter always returns Ignore.
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    ''' <summary>
    ''' Not implemented
    ''' </summary>
    Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new empty collection is returned on each call, so mappings added to it are
            ' lost.
            Dim dataTableMappings As New System.Data.Common.DataTableMappingCollection
            Return dataTableMappings
        End Get
    End Property

    ''' <summary>
    ''' Does not do anything. Data type sizes are constant in DeKlaritLibrary.
    ''' </summary>
    ''' <param name="dataSet">DataSet in which to add the schema</param>
    ''' <param name="schemaType">IGNORED</param>
    ''' <returns>An array containing the tables</returns>
    Public Overridable Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
        ' No schema is added; the result lists the tables already in the data set. An empty
        ' data set gives an upper bound of -1, which makes a zero-length array.
        Dim schemaTables(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(schemaTables, 0)
        Return schemaTables
    End Function

    ''' <summary>
    ''' Not supported. Use specific update methods.
    ''' </summary>
    ''' <param name="dataSet">DataSet IGNORED</param>
    Public Overridable Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
        ' This always throws, because this adapter only reads.
        Throw New InvalidOperationException
    End Function

    ''' <summary>
    ''' Returns the fill Parameters
    ''' </summary>
    ''' <returns>Fill method input parameters</returns>
    Public Overridable Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
        ' The array is built once and cached, and every caller gets the same one. Values set
        ' on it are what the one-argument Fill and FillPage use.
        If (fillDataParameters Is Nothing) Then
            Dim dbProviderFactory As System.Data.Common.DbProviderFactory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            '// Parameter strCompanyType
            Dim strCompanyTypeParameter As System.Data.Common.DbParameter = dbProviderFactory.CreateParameter()
            strCompanyTypeParameter.ParameterName = "strCompanyType"
            strCompanyTypeParameter.DbType = System.Data.DbType.AnsiString

            '// Parameter blnShow
            Dim blnShowParameter As System.Data.Common.DbParameter = dbProviderFactory.CreateParameter()
            blnShowParameter.ParameterName = "blnShow"
            blnShowParameter.DbType = System.Data.DbType.Boolean

            ' Position matters here. Index 0 is the name fragment and index 1 the visibility
            ' flag, which is how SetFillParameters and the one-argument Fill read them.
            fillDataParameters = New System.Data.Common.DbParameter() { _
               strCompanyTypeParameter, _
               blnShowParameter _
            }
        End If
        Return fillDataParameters
    End Function

    ''' <summary>
    ''' Set the Fill method inputs in a class variable
    ''' </summary>
    Private Sub SetFillParameters(ByVal strCompanyType As String, ByVal blnShow As Boolean)
        If (fillDataParameters Is Nothing) Then
            GetFillParameters()
        End If
        fillDataParameters(0).Value = strCompanyType
        fillDataParameters(1).Value = blnShow
    End Sub

    '''<summary>
    ''' Fills the data set and returns the number of rows affected.
    ''' This is the Fill method with every input parameter necessary.
    ''' It was necessary to generate this because there is more than
    ''' one source interacting. There is an overriden IDataAdapter.Fill
    ''' method that uses the fillDataParameters stored in this class.
    '''</summary>
    '''<param name="dataSet">The strong typed DataSet to fill</param>
    Public Overridable Function Fill(ByVal dataSet As vwCompanyTypesDataSet, ByVal strCompanyType As String, ByVal blnShow As Boolean) As Integer Implements IvwCompanyTypesDataAdapter.Fill
        ' Initialize clears the name and flag to empty and False, so it must run before they
        ' are assigned below.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwCompanyTypesSet = dataSet
        ' Storing the inputs lets a later Fill or FillPage that takes only a data set repeat
        ' this query.
        SetFillParameters(strCompanyType, blnShow)
        AV8strComp = strCompanyType
        AV9blnShow = blnShow

        '// Ensure ORDER string is up-to-date
        orderString = GetOrderString(Order, True)
        ' Both order strings are rebuilt here because Order may have changed since the
        ' constructor ran.
        reverseOrderString = GetOrderString(Order, False)

        ' A maxRows of -1 means no limit: the unpaged query is used and the row counter never
        ' reaches it. Cleanup in Finally disposes the DataStore even if the query fails. The
        ' return value is the number of rows loaded.
        Try

            '// Get the records
            executePrivate(0, -1)

        Finally

            '// Clean up resources
            Cleanup()

        End Try

        '// Return number of affected rows
        '// (always zero for a selection)
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Fills the data set and returns the number of rows affected.
    ''' </summary>
    ''' <param name="dataSet">The strong typed DataSet to fill</param>
    ''' <param name="startRow">Start row index</param>
    ''' <param name="maxRows">Maximum number of rows to be returned</param>
    ''' <param name="strCompanyType">When loaded with a SELECT * FROM Table-statement (without a WHERE clause), these will not be used in the query. In all other cases, these parameters will be used in the query</param>
    ''' <param name="blnShow">When loaded with a SELECT * FROM Table-statement (without a WHERE clause), these will not be used in the query. In all other cases, these parameters will be used in the query</param>
    Public Overridable Function FillPage(ByVal dataSet As vwCompanyTypesDataSet, ByVal strCompanyType As String, ByVal blnShow As Boolean, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompanyTypesDataAdapter.FillPage
        ' This follows the same sequence as Fill. startRow is the number of matching rows to
        ' skip, and maxRows caps the page; a maxRows of 0 loads no rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwCompanyTypesSet = dataSet
        SetFillParameters(strCompanyType, blnShow)
        AV8strComp = strCompanyType
        AV9blnShow = blnShow

        '// Ensure ORDER string is up-to-date
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)

        Try

            '// Get the records
            executePrivate(startRow, maxRows)

        Finally

            '// Clean up resources
            Cleanup()

        End Try

        '// Return number of affected rows
        '// (always zero for a selection)
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function GetRecordCount(ByVal strCompanyType As String, ByVal blnShow As Boolean) As Integer Implements IvwCompanyTypesDataAdapter.GetRecordCount

        Try
            ' The inputs are stored so that a later one-argument Fill uses the same values as
            ' this count.
            SetFillParameters(strCompanyType, blnShow)

            Return GetInternalRecordCount(strCompanyType, blnShow)

        Finally
            '// Clean up resources
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal strCompanyType As String, ByVal blnShow As Boolean) As Integer

        ' Inside a transaction the count runs on the transaction's connection, as the data query does.
        If daCurrentTransaction IsNot Nothing Then
            connxCompanyTypesSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxCompanyTypesSelect1 = dsDefault.GetReadOnlyConnection()
        End If
        ' Only the name and visibility conditions apply here; neither Filter nor Order takes
        ' part in the count.
        Dim countWhereString As String = " WHERE " & filterString & " " & " (TM1.[CompanyTypeName] like '%' + @strCompanyType + '%') AND (TM1.[CompanyTypeShow] = @blnShow)"
        scmdbuf = "SELECT COUNT(*) FROM [xCompanyTypes] TM1" & countWhereString & "  "
        cmxCompanyTypesSelect1 = connxCompanyTypesSelect1.GetCommand(scmdbuf, False)

        ' Parameters are added only when the command has none. SetParameter below addresses
        ' them by position: 0 for the name, 1 for the flag.
        If cmxCompanyTypesSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxCompanyTypesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCompanyType", DbType.AnsiString, 50))
            cmxCompanyTypesSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnShow", DbType.Boolean))
        End If

        ' Trailing blanks are removed and the text is padded with '%' to 50 characters, the
        ' declared parameter size. Each '%' matches any run, so the padding does not narrow
        ' the match. Example: "Lab " becomes "Lab" followed by 47 '%' and matches any name
        ' containing "Lab". An empty input becomes 50 '%' and matches every non-null name.
        lV8strComp = StringUtil.PadRight(StringUtil.RTrim(strCompanyType), 50, "%")
        cmxCompanyTypesSelect1.SetParameter(0, lV8strComp)
        cmxCompanyTypesSelect1.SetParameter(1, blnShow)
        cmxCompanyTypesSelect1.ErrorMask = cmxCompanyTypesSelect1.ErrorMask Or Deklarit.Data.ErrorMask.NotFoundIgnore

        xCompanyTypesSelect1 = cmxCompanyTypesSelect1.FetchData()
        ' A null count is read as zero.
        If xCompanyTypesSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xCompanyTypesSelect1.GetInt32(0)
        End If
        ' The reader is closed before its connection is handed back.
        xCompanyTypesSelect1.Close()

        dsDefault.CloseConnection(connxCompanyTypesSelect1)

        Return m_RecordCount
    End Function

    ''' <summary>
    ''' Fills the data set and returns the number of rows affected
    ''' </summary>
    ''' <param name="dataSet">The DataSet to fill</param>
    Public Overridable Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwCompanyTypesDataAdapter.Fill
        ' A typed data set is filled directly. Any other data set gets a fresh typed one,
        ' whose rows are merged into it afterwards.
        vwCompanyTypesSet = TryCast(dataSet, vwCompanyTypesDataSet)
        If (vwCompanyTypesSet IsNot Nothing) Then
            ' This calls the one-argument typed overload, which needs fill parameters stored
            ' earlier.
            Return Fill(vwCompanyTypesSet)
        Else
            vwCompanyTypesSet = New vwCompanyTypesDataSet
            Fill(vwCompanyTypesSet)
            '// Transfer information to the DataSet passed as a parameter
            dataSet.Merge(vwCompanyTypesSet)
            Return vwCompanyTypesSet.Tables(0).Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Fills the data set and returns the number of rows affected
    ''' </summary>
    ''' <param name="dataSet">The DataSet to fill</param>
    ''' <param name="startRow">Start row index</param>
    ''' <param name="maxRows">Maximum number of rows to be returned</param>
    Public Overridable Function FillPage(ByVal dataSet As System.Data.DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompanyTypesDataAdapter.FillPage
        ' The same typed-or-merge split as Fill applies here, for one page.
        vwCompanyTypesSet = TryCast(dataSet, vwCompanyTypesDataSet)
        If (vwCompanyTypesSet IsNot Nothing) Then
            Return FillPage(vwCompanyTypesSet, startRow, maxRows)
        Else
            vwCompanyTypesSet = New vwCompanyTypesDataSet
            FillPage(vwCompanyTypesSet, startRow, maxRows)
            '// Transfer information to the DataSet passed as a parameter
            dataSet.Merge(vwCompanyTypesSet)
            Return vwCompanyTypesSet.Tables(0).Rows.Count
        End If
    End Function

#End Region 'IDataAdapter Implementation

    '// The following methods are generated, but are not implemented in the business logic
    ''' <summary>
    ''' Invokes the Fill(vwCompanyTypesDataSet, String, Boolean)
    ''' method with the parameters stored inside this object.
    ''' 
    ''' This method would not be possible without creating the
    ''' GetFillParameters and SetFillParameters methods.
    ''' </summary>
    ''' <param name="dataSet">The strong typed vwCompanyTypesDataSet to fill</param>
    Public Overridable Function Fill(ByVal dataSet As vwCompanyTypesDataSet) As Integer Implements IvwCompanyTypesDataAdapter.Fill
        ' Both values must already be set, either by an earlier call with explicit arguments
        ' or on the array from GetFillParameters; without the first one ArgumentException is
        ' thrown. The flag text must parse as True or False.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()))
        Else
            ' This is thrown when the fill parameters were never created.
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Invokes the FillPage(vwCompanyTypesDataSet, String, Boolean, Integer, Integer)
    ''' method with the parameters stored inside this object.
    ''' 
    ''' This method would not be possible without creating the
    ''' GetFillParameters and SetFillParameters methods.
    ''' </summary>
    ''' <param name="dataSet">The strong typed vwCompanyTypesDataSet to fill</param>
    ''' <param name="startRow">Start row index</param>
    ''' <param name="maxRows">Maximum number of rows to be returned</param>
    Public Overridable Function FillPage(ByVal dataSet As vwCompanyTypesDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwCompanyTypesDataAdapter.FillPage
        ' The same stored-parameter rules as the one-argument Fill apply here.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If (fillDataParameters IsNot Nothing AndAlso fillDataParameters(0).Value IsNot Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), Boolean.Parse(fillDataParameters(1).Value.ToString()), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)
        ' Inside a transaction the query runs on that transaction's connection, as part of it.
        ' Otherwise a separate read-only connection is opened.
        If daCurrentTransaction IsNot Nothing Then
            connxCompanyTypesSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxCompanyTypesSelect2 = dsDefault.GetReadOnlyConnection()
        End If

        ' With no Filter set, filterString is Nothing and concatenates as empty. Any Filter
        ' text is inserted verbatim ahead of the two fixed conditions and must form valid SQL
        ' with them.
        m_WhereString = " WHERE " & filterString & " " & " (TM1.[CompanyTypeName] like '%' + @strCompanyType + '%') AND (TM1.[CompanyTypeShow] = @blnShow)"

        ' There are three query shapes. maxRows below 0 loads every row, startRow 0 uses a
        ' plain TOP, and any other start uses the nested NOT IN page query.
        If maxRows >= 0 Then
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString() & " " & " TM1.[CompanyTypeID], TM1.[CompanyTypeName], TM1.[CompanyTypeShow] FROM [xCompanyTypes] TM1" & m_WhereString & "" & orderString & ""
            Else
                ' The separator joins the NOT IN condition to the WHERE clause already built,
                ' or starts a clause if that one were empty.
                If String.Compare(m_WhereString.TrimEnd(" "c), "".TrimEnd(" "c), False, System.Globalization.CultureInfo.CurrentCulture) = 0 Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If
                Dim tempCount As Integer
                ' The count decides whether the page holds any rows. Example: with 25 matches,
                ' startRow 20 and maxRows 10 give 5 rows, while startRow 30 gives 0.
                tempCount = GetInternalRecordCount(AV8strComp, AV9blnShow)
                m_TopRowCount = CInt(IIf(tempCount >= startRow + maxRows, maxRows, IIf(tempCount >= startRow, tempCount - startRow, 0)))
                ' Past the end nothing is queried and the data set is left unchanged.
                If m_TopRowCount = 0 Then
                    Return
                End If
                ' The innermost query takes the first startRow IDs, the middle one the next
                ' maxRows IDs not among them, and the outer one loads those rows in order.
                ' Example: startRow 20 with maxRows 10 loads rows 21 to 30. Rows are told
                ' apart only by CompanyTypeID. Without an Order the TOP selections have no
                ' defined order, so successive pages are not guaranteed to line up.
                scmdbuf = "SELECT TM1.[CompanyTypeID], TM1.[CompanyTypeName], TM1.[CompanyTypeShow] FROM [xCompanyTypes] TM1 WHERE TM1.[CompanyTypeID] IN ( " & "SELECT TOP " & maxRows.ToString() & " TM1.[CompanyTypeID]  FROM [xCompanyTypes] TM1" & m_WhereString & "" & sWhereSep & "TM1.[CompanyTypeID] NOT IN ( SELECT TOP " & startRow.ToString() & " TM1.[CompanyTypeID]  FROM [xCompanyTypes] TM1" & m_WhereString & "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            scmdbuf = "SELECT TM1.[CompanyTypeID], TM1.[CompanyTypeName], TM1.[CompanyTypeShow] FROM [xCompanyTypes] TM1" & m_WhereString & "" & orderString & " "
        End If

        cmxCompanyTypesSelect2 = connxCompanyTypesSelect2.GetCommand(scmdbuf, False)

        ' Parameters are attached only once per command and then addressed by position.
        If cmxCompanyTypesSelect2.IDbCommand.Parameters.Count = 0 Then
            cmxCompanyTypesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strCompanyType", DbType.AnsiString, 50))
            cmxCompanyTypesSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@blnShow", DbType.Boolean))
        End If

        ' The stored name gets the same '%' padding as in the count.
        lV8strComp = StringUtil.PadRight(StringUtil.RTrim(AV8strComp), 50, "%")
        cmxCompanyTypesSelect2.SetParameter(0, lV8strComp)
        cmxCompanyTypesSelect2.SetParameter(1, AV9blnShow)
        cmxCompanyTypesSelect2.ErrorMask = cmxCompanyTypesSelect2.ErrorMask Or Deklarit.Data.ErrorMask.NotFoundIgnore

        ' Each row is copied before Read advances, so this relies on FetchData leaving the
        ' reader on the first row with HasMoreRows set.
        xCompanyTypesSelect2 = cmxCompanyTypesSelect2.FetchData()

        Dim counter As Integer = 0
        ' The counter stops at maxRows. With -1 it never matches, so every row is read.
        Do While cmxCompanyTypesSelect2.HasMoreRows AndAlso counter <> maxRows
            ' Each Get call reports a database null through its flag instead of through the
            ' value.
            m_CompanyTypeID = dsDefault.Db.GetInt64(xCompanyTypesSelect2, 0, m__CompanyTypeIDIsNull)
            m_CompanyTypeName = dsDefault.Db.GetString(xCompanyTypesSelect2, 1, m__CompanyTypeNameIsNull)
            m_CompanyTypeShow = dsDefault.Db.GetBoolean(xCompanyTypesSelect2, 2, m__CompanyTypeShowIsNull)

            rowxCompanyTypes = vwCompanyTypesSet.xCompanyTypes.NewxCompanyTypesRow()

            ' A null column is stored as DBNull rather than as the placeholder value read into
            ' the field.
            rowxCompanyTypes.Item("CompanyTypeID") = IIf(m__CompanyTypeIDIsNull, System.Convert.DBNull, CType(m_CompanyTypeID, Long))
            rowxCompanyTypes.Item("CompanyTypeName") = IIf(m__CompanyTypeNameIsNull, System.Convert.DBNull, CType(m_CompanyTypeName, String))

            ' Rows are accepted as they are added, so the data set holds them as unchanged and
            ' shows no pending inserts.
            AddRowXcompanytypes()
            counter = counter + 1
            cmxCompanyTypesSelect2.HasMoreRows = xCompanyTypesSelect2.Read()
        Loop
        xCompanyTypesSelect2.Close()
        dsDefault.CloseConnection(connxCompanyTypesSelect2)

        ' The DataStore is disposed here as well as in the caller's Finally.
        Cleanup()

    End Sub

#Region "Cleanup"

    Protected Sub Cleanup()
        ' Dispose the DataStore
        dsDefault.Dispose()
    End Sub

#End Region 'Cleanup

#End Region 'Fill Methods

#Region "AddRow Methods"

    Private Sub AddRowXcompanytypes()
        vwCompanyTypesSet.xCompanyTypes.AddxCompanyTypesRow(rowxCompanyTypes)
        rowxCompanyTypes.AcceptChanges()
    End Sub

#End Region 'AddRow Methods

#Region "InitOrder Methods"

    Private Sub Init_order_Xcompanytypes()
        ' An empty list means no ORDER BY.
        Order = New ArrayList()
    End Sub

#End Region 'InitOrder Methods

#Region "Filter Methods"

    ''' <summary>
    ''' Filter
    ''' </summary>
    ''' <value cref="System.String">Filter</value>
    Public Property Filter() As String Implements IvwCompanyTypesDataAdapter.Filter
        Get
            Return filterCondition
        End Get
        Set(ByVal Value As String)
            ' The raw condition is kept for the getter. The SQL fragment used in queries is
            ' built once here, so the WHERE clause follows the last value set.
            filterCondition = Value
            filterString = Deklarit.Data.QueryHelper.AddFilterString(filterCondition)
        End Set
    End Property

    ''' <summary>
    ''' GetAttributeName
    ''' </summary>
    ''' <param name="attribute">Attribute </param>
    ''' <returns cref="System.String">Attribute name</returns>
    Public Shared Function GetAttributeName(ByVal attribute As Attribute) As String
        Return attributeNames(attribute)
    End Function

#End Region 'Filter Methods

#Region "Private methods"

    ''' <summary>
    ''' Begins reading
    ''' </summary>
    Private Sub Initialize()
        '// Get a resource manager for both normal and table messages
        resourceManager = Deklarit.Utils.ResourceManager.Instance
        resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())

        ' To hold input value for parameter
        AV8strComp = ""
        ' To hold input value for parameter
        AV9blnShow = False
        ' For height level select
        scmdbuf = ""

        ' Holds the dynamic where string (needed for the XBasic strings)
        m_WhereString = ""
        ' To hold parameter value
        lV8strComp = ""
        ' For Count Procedure
        m_RecordCount = 0
        ' For paged procedure
        sWhereSep = ""
        m_TopRowCount = 0
        ' To check null columns status
        m__CompanyTypeIDIsNull = False
        ' Contains column values
        m_CompanyTypeID = 0
        ' To check null columns status
        m__CompanyTypeNameIsNull = False
        ' Contains column values
        m_CompanyTypeName = ""
        ' To check null columns status
        m__CompanyTypeShowIsNull = False
        ' Contains column values
        m_CompanyTypeShow = False

        ' An explicitly set Transaction takes precedence. Otherwise the one in the thread's
        ' named slot is used, and it stays set for later calls on this instance until it completes.
        If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
            Transaction = CType(System.Threading.Thread.GetData( _
                System.Threading.Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
        End If

    End Sub

#End Region 'Private methods

End Class
