' Defines a typed ADO.NET DataSet with one table, ptStage, whose rows carry an auto-numbered Int64
' key, a required description of up to 250 characters and a required active flag. The constructors
' and InitClass build the table and its columns. InitVars re-binds the cached table and column
' fields after anything that replaces them: cloning, XML reading, deserialization or removal of a
' table. Typed rows reach their columns through the table they were created in, and the table
' re-raises the base row events as typed events carrying a ptStageRow. The serialization paths
' rebuild the schema, either from an embedded schema string or from the base class's restored
' state, before loading row data.
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema


''' <summary>
''' Serializable, together with the protected (info, context) constructor further down, lets the set
''' round-trip through runtime serialization.
''' </summary>
<Serializable()> _
Public Class ptStageDataSet
    Inherits System.Data.DataSet

    ''' <summary>
    ''' Cached reference to the ptStage table. InitVars reassigns it whenever the Tables collection
    ''' may have changed, so it is Nothing if no table of that name exists.
    ''' </summary>
    Private tableptStage As ptStageDataTable

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ptStage() As ptStageDataTable
        Get
            Return Me.tableptStage
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the schema build, so the table added in InitClass is added
        ' while the set is marked as initializing.
        Me.BeginInit()
        Me.InitClass()
        ' Any Remove on Tables or Relations re-runs InitVars. After the ptStage table is removed,
        ' the cached field becomes Nothing instead of still pointing at a detached table.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub


    ''' <summary>
    ''' Defaults to IncludeSchema, so serialized output embeds the full schema unless a caller
    ''' switches the mode.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
    Public Overrides Property SchemaSerializationMode As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization, and it returns the base collection unchanged.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Forwards to the base flag. The DefaultValue of True tells designers that a value of True
    ''' needs no serialized setting.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Property EnforceConstraints As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' This is used when the base class builds a fresh instance. It recreates the table and the
    ''' set's extended properties.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Same BeginInit, InitClass, EndInit sequence as the public constructor, but SchemaChanged
        ' is not hooked here.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    Public Overrides Function Clone() As System.Data.DataSet
        ' The base clone yields a new ptStageDataSet with the copied schema. InitVars then points
        ' tableptStage and the column fields at the clone's own table, so typed access on the
        ' clone reaches that table.
        Dim cln As ptStageDataSet = CType(MyBase.Clone(), ptStageDataSet)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps designer code generation from writing out Tables and Relations. The
    ''' constructors rebuild them through InitClass instead.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Designers look for ShouldSerialize followed by a property name. False stops the ptStage
    ''' property's contents from being written out.
    ''' </summary>
    Private Function ShouldSerializeptStage() As Boolean
        Return False
    End Function

    Protected Overrides Sub ReadXmlSerializable(reader As XmlReader)
        ' With an inline schema, the set is reset and rebuilt from what the XML describes rather
        ' than from the compiled-in schema.
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            ' A plain DataSet reads the XML first so that its ptStage table can be rewrapped as
            ' the typed table. The copy constructor takes only table-level settings, and the later
            ' Merge with MissingSchemaAction.Add brings in the columns and rows.
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not ds.Tables("ptStage") Is Nothing) Then
                MyBase.Tables.Add(New ptStageDataTable(ds.Tables("ptStage")))
            End If
            ' Set-level properties are copied from the scratch set before the merge, so they
            ' reflect the XML rather than the defaults.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Re-binds the cached table and column fields to the table that now exists.
            Me.InitVars()
        Else
            ' The extended properties added by InitClass are kept, since the XML carries none.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    Protected Overrides Function GetSchemaSerializable() As XmlSchema
        ' The schema is written to an in-memory stream and read back as an XmlSchema object.
        ' Resetting the position to 0 makes the reader start at the schema's first byte instead of
        ' at the end where the writer stopped.
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' Shorthand for InitVars(True), which also re-binds the table's column fields.
    ''' </summary>
    Friend Sub InitVars()
        Me.InitVars(True)
    End Sub

    Friend Sub InitVars(initTable As Boolean)
        ' CType throws if a table named ptStage exists but is not a ptStageDataTable. A missing
        ' table just leaves the field Nothing.
        Me.tableptStage = CType(MyBase.Tables("ptStage"), ptStageDataTable)
        ' initTable is False on the binary deserialization path, where the table's own
        ' deserialization constructor has already bound its columns.
        If (initTable = True) Then
            If (Not Me.tableptStage Is Nothing) Then
                Me.tableptStage.InitVars()
            End If
        End If
    End Sub

    Private Sub SchemaChanged(sender As Object, e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals trigger a re-bind. The paths in this class that add tables set or re-bind
        ' the field themselves.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    Public Shared Function GetTypedDataSetSchema(xs As XmlSchemaSet) As XmlSchemaComplexType
        ' A throwaway instance supplies the full schema, which is added to the caller's schema
        ' set. The returned type is a sequence with a single wildcard limited to the set's
        ' namespace.
        Dim ds As ptStageDataSet = New ptStageDataSet()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As XmlSchemaAny = New XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function


    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        ' The False argument tells the base constructor not to build the schema. This constructor
        ' does that below unless the payload is binary.
        MyBase.New(info, context, False)
        ' For binary payloads the base constructor has already restored the tables and rows. Only
        ' the cached field and the schema-change handlers are set up before returning early.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XmlSchema entry holds the schema as a string. Depending on the schema mode, it is
        ' parsed into a scratch DataSet or directly into this set.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Same rebuild as in ReadXmlSerializable: wrap the read table in the typed class, copy
            ' the set-level properties, then merge the schema in with MissingSchemaAction.Add.
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not ds.Tables("ptStage") Is Nothing) Then
                MyBase.Tables.Add(New ptStageDataTable(ds.Tables("ptStage")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema exists, because it is read into the tables
        ' built above.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub


    Private Sub InitClass()
        ' The table is created and added before the extended properties. Those properties are
        ' plain name/value strings that nothing in this class reads back.
        Me.InitClassBase()
        ' ExtendedProperties.Add throws on a key already present. These entries can therefore be
        ' added only once per instance.
        Me.ExtendedProperties.Add("DataAdapterName", "ptStageDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2066")
        Me.ExtendedProperties.Add("DataSetName", "ptStageDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IptStageDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "ptStage")
        Me.ExtendedProperties.Add("ObjectDescription", "ptStage")
        Me.ExtendedProperties.Add("ObjectType", "BusinessComponent")
        Me.ExtendedProperties.Add("ObjectPath", "\BusinessComponents")
        Me.ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
        Me.ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        Me.ExtendedProperties.Add("CachePriority", "Medium")
        Me.ExtendedProperties.Add("Deklarit.ShowGroupBy", "False")
        Me.ExtendedProperties.Add("Deklarit.AddNewOptionToLowCardinality", "True")
        Me.ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")
        Me.ExtendedProperties.Add("Deklarit.LowCardinality", "False")
    End Sub

    Private Sub InitClassBase()

        Me.DataSetName = "ptStageDataSet"
        Me.Namespace = "http://www.tempuri.org/ptStage"
        ' The new table is cached directly, so this path needs no InitVars call. The table's own
        ' constructor has already built its columns.
        Me.tableptStage = New ptStageDataTable()
        MyBase.Tables.Add(Me.tableptStage)


    End Sub

    ''' <summary>
    ''' Typed table for ptStage rows. It creates ptStageRow objects through NewRowFromBuilder, keeps
    ''' its own column fields and raises typed row events.
    ''' </summary>
    <Serializable()> _
    Public Class ptStageDataTable
        Inherits System.Data.DataTable
        Implements System.Collections.IEnumerable


        ''' <summary>
        ''' Column fields are set by InitClass when the table is built, and are re-read by name in
        ''' InitVars after cloning or deserialization.
        ''' </summary>
        Private columnStageID As System.Data.DataColumn

        Private columnStageDescription As System.Data.DataColumn

        Private columnStageIsActive As System.Data.DataColumn

        Public Sub New()
            MyBase.New()
            ' TableName is set before InitClass, so the name is already in place when the columns
            ' are created.
            Me.TableName = "ptStage"
            Me.BeginInit()

            Me.InitClass()


            Me.EndInit()
        End Sub

        Friend Sub New(table As System.Data.DataTable)
            ' The source table must belong to a DataSet, because each comparison below reads
            ' table.DataSet.
            MyBase.New(table.TableName)
            ' Case sensitivity, locale and namespace are copied only where the table differs from
            ' its set; otherwise the typed table follows the set it is added to. Columns are not
            ' copied here and arrive later through Merge.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity

            Me.DisplayExpression = table.DisplayExpression


        End Sub

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property


        Default Public ReadOnly Property Item(index As Integer) As ptStageRow
            Get
                ' The cast succeeds because the rows this table creates come from
                ' NewRowFromBuilder. An index outside 0 to Count - 1 throws from Rows.
                Return CType(Me.Rows(index), ptStageRow)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' Enumerates the row collection. The items are ptStageRow instances, returned typed as
            ' Object.
            Return Me.Rows.GetEnumerator()
        End Function

        Public Overrides Function Clone() As System.Data.DataTable
            ' As with the set's Clone, InitVars re-binds the column fields to the cloned table's
            ' columns.
            Dim cln As ptStageDataTable = CType(MyBase.Clone(), ptStageDataTable)
            cln.InitVars()
            Return cln
        End Function

        Public Overloads Sub AddptStageRow(row As ptStageRow)
            Me.Rows.Add(row)
        End Sub

        Public Function NewptStageRow() As ptStageRow
            ' NewRow goes through NewRowFromBuilder, so the result is a ptStageRow. It already
            ' holds the next auto-increment StageID and DBNull in both other columns, and it is
            ' not in Rows until added.
            Dim row As ptStageRow = CType(Me.NewRow(), ptStageRow)
            Return row
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            ' This override makes each row the table creates a ptStageRow.
            Return New ptStageRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ptStageRow)
        End Function

        Public Sub RemoveptStageRow(row As ptStageRow)
            Me.Rows.Remove(row)
        End Sub

        Public Shared Function GetTypedTableSchema(xs As XmlSchemaSet) As XmlSchemaComplexType
            ' Describes a serialized table as an optional, unbounded run of inline XML Schema
            ' elements followed by at least one diffgram element, both processed laxly. Fixed
            ' namespace and tableTypeName attributes identify the table type, and the full set
            ' schema is added to the caller's schema set.
            Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
            Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            Dim ds As ptStageDataSet = New ptStageDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As XmlSchemaAny = New XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As XmlSchemaAny = New XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "ptStageDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            ' The base constructor restores the columns and rows, then InitVars re-reads the
            ' column fields by name.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property StageIDColumn As System.Data.DataColumn
            Get
                Return Me.columnStageID
            End Get
        End Property

        Public ReadOnly Property StageDescriptionColumn As System.Data.DataColumn
            Get
                Return Me.columnStageDescription
            End Get
        End Property

        Public ReadOnly Property StageIsActiveColumn As System.Data.DataColumn
            Get
                Return Me.columnStageIsActive
            End Get
        End Property

        ''' <summary>
        ''' Raised from the row-event overrides below, after the base event, with the row cast to
        ''' ptStageRow.
        ''' </summary>
        Public Event ptStageRowChanged As ptStageRowChangeEventHandler

        Public Event ptStageRowChanging As ptStageRowChangeEventHandler

        Public Event ptStageRowDeleted As ptStageRowChangeEventHandler

        Public Event ptStageRowDeleting As ptStageRowChangeEventHandler

        Public Overloads Function AddptStageRow(stageDescription As String, stageIsActive As Boolean) As ptStageRow
            ' StageID is left out because the column auto-increments. With seed -1 and step -1 the
            ' first row gets -1, the next -2, and so on. Both other columns reject nulls, so
            ' passing Nothing for stageDescription makes Rows.Add throw, and a string over 250
            ' characters fails on assignment.
            Dim rowptStageRow As ptStageRow = CType(Me.NewRow(), ptStageRow)
            rowptStageRow("StageDescription") = stageDescription
            rowptStageRow("StageIsActive") = stageIsActive
            Me.Rows.Add(rowptStageRow)
            Return rowptStageRow
        End Function

        Public Function FindByStageID(stageID As Long) As ptStageRow
            ' Relies on the primary key set in InitClass. Returns Nothing when no row has that
            ' StageID.
            Return CType(Me.Rows.Find(New Object() {stageID}), ptStageRow)
        End Function

        Friend Sub InitVars()
            ' Columns are looked up by name, so renaming a column leaves its field Nothing.
            Me.columnStageID = MyBase.Columns("StageID")
            Me.columnStageDescription = MyBase.Columns("StageDescription")
            Me.columnStageIsActive = MyBase.Columns("StageIsActive")
        End Sub

        Public Sub InitClass()
            ' The key column is non-null, unique and auto-incremented downward from -1. Locally
            ' created keys therefore stay negative and never equal a positive key.
            Me.columnStageID = New System.Data.DataColumn("StageID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnStageID.AllowDBNull = False
            Me.columnStageID.Caption = "Stage ID"
            Me.columnStageID.Unique = True
            Me.columnStageID.AutoIncrement = True
            Me.columnStageID.AutoIncrementSeed = -1
            Me.columnStageID.AutoIncrementStep = -1

            ' Column extended properties are string metadata only and do not change how the column
            ' validates values.
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnStageID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnStageID.ExtendedProperties.Add("IsKey", "true")
            Me.columnStageID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnStageID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnStageID.ExtendedProperties.Add("Description", "Stage ID")
            Me.columnStageID.ExtendedProperties.Add("Length", "12")
            Me.columnStageID.ExtendedProperties.Add("Decimals", "0")
            Me.columnStageID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnStageID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnStageID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnStageID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.InternalName", "StageID")
            Me.Columns.Add(Me.columnStageID)
            Me.columnStageDescription = New System.Data.DataColumn("StageDescription", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnStageDescription.AllowDBNull = False
            Me.columnStageDescription.Caption = "Stage Description"
            ' MaxLength 250 makes a longer string fail when it is assigned.
            Me.columnStageDescription.MaxLength = 250
            ' A DBNull default combined with AllowDBNull False means a new row must have this
            ' column set before it is added.
            Me.columnStageDescription.DefaultValue = System.Convert.DBNull

            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnStageDescription.ExtendedProperties.Add("IsKey", "false")
            Me.columnStageDescription.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnStageDescription.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnStageDescription.ExtendedProperties.Add("Description", "Stage Description")
            Me.columnStageDescription.ExtendedProperties.Add("Length", "250")
            Me.columnStageDescription.ExtendedProperties.Add("Decimals", "0")
            Me.columnStageDescription.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnStageDescription.ExtendedProperties.Add("IsInReader", "true")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnStageDescription.ExtendedProperties.Add("Deklarit.InternalName", "StageDescription")
            Me.Columns.Add(Me.columnStageDescription)
            Me.columnStageIsActive = New System.Data.DataColumn("StageIsActive", GetType(System.Boolean), "", System.Data.MappingType.Element)
            Me.columnStageIsActive.AllowDBNull = False
            Me.columnStageIsActive.Caption = "Stage Is Active"
            ' Same rule as the description: the flag must be set explicitly before the row is
            ' added.
            Me.columnStageIsActive.DefaultValue = System.Convert.DBNull

            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnStageIsActive.ExtendedProperties.Add("IsKey", "false")
            Me.columnStageIsActive.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnStageIsActive.ExtendedProperties.Add("DeklaritType", "boolean")
            Me.columnStageIsActive.ExtendedProperties.Add("Description", "Stage Is Active")
            Me.columnStageIsActive.ExtendedProperties.Add("Length", "1")
            Me.columnStageIsActive.ExtendedProperties.Add("Decimals", "0")
            Me.columnStageIsActive.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnStageIsActive.ExtendedProperties.Add("IsInReader", "true")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnStageIsActive.ExtendedProperties.Add("Deklarit.InternalName", "StageIsActive")
            Me.Columns.Add(Me.columnStageIsActive)
            ' FindByStageID depends on StageID being the primary key, which Rows.Find requires.
            Me.PrimaryKey = New System.Data.DataColumn() {Me.columnStageID}

            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "ptStage")
            Me.ExtendedProperties.Add("Description", "ptStage")
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")

        End Sub

        Protected Overrides Sub OnRowChanged(e As System.Data.DataRowChangeEventArgs)
            ' The base handler runs first, so its RowChanged subscribers see the change before the
            ' typed event. The typed event is raised, and its arguments built, only when a handler
            ' is attached.
            MyBase.OnRowChanged(e)
            If (Not Me.ptStageRowChangedEvent Is Nothing) Then
                RaiseEvent ptStageRowChanged(Me, New ptStageRowChangeEvent(CType(e.Row, ptStageRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(e As System.Data.DataRowChangeEventArgs)
            ' Same ordering and handler check for the changing notification, which fires before
            ' the change is applied.
            MyBase.OnRowChanging(e)
            If (Not Me.ptStageRowChangingEvent Is Nothing) Then
                RaiseEvent ptStageRowChanging(Me, New ptStageRowChangeEvent(CType(e.Row, ptStageRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(e As System.Data.DataRowChangeEventArgs)
            ' Same pattern for deletions. The row passed here is already marked as deleted.
            MyBase.OnRowDeleted(e)
            If (Not Me.ptStageRowDeletedEvent Is Nothing) Then
                RaiseEvent ptStageRowDeleted(Me, New ptStageRowChangeEvent(CType(e.Row, ptStageRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(e As System.Data.DataRowChangeEventArgs)
            ' Same pattern, fired before a deletion is applied.
            MyBase.OnRowDeleting(e)
            If (Not Me.ptStageRowDeletingEvent Is Nothing) Then
                RaiseEvent ptStageRowDeleting(Me, New ptStageRowChangeEvent(CType(e.Row, ptStageRow), e.Action))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the column objects cached on its table.
    ''' </summary>
    Public Class ptStageRow
        Inherits DataRow

        Private tableptStage As ptStageDataTable

        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
            ' Cached once, since a row's owning table never changes. The properties rely on that
            ' table's column fields being bound.
            Me.tableptStage = CType(Me.Table, ptStageDataTable)
        End Sub


        Public Property StageID As Long
            Get
                ' Unlike the other getters, this one has no catch, so a DBNull value surfaces as
                ' the cast's InvalidCastException. Rows created by this table receive an
                ' auto-increment value at creation.
                Return CType(Me(Me.tableptStage.StageIDColumn), System.Int64)
            End Get
            Set(value As Long)
                Me(Me.tableptStage.StageIDColumn) = value
            End Set
        End Property

        Public Function IsStageIDNull() As Boolean
            Return Me.IsNull(Me.tableptStage.StageIDColumn)
        End Function

        Public Property StageDescription As String
            Get
                Try
                    ' A DBNull value fails the cast and is rethrown as StrongTypingException. Call
                    ' IsStageDescriptionNull first to test for it.
                    Return CType(Me(Me.tableptStage.StageDescriptionColumn), System.String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value StageDescription because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableptStage.StageDescriptionColumn) = value
            End Set
        End Property

        Public Function IsStageDescriptionNull() As Boolean
            Return Me.IsNull(Me.tableptStage.StageDescriptionColumn)
        End Function

        Public Sub SetStageDescriptionNull()
            Me(Me.tableptStage.StageDescriptionColumn) = System.Convert.DBNull
        End Sub

        Public Property StageIsActive As Boolean
            Get
                Try
                    ' Same DBNull handling as StageDescription. Test with IsStageIsActiveNull
                    ' first.
                    Return CType(Me(Me.tableptStage.StageIsActiveColumn), System.Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value StageIsActive because it is DBNull.", e)
                End Try
            End Get
            Set(value As Boolean)
                Me(Me.tableptStage.StageIsActiveColumn) = value
            End Set
        End Property

        Public Function IsStageIsActiveNull() As Boolean
            Return Me.IsNull(Me.tableptStage.StageIsActiveColumn)
        End Function

        Public Sub SetStageIsActiveNull()
            Me(Me.tableptStage.StageIsActiveColumn) = System.Convert.DBNull
        End Sub


    End Class

    ''' <summary>
    ''' Event data for the four typed row events: the affected row and the DataRowAction reported by
    ''' the base event.
    ''' </summary>
    Public Class ptStageRowChangeEvent
        Inherits EventArgs

        Private eventRow As ptStageRow

        Private eventAction As DataRowAction

        Public Sub New(row As ptStageRow, action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row As ptStageRow
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Signature shared by all four typed row events of ptStageDataTable.
    ''' </summary>
    Public Delegate Sub ptStageRowChangeEventHandler(sender As Object, e As ptStageRowChangeEvent)

End Class
