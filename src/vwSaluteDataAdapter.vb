' Reads rows of the xSalutation table whose SalutationName contains a search text and adds them to
' the xSalutation table of a vwSaluteDataSet, in full, as a page, or as a count. Every public fill
' converges on the typed Fill or FillPage with a search string. These reset scratch state, store
' the search text, rebuild the ORDER BY strings from Order, and run executePrivate. executePrivate
' builds the SQL, reads the rows and adds them. The running query uses Filter, Order and
' Transaction as they stand at call time, and Cleanup disposes the data store after each fill or
' count. The adapter is read-only, so Update throws.
Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Threading
Imports Deklarit.Data
Imports Deklarit.Utils
Imports System.Resources
Imports System.Reflection

Public Class vwSaluteDataAdapter
    Implements System.Data.IDataAdapter, IvwSaluteDataAdapter

#Region " Private Declarations "

    ''' <summary>
    ''' Target set for the current fill; executePrivate and AddRowXsalutation write into its
    ''' xSalutation table, and every fill overload reassigns it.
    ''' </summary>
    Private vwSaluteSet As vwSaluteDataSet
    ''' <summary>
    ''' When set, queries run on this transaction's own connection instead of a fresh read-only one.
    ''' </summary>
    Private daCurrentTransaction As IDbTransaction
    Private filterCondition As String
    ''' <summary>
    ''' SQL fragment from Filter, placed between " WHERE " and the name condition in every query.
    ''' </summary>
    Private filterString As String
    Private filterStringCond As String
    Private orderString As String
    Private reverseOrderString As String
    Private orderArray As ArrayList
    ''' <summary>
    ''' Single-element parameter array, created lazily; its value is the search text that the
    ''' parameterless Fill and FillPage reuse.
    ''' </summary>
    Private fillDataParameters As DbParameter()
    Private rowxSalutation As vwSaluteDataSet.xSalutationRow
    Private m_RecordCount As Integer
    ''' <summary>
    ''' Rows the paged query can still return past startRow; zero ends executePrivate early.
    ''' </summary>
    Private m_TopRowCount As Integer
    Private m_SalutationID As Long
    Private scmdbuf As String
    Private m_WhereString As String
    Private sWhereSep As String
    Private m__SalutationIDIsNull As Boolean
    Private m__SalutationNameIsNull As Boolean
    Private AV8strSalu As String
    Private lV8strSalu As String
    Private m_SalutationName As String

    Private dsDefault As DataStore
    Private m_ResourceManager As System.Resources.ResourceManager
    Private resourceManagerTables As System.Resources.ResourceManager


    Private connxSalutationSelect1 As ReadOnlyConnection
    Private cmxSalutationSelect1 As ReadOnlyCommand
    Private xSalutationSelect1 As IDataReader
    Private connxSalutationSelect2 As ReadOnlyConnection
    Private cmxSalutationSelect2 As ReadOnlyCommand
    Private xSalutationSelect2 As IDataReader

    ''' <summary>
    ''' Indexed by the Attribute enum values, so the two must stay in the same order.
    ''' </summary>
    Private Shared attributeNames As String() = New String() {"TM1.[SalutationID]", "TM1.[SalutationName]"}

    Public Sub New()
        MyBase.New()
        ' Built once here; Cleanup disposes it after each fill or count.
        dsDefault = New DataStore(New SqlServerHandler(), "System.Data.SqlClient", Configuration.ConnectionString, DeklaritTransaction.TransactionSlotName)
        Init_order_Xsalutation()
        ' Order defaults to SalutationName ascending, giving " ORDER BY  TM1.[SalutationName],
        ' TM1.[SalutationID]".
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
    End Sub

#End Region

#Region " Functions GetOrderString "

    ''' <summary>
    ''' Builds the ORDER BY clause. An empty list gives " ORDER BY TM1.[SalutationID]". Passing False flips every
    ''' direction. Example: [SalutationName asc, SalutationID desc] with True gives " ORDER
    ''' BY  TM1.[SalutationName],  TM1.[SalutationID] DESC"; with False it gives " ORDER BY
    ''' TM1.[SalutationName] DESC,  TM1.[SalutationID]".
    ''' TM1.[SalutationID] ends the clause when the list lacks it, so no two rows tie.
    ''' </summary>
    Public Shared Function GetOrderString(ByVal ListOrder As ArrayList, ByVal AscendingOrder As Boolean) As String

        Dim res As String = ""
        Dim resOrder As String = ""
        Dim attr As DeKlaritPatientTracking.vwSaluteDataAdapter.OrderAttribute
        If (ListOrder.Count > 0) Then
            resOrder = " ORDER BY "
        End If
        For Each attr In ListOrder
            If attr.OrderAttributeAscending = AscendingOrder Then
                res = res & resOrder & " " & attr.OrderAttributeString
            Else
                res = res & resOrder & " " & attr.OrderAttributeString & " DESC"
            End If
            ' Every attribute after the first is joined with a comma instead of the ORDER BY
            ' keyword.
            resOrder = ", "
        Next
        ' Contains matches the column whether it was listed ascending or DESC, so it is never
        ' appended twice.
        If Not res.Contains("TM1.[SalutationID]") Then res = res & If(res = "", " ORDER BY ", ", ") & "TM1.[SalutationID]"
        Return res
    End Function

#End Region

#Region "Implementation of IDataAdapter"

    Public Property MissingMappingAction() As MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
        Get
            ' The setters of both mapping properties discard the value; these fixed answers are
            ' always returned.
            Return System.Data.MissingMappingAction.Passthrough
        End Get
        Set(ByVal Value As System.Data.MissingMappingAction)
        End Set
    End Property

    Public Property MissingSchemaAction() As MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
        Get
            Return System.Data.MissingSchemaAction.Ignore
        End Get
        Set(ByVal Value As System.Data.MissingSchemaAction)
        End Set
    End Property

    Public ReadOnly Property TableMappings() As ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
        Get
            ' A new empty collection on each call, so mappings added to it are not kept.
            Dim collection As New DataTableMappingCollection()
            Return collection
        End Get
    End Property

    Public Overridable Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType) As DataTable() Implements System.Data.IDataAdapter.FillSchema
        ' Returns the set's existing tables; no schema is read from the database and schemaType is
        ' ignored.
        Dim retVal(dataSet.Tables.Count - 1) As DataTable
        dataSet.Tables.CopyTo(retVal, 0)
        Return retVal
    End Function

    Public Overridable Function Update(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Update
        ' Rows come from a read-only query, so no changes are written back.
        Throw New InvalidOperationException()
    End Function

    Public Overridable Function GetFillParameters() As IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters

        ' Creates the parameter only on first use, so later calls and SetFillParameters share one
        ' object.
        If fillDataParameters Is Nothing Then
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim parameter As DbParameter = factory.CreateParameter()
            parameter.ParameterName = "strSalute"
            parameter.DbType = DbType.AnsiString
            fillDataParameters = New DbParameter() {parameter}
        End If

        Return fillDataParameters
    End Function

    Private Sub SetFillParameters(ByVal strSalute As String)

        If fillDataParameters Is Nothing Then
            GetFillParameters()
        End If
        ' Remembers the search text so the parameterless Fill and FillPage overloads can run the
        ' same search again.
        fillDataParameters(0).Value = strSalute
    End Sub

#End Region

#Region " Implementation of IvwSaluteDataAdapter"

    ''' <summary>
    ''' Rows are appended to dataSet.xSalutation, and the return value is the number of rows
    ''' added. The Finally disposes the data store even when the query throws.
    ''' </summary>
    Public Overridable Function Fill(ByVal dataSet As vwSaluteDataSet, ByVal strSalute As String) As Integer Implements IvwSaluteDataAdapter.Fill
        ' Counting before and after lets the return value cover only the rows this call added,
        ' even if the table already held rows.
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwSaluteSet = dataSet
        SetFillParameters(strSalute)
        ' executePrivate reads the search text from this field rather than from a parameter;
        ' Initialize clears it, so this assignment must come after it.
        AV8strSalu = strSalute
        orderString = GetOrderString(Order, True)
        reverseOrderString = GetOrderString(Order, False)
        Try
            ' Start row 0 with maxRows -1 takes the unpaged branch of executePrivate and reads
            ' every match.
            executePrivate(0, -1)
        Finally
            Cleanup()
        End Try
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function


    Public Overridable Function FillPage(ByVal dataSet As vwSaluteDataSet, ByVal strSalute As String, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSaluteDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        Initialize()
        vwSaluteSet = dataSet
        SetFillParameters(strSalute)
        AV8strSalu = strSalute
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
    ''' Counts the name matches that Filter lets through.
    ''' </summary>
    Public Overridable Function GetRecordCount(ByVal strSalute As String) As Integer Implements IvwSaluteDataAdapter.GetRecordCount
        Try
            SetFillParameters(strSalute)
            ' Initialize is not called here, so the count uses whatever Transaction is already set
            ' and does not consult the thread slot.
            Return GetInternalRecordCount(strSalute)
        Finally
            Cleanup()
        End Try
    End Function

    Private Function GetInternalRecordCount(ByVal strSalute As String) As Integer

        ' Reuses the caller's transaction connection so the count sees the same uncommitted data
        ' as the fill.
        If Not (daCurrentTransaction Is Nothing) Then
            connxSalutationSelect1 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxSalutationSelect1 = dsDefault.GetReadOnlyConnection
        End If

        Dim sWhereString2 As String = " WHERE " & filterString & "  TM1.[SalutationName] like '%' + @strSalute + '%'"

        scmdbuf = "SELECT COUNT(*) FROM [xSalutation] TM1" & sWhereString2 & "  "
        cmxSalutationSelect1 = connxSalutationSelect1.GetCommand(scmdbuf, False)

        If cmxSalutationSelect1.IDbCommand.Parameters.Count = 0 Then
            cmxSalutationSelect1.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSalute", DbType.AnsiString, 50))
        End If

        ' Example: "Mr  " is trimmed to "Mr" and padded with '%' to 50 characters, so the LIKE
        ' pattern stays a substring match.
        lV8strSalu = StringUtil.PadRight(StringUtil.RTrim(strSalute), 50, "%")
        cmxSalutationSelect1.SetParameter(0, lV8strSalu)

        cmxSalutationSelect1.ErrorMask = cmxSalutationSelect1.ErrorMask Or ErrorMask.DataAccess

        xSalutationSelect1 = cmxSalutationSelect1.FetchData
        ' COUNT(*) normally returns a number; the DBNull check maps a null result to 0.
        If xSalutationSelect1.IsDBNull(0) Then
            m_RecordCount = 0
        Else
            m_RecordCount = xSalutationSelect1.GetInt32(0)
        End If
        xSalutationSelect1.Close()
        dsDefault.CloseConnection(connxSalutationSelect1)

        Return m_RecordCount

    End Function

    Public Overridable Function Fill(ByVal dataSet As DataSet) As Integer Implements System.Data.IDataAdapter.Fill, IvwSaluteDataAdapter.Fill

        ' A typed set is filled in place; any other DataSet gets a temporary typed set merged into
        ' it.
        vwSaluteSet = TryCast(dataSet, vwSaluteDataSet)

        If Not (vwSaluteSet Is Nothing) Then
            Return Fill(vwSaluteSet)
        Else
            vwSaluteSet = New vwSaluteDataSet
            Fill(vwSaluteSet)
            dataSet.Merge(vwSaluteSet)
            ' This is the temporary set's row count after the merge, not a difference against the
            ' caller's set.
            Return vwSaluteSet.Tables(0).Rows.Count
        End If

    End Function

    Public Overridable Function FillPage(ByVal dataSet As DataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSaluteDataAdapter.FillPage
        vwSaluteSet = TryCast(dataSet, vwSaluteDataSet)
        If Not (vwSaluteSet Is Nothing) Then
            Return FillPage(vwSaluteSet, startRow, maxRows)
        Else
            vwSaluteSet = New vwSaluteDataSet
            FillPage(vwSaluteSet, startRow, maxRows)
            dataSet.Merge(vwSaluteSet)
            Return vwSaluteSet.Tables(0).Rows.Count
        End If
    End Function
    Public Overridable Function Fill(ByVal dataSet As vwSaluteDataSet) As Integer Implements IvwSaluteDataAdapter.Fill
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        ' Needs a search text already stored through SetFillParameters or through the array from
        ' GetFillParameters; otherwise an ArgumentException is thrown.
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            Fill(dataSet, fillDataParameters(0).Value.ToString())
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    Public Overridable Function FillPage(ByVal dataSet As vwSaluteDataSet, ByVal startRow As Integer, ByVal maxRows As Integer) As Integer Implements IvwSaluteDataAdapter.FillPage
        Dim rowsBefore As Integer = dataSet.Tables(0).Rows.Count
        If Not (fillDataParameters Is Nothing) AndAlso Not (fillDataParameters(0).Value Is Nothing) Then
            FillPage(dataSet, fillDataParameters(0).Value.ToString(), startRow, maxRows)
        Else
            Throw New ArgumentException()
        End If
        Return dataSet.Tables(0).Rows.Count - rowsBefore
    End Function

    ''' <summary>
    ''' Runs the select into vwSaluteSet; a negative maxRows reads every match, and a non-negative
    ''' one limits the read to maxRows rows starting at startRow.
    ''' </summary>
    Public Sub executePrivate(ByVal startRow As Integer, ByVal maxRows As Integer)

        Dim recordCount As Integer

        Dim rowsFetched As Integer

        If Not (daCurrentTransaction Is Nothing) Then
            connxSalutationSelect2 = dsDefault.GetReadOnlyExternalConnection(daCurrentTransaction.Connection, daCurrentTransaction)
        Else
            connxSalutationSelect2 = dsDefault.GetReadOnlyConnection
        End If

        m_WhereString = " WHERE " & filterString & "  TM1.[SalutationName] like '%' + @strSalute + '%'"

        If maxRows >= 0 Then
            ' A first page needs no skipping, so a plain TOP maxRows suffices.
            If startRow = 0 Then
                scmdbuf = "SELECT TOP " & maxRows.ToString & "  TM1.[SalutationID], TM1.[SalutationName] FROM [xSalutation] TM1" & m_WhereString & "" & orderString & ""
            Else

                ' m_WhereString always starts with " WHERE " here, so the extra condition is
                ' joined with " AND ".
                If CStr(m_WhereString).TrimEnd(" "c) = CStr("").TrimEnd(" "c) Then
                    sWhereSep = " WHERE "
                Else
                    sWhereSep = " AND "
                End If

                recordCount = GetInternalRecordCount(AV8strSalu)
                ' Example: 25 matches, startRow 20, maxRows 10 gives 25 < 30 but 25 >= 20, so 5
                ' rows remain; startRow 30 gives 0.
                m_TopRowCount = CInt(IIf(recordCount >= startRow + maxRows, maxRows, IIf(recordCount >= startRow, recordCount - startRow, 0)))
                If m_TopRowCount = 0 Then
                    Return
                End If

                ' Skips the first startRow IDs in order with NOT IN, takes the next maxRows IDs,
                ' and reselects their columns in the same order.
                scmdbuf = "SELECT TM1.[SalutationID], TM1.[SalutationName] FROM [xSalutation] TM1" + " WHERE TM1.[SalutationID] IN ( SELECT TOP " + maxRows.ToString + " TM1.[SalutationID]  FROM [xSalutation] TM1" + m_WhereString + "" + sWhereSep + "TM1.[SalutationID] NOT IN ( SELECT TOP " + startRow.ToString + " TM1.[SalutationID]  FROM [xSalutation] TM1" + m_WhereString + "" & orderString & ")" & orderString & ")" & orderString & ""
            End If
        Else
            scmdbuf = "SELECT TM1.[SalutationID], TM1.[SalutationName] FROM [xSalutation] TM1" & m_WhereString & "" & orderString & " "
        End If
        cmxSalutationSelect2 = connxSalutationSelect2.GetCommand(scmdbuf, False)

        If (cmxSalutationSelect2.IDbCommand.Parameters.Count = 0) Then
            cmxSalutationSelect2.IDbCommand.Parameters.Add(dsDefault.GetDbParameter("@strSalute", DbType.AnsiString, 50))
        End If

        lV8strSalu = StringUtil.PadRight(StringUtil.RTrim(AV8strSalu), 50, "%")
        cmxSalutationSelect2.SetParameter(0, lV8strSalu)

        cmxSalutationSelect2.ErrorMask = cmxSalutationSelect2.ErrorMask Or ErrorMask.DataAccess

        xSalutationSelect2 = cmxSalutationSelect2.FetchData
        rowsFetched = 0

        ' With maxRows -1 the count never equals it, so only the end of the reader stops the loop.
        While (cmxSalutationSelect2.HasMoreRows AndAlso (rowsFetched <> maxRows))

            m_SalutationID = dsDefault.Db.GetInt64(xSalutationSelect2, 0, m__SalutationIDIsNull)
            m_SalutationName = dsDefault.Db.GetString(xSalutationSelect2, 1, m__SalutationNameIsNull)

            rowxSalutation = vwSaluteSet.xSalutation.NewxSalutationRow

            ' The IsNull flags set by the Db getters decide whether the column gets DBNull or the
            ' read value.
            rowxSalutation("SalutationID") = IIf(m__SalutationIDIsNull, System.Convert.DBNull, m_SalutationID)
            rowxSalutation("SalutationName") = IIf(m__SalutationNameIsNull, System.Convert.DBNull, m_SalutationName)
            AddRowXsalutation()

            rowsFetched += 1

            ' Advances the reader and records whether another row exists for the loop test.
            cmxSalutationSelect2.HasMoreRows = xSalutationSelect2.Read()

        End While
        xSalutationSelect2.Close()
        dsDefault.CloseConnection(connxSalutationSelect2)
        ' Releases the data store here as well as in the callers' Finally blocks.
        Cleanup()
    End Sub


    Protected Sub Cleanup()
        dsDefault.Dispose()
    End Sub

#End Region

    Private Sub AddRowXsalutation()
        vwSaluteSet.xSalutation.AddxSalutationRow(rowxSalutation)
        ' Marks each added row as unchanged, so fetched rows do not appear as pending inserts.
        rowxSalutation.AcceptChanges()
    End Sub

#Region " Implementation of TransactionalDataAdapter"

#Region " Property Transaction"

    Public Property Transaction() As IDbTransaction
            Get
                Return daCurrentTransaction
            End Get
            Set(ByVal Value As IDbTransaction)
                daCurrentTransaction = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' The values double as indexes into attributeNames.
        ''' </summary>
        Public Enum [Attribute] As Integer
            SalutationID = 0
            SalutationName = 1
        End Enum ' Attribute


        ''' <summary>
        ''' One ORDER BY entry: the column, its direction, and the SQL text looked up from
        ''' attributeNames when constructed.
        ''' </summary>
        Public Class OrderAttribute
            Public OrderAttributeName As [Attribute]
            Public OrderAttributeAscending As Boolean
            Public OrderAttributeString As String

            Public Sub New(ByVal attributeName As [Attribute], ByVal ascending As Boolean)
                Me.OrderAttributeName = attributeName
                Me.OrderAttributeAscending = ascending
                Me.OrderAttributeString = vwSaluteDataAdapter.attributeNames(CInt(Me.OrderAttributeName))
            End Sub

            ''' <summary>
            ''' Shorthand for an ascending entry.
            ''' </summary>
            Public Sub New(ByVal attributeName As [Attribute])
                Me.OrderAttributeName = attributeName
                Me.OrderAttributeAscending = True
                Me.OrderAttributeString = vwSaluteDataAdapter.attributeNames(CInt(Me.OrderAttributeName))
            End Sub

        End Class ' OrderAttribute


        Public Shared Function GetAttributeName(ByVal attributeValue As [Attribute]) As String
            Return vwSaluteDataAdapter.attributeNames(CInt(attributeValue))
        End Function

        Private Sub Init_order_Xsalutation()
            ' Replaces any existing list with the default single ascending entry on
            ' SalutationName.
            Order = New ArrayList
            Order.Add(New OrderAttribute([Attribute].SalutationName, True))
        End Sub


        Public Property Filter() As String Implements IvwSaluteDataAdapter.Filter
            Get
                Return filterCondition
            End Get
            Set(ByVal Value As String)
                filterCondition = Value
                ' Only the raw condition is kept for the getter; queries use the converted
                ' fragment.
                filterString = QueryHelper.AddFilterString(filterCondition)
            End Set
        End Property


        ''' <summary>
        ''' The list is held by reference, but fills only rebuild the ORDER BY strings when they
        ''' start, so edits made during a fill apply to the next call.
        ''' </summary>
        Public Property Order() As ArrayList
            Get
                Return orderArray
            End Get
            Set(ByVal Value As ArrayList)
                orderArray = Value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Resets the per-fill scratch fields so nothing from a previous fill carries over into the
        ''' new query.
        ''' </summary>
        Private Sub Initialize()
            m_ResourceManager = Deklarit.Utils.ResourceManager.Instance
            resourceManagerTables = New System.Resources.ResourceManager("Tables", System.Reflection.Assembly.GetExecutingAssembly())
            AV8strSalu = ""
            scmdbuf = ""
            m_WhereString = ""
            lV8strSalu = ""
            m_RecordCount = 0
            sWhereSep = ""
            m_TopRowCount = 0
            m__SalutationIDIsNull = False
            m_SalutationID = 0
            m__SalutationNameIsNull = False
            m_SalutationName = ""
            ' A missing or finished transaction is replaced by the one in the named thread data
            ' slot, which may be Nothing, leaving a fresh connection in use.
            If Transaction Is Nothing OrElse Transaction.Connection Is Nothing Then
                Transaction = CType(Thread.GetData(Thread.GetNamedDataSlot(DeklaritTransaction.TransactionSlotName)), IDbTransaction)
            End If
        End Sub

    End Class ' vwSaluteDataAdapter
