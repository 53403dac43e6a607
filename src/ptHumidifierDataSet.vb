' Holds humidifier records in a typed DataSet with one table. Each row has an auto-incrementing
' Long key, a name of up to 50 characters and an active flag. Alongside it sit a typed row class,
' event arguments and a delegate for row changes. Constructors and InitializeDerivedDataSet build
' the schema through InitClass and InitClassBase. After cloning, XML reading, deserialization or
' table removal, InitVars points the cached table and column fields at whatever the Tables
' collection then holds. Every typed row accessor reads those cached column fields, so InitVars
' must run before rows are touched on any path that replaces the table.
Option Explicit On
Option Strict On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema

<Serializable()> _
Public Class ptHumidifierDataSet
    Inherits DataSet

    ''' <summary>
    ''' Cached typed table that the ptHumidifier property returns; it is Nothing whenever no table
    ''' named ptHumidifier is in Tables, for example after that table is removed.
    ''' </summary>
    Private tableptHumidifier As ptHumidifierDataTable

    ''' <summary>
    ''' Starts as IncludeSchema; the override only stores and returns the value that the base
    ''' DataSet consults when serializing.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ptHumidifier() As ptHumidifierDataTable
        Get
            Return Me.tableptHumidifier
        End Get
    End Property

    ''' <summary>
    ''' Builds the table and metadata inside BeginInit/EndInit, then subscribes SchemaChanged so
    ''' that later removals from Tables or Relations rebind the cached table field.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        BeginInit()
        InitClass()
        ' One handler instance serves both collections; it reacts only to removals.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        EndInit()
    End Sub

    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return _schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            _schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed so the designer does not serialize the collection; it still returns the base
    ''' collection unchanged.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Only forwards to the base property; the attribute records True as the designer default.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the name, namespace, table and extended properties of the fresh instance that the
    ''' base class deserializes into.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        BeginInit()
        InitClass()
        EndInit()
    End Sub

    ''' <summary>
    ''' The base Clone copies the schema into a new instance of this type; InitVars then points the
    ''' clone's cached table and column fields at the clone's own table.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim cln As ptHumidifierDataSet = CType(MyBase.Clone, ptHumidifierDataSet)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps designer serialization from writing tables, relations or the typed
    ''' table, because the constructor rebuilds them.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    Private Function ShouldSerializeptHumidifier() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' With an embedded schema, the XML is first read into an untyped DataSet and its table is
    ''' rebuilt as the typed table. Without one, the XML is read straight into the schema this
    ''' instance already has. Both branches end in InitVars so the cached fields match the result.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset empties this instance, so the typed table built by the constructor is
            ' discarded before the incoming one is added.
            Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If Not (ds.Tables("ptHumidifier") Is Nothing) Then
                ' The copy constructor carries over only table-level settings, so this typed table
                ' starts with no columns or rows.
                Tables.Add(New ptHumidifierDataTable(ds.Tables("ptHumidifier")))
            End If
            DataSetName = ds.DataSetName
            Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Locale = ds.Locale
            CaseSensitive = ds.CaseSensitive
            EnforceConstraints = ds.EnforceConstraints
            ' Merge with MissingSchemaAction.Add supplies the columns the new typed table lacks,
            ' then copies the rows; any other tables in the XML arrive as plain tables.
            Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' After Merge the ptHumidifier entry in Tables is the typed table added above, so the
            ' cached fields can be bound to it.
            InitVars()
        Else
            ReadXml(reader)
            InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Round-trips this instance's schema through memory to produce an XmlSchema object.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' Rewinds the stream after writing; otherwise the reader would start at the end and find
        ' no schema.
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' Shorthand that rebinds both the table field and the table's column fields.
    ''' </summary>
    Friend Overloads Sub InitVars()
        InitVars(True)
    End Sub

    ''' <summary>
    ''' Looks the table up by name; pass False when the table has already bound its own columns, as
    ''' the table's deserialization constructor does.
    ''' </summary>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableptHumidifier = CType(Me.Tables("ptHumidifier"), ptHumidifierDataTable)
        If initTable = True Then
            If Not (Me.tableptHumidifier Is Nothing) Then
                Me.tableptHumidifier.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds and refreshes are ignored; only a removal can leave the cached table field pointing at
    ''' a table that is no longer in Tables.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Registers this type's full schema in the given set and returns a complex type whose single
    ''' particle is an any element in the DataSet's namespace, so the content is described by the
    ''' added schema.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As ptHumidifierDataSet = New ptHumidifierDataSet()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As XmlSchemaAny = New XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function

    ''' <summary>
    ''' Passing False to the base constructor skips its own schema building. This constructor then
    ''' either keeps the binary-restored tables or rebuilds the schema from the "XmlSchema" string
    ''' before loading data.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, False)
        ' Binary payloads already hold the typed table, whose own deserialization constructor
        ' binds its columns, so only the table field is rebound here.
        If (Me.IsBinarySerialized(info, context) = True) Then
            InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
            AddHandler Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        ' This branch mirrors ReadXmlSerializable but reads only the schema; rows come later from
        ' GetSerializationData.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not (ds.Tables("ptHumidifier") Is Nothing) Then
                Tables.Add(New ptHumidifierDataTable(ds.Tables("ptHumidifier")))
            End If
            DataSetName = ds.DataSetName
            Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Locale = ds.Locale
            CaseSensitive = ds.CaseSensitive
            EnforceConstraints = ds.EnforceConstraints
            Merge(ds, False, System.Data.MissingSchemaAction.Add)
            InitVars()
        Else
            ' Without an embedded schema, the stored schema is applied to the table the instance
            ' already holds.
            ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the rows only after the schema is in place, because the data is mapped onto
        ' existing tables and columns.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Runs InitClassBase first so that the table exists, then attaches string metadata that
    ''' travels with the schema. ExtendedProperties.Add throws on a key that is already present, so
    ''' this runs only on an instance whose properties are still empty.
    ''' </summary>
    Private Sub InitClass()
        InitClassBase()
        ExtendedProperties.Add("DataAdapterName", "ptHumidifierDataAdapter")
        ExtendedProperties.Add("BigImage", " ")
        ExtendedProperties.Add("SmallImage", " ")
        ExtendedProperties.Add("Image", " ")
        ExtendedProperties.Add("Deklarit.PermissionBaseId", "2098")
        ExtendedProperties.Add("DataSetName", "ptHumidifierDataSet")
        ExtendedProperties.Add("DataAdapterInterfaceName", "IptHumidifierDataAdapter")
        ExtendedProperties.Add("ObjectName", "ptHumidifier")
        ExtendedProperties.Add("ObjectDescription", "ptHumidifier")
        ExtendedProperties.Add("ObjectType", "BusinessComponent")
        ExtendedProperties.Add("ObjectPath", "\BusinessComponents")
        ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
        ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        ExtendedProperties.Add("CachePriority", "Medium")
        ExtendedProperties.Add("Deklarit.ShowGroupBy", "False")
        ExtendedProperties.Add("Deklarit.AddNewOptionToLowCardinality", "True")
        ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")
        ExtendedProperties.Add("Deklarit.LowCardinality", "False")
    End Sub

    ''' <summary>
    ''' Sets the DataSet name and namespace, then creates the typed table, caches it and adds it to
    ''' Tables.
    ''' </summary>
    Private Sub InitClassBase()
        Me.DataSetName = "ptHumidifierDataSet"
        Me.Namespace = "http://www.tempuri.org/ptHumidifier"
        Me.tableptHumidifier = New ptHumidifierDataTable()
        Me.Tables.Add(Me.tableptHumidifier)
    End Sub

    ''' <summary>
    ''' Typed table with three cached column fields and typed accessors, typed row events and
    ''' enumeration over its rows.
    ''' </summary>
    <Serializable()> _
    Public Class ptHumidifierDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Set by InitClass when the schema is built here, or by InitVars when the columns already
        ''' exist; row accessors read these fields.
        ''' </summary>
        Private columnHumidifierID As DataColumn
        Private columnHumidifierName As DataColumn
        Private columnHumidifierActive As DataColumn

        ''' <summary>
        ''' The table name is set before InitClass so that columns and metadata are added to a table
        ''' already named ptHumidifier.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "ptHumidifier"
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings only, with no columns or rows. The source table must belong
        ''' to a DataSet because its settings are compared with that DataSet's. Case sensitivity,
        ''' locale and namespace are copied only where the source overrides its DataSet, so
        ''' otherwise the new table keeps inheriting them.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their string names.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Hidden from property browsers; it is the same as Rows.Count.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at the given position to the typed row; the index follows the range rules
        ''' of Rows.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As ptHumidifierRow
            Get
                Return CType(Me.Rows(index), ptHumidifierRow)
            End Get
        End Property

        ''' <summary>
        ''' Enumerates Rows directly, so items come back typed as DataRow objects.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        ''' <summary>
        ''' Rebinds the clone's cached column fields to the clone's own columns instead of leaving
        ''' them as the base Clone set them.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ptHumidifierDataTable = CType(MyBase.Clone, ptHumidifierDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Typed counterparts of the base row events, raised by the OnRow overrides below after the
        ''' base handlers run.
        ''' </summary>
        Public Event ptHumidifierRowChanged As ptHumidifierRowChangeEventHandler

        Public Event ptHumidifierRowChanging As ptHumidifierRowChangeEventHandler

        Public Event ptHumidifierRowDeleted As ptHumidifierRowChangeEventHandler

        Public Event ptHumidifierRowDeleting As ptHumidifierRowChangeEventHandler

        ''' <summary>
        ''' Expects a detached row from NewptHumidifierRow; Rows.Add rejects a row that already
        ''' belongs to a table.
        ''' </summary>
        Public Overloads Sub AddptHumidifierRow(ByVal row As ptHumidifierRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder, so the result is always a ptHumidifierRow and the
        ''' cast holds.
        ''' </summary>
        Public Function NewptHumidifierRow() As ptHumidifierRow
            Dim rowptHumidifierRow As ptHumidifierRow = CType(Me.NewRow, ptHumidifierRow)
            Return rowptHumidifierRow
        End Function

        ''' <summary>
        ''' Makes every row this table creates, including rows loaded from XML or a merge, an
        ''' instance of the typed row class.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ptHumidifierRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ptHumidifierRow)
        End Function

        ''' <summary>
        ''' The ID is left to auto-increment. With seed -1 and step -1, rows added to an empty table
        ''' receive -1, then -2, then -3.
        ''' </summary>
        Public Overloads Function AddptHumidifierRow(ByVal humidifierName As String, ByVal humidifierActive As Boolean) As ptHumidifierRow
            Dim rowptHumidifierRow As ptHumidifierRow = CType(Me.NewRow, ptHumidifierRow)
            rowptHumidifierRow("HumidifierName") = humidifierName
            rowptHumidifierRow("HumidifierActive") = humidifierActive
            Me.Rows.Add(rowptHumidifierRow)
            Return rowptHumidifierRow
        End Function

        ''' <summary>
        ''' Rows.Find searches the primary key set in InitClass and returns Nothing when no row has
        ''' that ID; rows added here carry the negative IDs described above.
        ''' </summary>
        Public Function FindByHumidifierID(ByVal humidifierID As Long) As ptHumidifierRow
            Return CType(Me.Rows.Find(New Object() {humidifierID}), ptHumidifierRow)
        End Function

        ''' <summary>
        ''' Looks columns up by name and yields Nothing for any column that is absent.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnHumidifierID = MyBase.Columns("HumidifierID")
            Me.columnHumidifierName = MyBase.Columns("HumidifierName")
            Me.columnHumidifierActive = MyBase.Columns("HumidifierActive")
        End Sub

        ''' <summary>
        ''' Defines the three columns and the primary key, then attaches string metadata to each
        ''' column and to the table. Each ExtendedProperties.Add throws on a repeated key, so this
        ''' must run only once per table.
        ''' </summary>
        Public Sub InitClass()
            Me.columnHumidifierID = New DataColumn("HumidifierID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnHumidifierID.AllowDBNull = False
            Me.columnHumidifierID.Caption = "Humidifier ID"
            ' Unique plus AllowDBNull False make the ID a valid single-column primary key.
            Me.columnHumidifierID.Unique = True
            Me.columnHumidifierID.AutoIncrement = True
            ' Seed and step of -1 count IDs downward from -1.
            Me.columnHumidifierID.AutoIncrementSeed = -1
            Me.columnHumidifierID.AutoIncrementStep = -1
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnHumidifierID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("IsKey", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnHumidifierID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnHumidifierID.ExtendedProperties.Add("Description", "Humidifier ID")
            Me.columnHumidifierID.ExtendedProperties.Add("Length", "12")
            Me.columnHumidifierID.ExtendedProperties.Add("Decimals", "0")
            Me.columnHumidifierID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnHumidifierID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnHumidifierID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.InternalName", "HumidifierID")
            Me.Columns.Add(Me.columnHumidifierID)
            Me.columnHumidifierName = New DataColumn("HumidifierName", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnHumidifierName.AllowDBNull = False
            Me.columnHumidifierName.Caption = "Humidifier Name"
            ' Assigning a string longer than 50 characters to this column is rejected.
            Me.columnHumidifierName.MaxLength = 50
            ' With a DBNull default and AllowDBNull False, a new row has no name until one is
            ' assigned, and Rows.Add rejects a row whose name is still missing; the active flag
            ' below follows the same rule.
            Me.columnHumidifierName.DefaultValue = DBNull.Value
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnHumidifierName.ExtendedProperties.Add("IsKey", "false")
            Me.columnHumidifierName.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnHumidifierName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnHumidifierName.ExtendedProperties.Add("Description", "Humidifier Name")
            Me.columnHumidifierName.ExtendedProperties.Add("Length", "50")
            Me.columnHumidifierName.ExtendedProperties.Add("Decimals", "0")
            Me.columnHumidifierName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnHumidifierName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnHumidifierName.ExtendedProperties.Add("Deklarit.InternalName", "HumidifierName")
            Me.Columns.Add(Me.columnHumidifierName)
            Me.columnHumidifierActive = New DataColumn("HumidifierActive", GetType(System.Boolean), "", System.Data.MappingType.Element)
            Me.columnHumidifierActive.AllowDBNull = False
            Me.columnHumidifierActive.Caption = "Humidifier Active"
            Me.columnHumidifierActive.DefaultValue = DBNull.Value
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnHumidifierActive.ExtendedProperties.Add("IsKey", "false")
            Me.columnHumidifierActive.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnHumidifierActive.ExtendedProperties.Add("DeklaritType", "boolean")
            Me.columnHumidifierActive.ExtendedProperties.Add("Description", "Humidifier Active")
            Me.columnHumidifierActive.ExtendedProperties.Add("Length", "1")
            Me.columnHumidifierActive.ExtendedProperties.Add("Decimals", "0")
            Me.columnHumidifierActive.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnHumidifierActive.ExtendedProperties.Add("IsInReader", "true")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnHumidifierActive.ExtendedProperties.Add("Deklarit.InternalName", "HumidifierActive")
            Me.Columns.Add(Me.columnHumidifierActive)
            ' The primary key enables Rows.Find in FindByHumidifierID and enforces ID uniqueness.
            Me.PrimaryKey = New DataColumn() {Me.columnHumidifierID}
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "ptHumidifier")
            Me.ExtendedProperties.Add("Description", "ptHumidifier")
            ' Keys starting with "msprop:" are stored as ordinary string keys.
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")
        End Sub

        ''' <summary>
        ''' Base handling runs first, then listeners receive the same row, cast to the typed row,
        ''' together with the action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent ptHumidifierRowChanged(Me, New ptHumidifierRowChangeEvent(CType(e.Row, ptHumidifierRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent ptHumidifierRowChanging(Me, New ptHumidifierRowChangeEvent(CType(e.Row, ptHumidifierRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent ptHumidifierRowDeleted(Me, New ptHumidifierRowChangeEvent(CType(e.Row, ptHumidifierRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent ptHumidifierRowDeleting(Me, New ptHumidifierRowChangeEvent(CType(e.Row, ptHumidifierRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row entirely instead of marking it deleted, so no deletion
        ''' remains for a later update.
        ''' </summary>
        Public Sub RemoveptHumidifierRow(ByVal row As ptHumidifierRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Registers the DataSet schema and describes the table as any number of schema-namespace
        ''' elements followed by one required diffgram element. The fixed attributes name the
        ''' namespace and table type, and lax processing validates content only where a schema is
        ''' known.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
            Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
            Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            Dim ds As ptHumidifierDataSet = New ptHumidifierDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As XmlSchemaAny = New XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As XmlSchemaAny = New XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "ptHumidifierDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        ''' <summary>
        ''' InitClass is not run on this path, so InitVars binds the cached column fields to the
        ''' columns the base constructor restored.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property HumidifierIDColumn() As DataColumn
            Get
                Return Me.columnHumidifierID
            End Get
        End Property

        Public ReadOnly Property HumidifierNameColumn() As DataColumn
            Get
                Return Me.columnHumidifierName
            End Get
        End Property

        Public ReadOnly Property HumidifierActiveColumn() As DataColumn
            Get
                Return Me.columnHumidifierActive
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed row that caches its owning table so each accessor reaches the right column object.
    ''' </summary>
    Public Class ptHumidifierRow
        Inherits DataRow

        Private tableptHumidifier As ptHumidifierDataTable

        ''' <summary>
        ''' Called only through NewRowFromBuilder, so Me.Table is always the typed table and the
        ''' cast holds.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tableptHumidifier = CType(Me.Table, ptHumidifierDataTable)
        End Sub

        Public Property HumidifierID() As Long
            Get
                ' The ID column never allows nulls, so no DBNull handling is added; a DBNull here
                ' would surface as an InvalidCastException from the cast.
                Return CType(Item(Me.tableptHumidifier.HumidifierIDColumn), System.Int64)
            End Get
            Set(ByVal value As Long)
                Me(Me.tableptHumidifier.HumidifierIDColumn) = value
            End Set
        End Property

        Public Function IsHumidifierIDNull() As Boolean
            Return Me.IsNull(Me.tableptHumidifier.HumidifierIDColumn)
        End Function

        ''' <summary>
        ''' A DBNull value fails the cast, and that InvalidCastException is rethrown as a
        ''' StrongTypingException naming the column, for example on a new row whose name has not yet
        ''' been set.
        ''' </summary>
        Public Property HumidifierName() As String
            Get
                Try
                    Return CType(Me(Me.tableptHumidifier.HumidifierNameColumn), System.String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value HumidifierName because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptHumidifier.HumidifierNameColumn) = value
            End Set
        End Property

        Public Function IsHumidifierNameNull() As Boolean
            Return Me.IsNull(Me.tableptHumidifier.HumidifierNameColumn)
        End Function

        Public Sub SetHumidifierNameNull()
            Me(Me.tableptHumidifier.HumidifierNameColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same DBNull-to-StrongTypingException translation as HumidifierName, applied to the
        ''' Boolean flag.
        ''' </summary>
        Public Property HumidifierActive() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableptHumidifier.HumidifierActiveColumn), System.Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value HumidifierActive because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableptHumidifier.HumidifierActiveColumn) = value
            End Set
        End Property

        Public Function IsHumidifierActiveNull() As Boolean
            Return Me.IsNull(Me.tableptHumidifier.HumidifierActiveColumn)
        End Function

        Public Sub SetHumidifierActiveNull()
            Me(Me.tableptHumidifier.HumidifierActiveColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Pairs the typed row with the action taken, and both stay fixed after construction.
    ''' </summary>
    Public Class ptHumidifierRowChangeEvent
        Inherits EventArgs

        Private eventRow As ptHumidifierRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As ptHumidifierRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As ptHumidifierRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handler signature for the four typed row events on ptHumidifierDataTable.
    ''' </summary>
    Public Delegate Sub ptHumidifierRowChangeEventHandler(ByVal sender As Object, ByVal e As ptHumidifierRowChangeEvent)
End Class
