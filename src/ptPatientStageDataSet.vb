' Holds a typed ADO.NET DataSet with a single table, ptPatientStage, and nests inside it the typed
' table, the row class, the row-change event arguments and their delegate. The DataSet builds its
' table in InitClass, and the table builds its seven columns and its primary key in its own
' InitClass. Typed properties on the DataSet, table and row read cached fields. InitVars rebinds
' those fields whenever tables or columns are replaced by cloning, XML reading, deserialization or
' removal of a table. Rows are created only through the table's NewRowFromBuilder override, so the
' casts in the indexer and typed events hold. The serialization paths either rebuild the typed
' schema from incoming schema text or keep the existing one, then load data and call InitVars.
Option Strict Off
Option Explicit On

''' <summary>
''' Together with the protected serialization constructor further down, this attribute lets a
''' formatter rebuild an instance in either binary or XML form.
''' </summary>
<System.Serializable()> _
Public Class ptPatientStageDataSet
    Inherits System.Data.DataSet
    
    ''' <summary>
    ''' Cached reference to the typed table. InitVars re-reads it from Tables by name, so it follows
    ''' whichever instance Tables holds and becomes Nothing once that table is removed.
    ''' </summary>
    Private tableptPatientStage As ptPatientStageDataTable
    
    ''' <summary>
    ''' Backs the SchemaSerializationMode override. It starts as IncludeSchema, so output written
    ''' from this instance carries its schema unless a caller switches the mode.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
    
    ''' <summary>
    ''' Returns the cached field rather than looking the table up by name, so it is only current if
    ''' InitVars has run since the last change to Tables.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ptPatientStage() As ptPatientStageDataTable
        Get
            Return Me.tableptPatientStage
        End Get
    End Property
    
    Public Sub New()
        MyBase.New
        ' BeginInit and EndInit bracket the schema building as one initialization. The handlers
        ' are attached only after InitClass has created and added the table.
        Me.BeginInit
        Me.InitClass
        ' One handler serves both the table and the relation collections. It reacts only to
        ' removals.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    ''' <summary>
    ''' The base DataSet consults this when writing. When reading, the mode comes from the incoming
    ''' data through DetermineSchemaSerializationMode, not from this property.
    ''' </summary>
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shadows the base property only to mark it Hidden for designers. The collection returned is
    ''' the base one itself.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    ''' <summary>
    ''' DefaultValue(true) tells designers that true is the value to leave unpersisted. Reads and
    ''' writes go straight to the base.
    ''' </summary>
    <System.ComponentModel.DefaultValue(true)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set
            MyBase.EnforceConstraints = value
        End Set
    End Property
    
    ''' <summary>
    ''' The base calls this when it needs the schema without it being serialized. InitClass runs on
    ''' that fresh instance, so the DataSet-level extended properties are added here too.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    Public Overrides Function Clone() As System.Data.DataSet
        ' The copy's table and column objects are not the ones held by this instance. InitVars
        ' rebinds the copy's cached table and column fields before it is returned; without that
        ' step, the copy's typed properties would not refer to its own table.
        Dim cln As ptPatientStageDataSet = CType(MyBase.Clone,ptPatientStageDataSet)
        cln.InitVars
        Return cln
    End Function
    
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning false keeps designer output from persisting Tables. The constructor rebuilds
        ' them anyway.
        Return false
    End Function
    
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    ''' <summary>
    ''' Designers find this by naming convention for the ptPatientStage property. Returning false
    ''' keeps that property out of their output as well.
    ''' </summary>
    Private Function ShouldSerializeptPatientStage() As Boolean
        Return false
    End Function
    
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        ' The mode is read from the XML being consumed, not from this instance's
        ' SchemaSerializationMode property.
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset drops the current table, so the typed table added next is the only one. The
            ' removal raises SchemaChanged, which clears the cached field.
            Me.Reset
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ' Reading into a plain DataSet first lets ReadXml build whatever schema the stream
            ' carries without clashing with this instance's typed columns.
            ds.ReadXml(reader)
            If (Not (ds.Tables("ptPatientStage")) Is Nothing) Then
                ' The copy constructor takes only table-level settings such as name, prefix and
                ' capacity. It adds no columns; those arrive with the Merge below. If the stream
                ' has no ptPatientStage table, nothing is added and the cached field stays
                ' Nothing.
                Me.Tables.Add(New ptPatientStageDataTable(ds.Tables("ptPatientStage")))
            End If
            ' These DataSet-level settings are copied one by one from the plain DataSet. The Merge
            ' that follows supplies the columns and rows.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' With preserveChanges False and MissingSchemaAction.Add, Merge adds to the typed
            ' table the columns it lacks, then brings in the rows with the states they were read
            ' with.
            Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
            ' InitVars must come after Merge has created the columns. Called any earlier, it would
            ' leave every column field Nothing.
            Me.InitVars
        Else
            ' With the schema excluded, the existing typed schema is kept and only data is read
            ' into it. The extended properties are kept as well.
            Me.ReadXml(reader)
            ' Rebinds the cached table and column fields to whatever ReadXml left in Tables.
            Me.InitVars
        End If
    End Sub
    
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema makes a round trip through memory. WriteXmlSchema writes it as XSD text, and
        ' XmlSchema.Read parses that text back into a schema object that callers can add to a
        ' schema set.
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinding is required: without it the reader would start at the end of the written data
        ' and find no schema.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    Friend Overloads Sub InitVars()
        ' This overload always rebinds the column fields as well as the table field.
        Me.InitVars(true)
    End Sub
    
    ''' <summary>
    ''' initTable False is used on the binary deserialization path. There the table's own
    ''' serialization constructor has already called its InitVars.
    ''' </summary>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' The lookup is by name. When no such table exists, the cast yields Nothing and the column
        ' step below is skipped. If a plain DataTable holds that name, this cast throws
        ' InvalidCastException.
        Me.tableptPatientStage = CType(Me.Tables("ptPatientStage"),ptPatientStageDataTable)
        If (initTable = true) Then
            If (Not (Me.tableptPatientStage) Is Nothing) Then
                Me.tableptPatientStage.InitVars
            End If
        End If
    End Sub
    
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter here: InitVars looks the table up again, so the cached field
        ' becomes Nothing instead of pointing at a detached table. Additions are ignored; the code
        ' paths that add the table set the field themselves.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    ''' <summary>
    ''' Builds a complex type for embedding this DataSet in another XML schema. The full schema of a
    ''' fresh instance is added to xs, and the returned type's content is a single any element
    ''' limited to that schema's namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        ' A new instance is built only to obtain its schema and namespace, so each call runs a
        ' full InitClass.
        Dim ds As ptPatientStageDataSet = New ptPatientStageDataSet()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function
    
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The False argument tells the base not to construct the schema itself, leaving that work
        ' to the code below.
        MyBase.New(info, context, false)
        ' In binary form the base constructor has already restored tables and data. Only the
        ' cached table field and the schema-change handlers need setting before returning.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' In XML form the schema travels as a string under the XmlSchema key. The data is read
        ' separately by GetSerializationData below.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)),String)
        ' This is the same typed-table rebuild as in ReadXmlSerializable, except it reads schema
        ' text only. Merge therefore brings in columns and no rows.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("ptPatientStage")) Is Nothing) Then
                Me.Tables.Add(New ptPatientStageDataTable(ds.Tables("ptPatientStage")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            ' With the schema excluded, the schema text is read straight into this instance.
            ' Tables starts empty here because no InitClass ran on this path.
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the rows into the schema set up above, so it has to follow the schema step.
        Me.GetSerializationData(info, context)
        ' The handlers are attached only once schema and data are in place, just as in the public
        ' constructor.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    Private Sub InitClass()
        ' Names the DataSet, sets its namespace, and creates and adds the typed table before the
        ' extended properties are attached.
        Me.InitClassBase
        ' ExtendedProperties.Add throws on a duplicate key, so InitClass may run only once per
        ' instance.
        Me.ExtendedProperties.Add("DataAdapterName","ptPatientStageDataAdapter")
        Me.ExtendedProperties.Add("BigImage"," ")
        Me.ExtendedProperties.Add("SmallImage"," ")
        Me.ExtendedProperties.Add("Image"," ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId","2067")
        Me.ExtendedProperties.Add("DataSetName","ptPatientStageDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName","IptPatientStageDataAdapter")
        Me.ExtendedProperties.Add("ObjectName","ptPatientStage")
        Me.ExtendedProperties.Add("ObjectDescription","ptPatientStage")
        Me.ExtendedProperties.Add("ObjectType","BusinessComponent")
        Me.ExtendedProperties.Add("ObjectPath","\BusinessComponents")
        Me.ExtendedProperties.Add("NameSpace","DeKlaritPatientTracking")
        Me.ExtendedProperties.Add("DataChangeFrequency","PrettyOften")
        Me.ExtendedProperties.Add("CachePriority","Medium")
        Me.ExtendedProperties.Add("Deklarit.ShowGroupBy","False")
        Me.ExtendedProperties.Add("Deklarit.AddNewOptionToLowCardinality","True")
        Me.ExtendedProperties.Add("Deklarit.DescriptionAttribute","")
        Me.ExtendedProperties.Add("Deklarit.LowCardinality","False")
    End Sub
    
    ''' <summary>
    ''' This runs from InitClass, both in the public constructor and in InitializeDerivedDataSet.
    ''' Tables must not already hold a table with this name, or Add throws DuplicateNameException.
    ''' </summary>
    Private Sub InitClassBase()
        Me.DataSetName = "ptPatientStageDataSet"
        Me.Namespace = "http://www.tempuri.org/ptPatientStage"
        ' The field is set before Add, so the typed property works on this path even though
        ' InitVars is not called.
        Me.tableptPatientStage = New ptPatientStageDataTable()
        Me.Tables.Add(Me.tableptPatientStage)
    End Sub
    
    <System.Serializable()> _
    Public Class ptPatientStageDataTable
        Inherits System.Data.DataTable
        Implements System.Collections.IEnumerable
        
        ''' <summary>
        ''' Column fields are cached references used by the typed row properties. InitClass sets
        ''' them when it builds the columns; InitVars sets them when the columns came from
        ''' elsewhere, such as Merge, Clone or deserialization.
        ''' </summary>
        Private columnPatientStageID As System.Data.DataColumn
        
        Private columnPatientID As System.Data.DataColumn
        
        Private columnStageID As System.Data.DataColumn
        
        Private columnPatientStageDate As System.Data.DataColumn
        
        Private columnPatientStageDueDate As System.Data.DataColumn
        
        Private columnOutcomeID As System.Data.DataColumn
        
        Private columnPatientStageNote As System.Data.DataColumn
        
        Public Sub New()
            MyBase.New
            ' The name is set before InitClass so the columns are created in a table that already
            ' has its final name.
            Me.TableName = "ptPatientStage"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' This constructor is used when rebuilding from a plain table read from XML. It copies
        ''' settings but no columns or rows, and it does not run InitClass, so the column fields
        ''' stay Nothing until InitVars. The source table must belong to a DataSet, because
        ''' table.DataSet is dereferenced below.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New(table.TableName)
            ' CaseSensitive, Locale and Namespace are copied only when the source table overrides
            ' its DataSet's value. Otherwise the new table keeps following whatever DataSet it
            ' joins.
            If (Not (table.CaseSensitive = table.DataSet.CaseSensitive)) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their string form rather than as objects.
            If (Not (table.Locale.ToString = table.DataSet.Locale.ToString)) Then
                Me.Locale = table.Locale
            End If
            If (Not (table.Namespace = table.DataSet.Namespace)) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub
        
        ''' <summary>
        ''' Browsable(false) hides this from property grids. The value is simply Rows.Count.
        ''' </summary>
        <System.ComponentModel.Browsable(false)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' The cast holds because NewRowFromBuilder creates every row. An index outside 0 to Count
        ''' minus 1 raises the Rows collection's out-of-range exception.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As ptPatientStageRow
            Get
                Return CType(Me.Rows(index),ptPatientStageRow)
            End Get
        End Property
        
        ''' <summary>
        ''' The four typed events are raised from the On overrides below, each after its base
        ''' DataTable event.
        ''' </summary>
        Public Event ptPatientStageRowChanged As ptPatientStageRowChangeEventHandler
        
        Public Event ptPatientStageRowChanging As ptPatientStageRowChangeEventHandler
        
        Public Event ptPatientStageRowDeleted As ptPatientStageRowChangeEventHandler
        
        Public Event ptPatientStageRowDeleting As ptPatientStageRowChangeEventHandler
        
        ''' <summary>
        ''' Lets For Each run directly over the table. Items come from Rows as DataRow objects,
        ''' including rows marked Deleted.
        ''' </summary>
        Public Overloads Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function
        
        Public Overrides Function Clone() As System.Data.DataTable
            ' As with the DataSet clone, the copy has its own column objects. InitVars binds its
            ' column fields to them.
            Dim cln As ptPatientStageDataTable = CType(MyBase.Clone,ptPatientStageDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' The row must come from this table's NewptPatientStageRow, and every non-key column must
        ''' be set first. Those columns disallow nulls and default to DBNull, so adding an unfilled
        ''' row is rejected.
        ''' </summary>
        Public Sub AddptPatientStageRow(ByVal row As ptPatientStageRow)
            Me.Rows.Add(row)
        End Sub
        
        Public Function NewptPatientStageRow() As ptPatientStageRow
            ' NewRow goes through NewRowFromBuilder, so the cast holds. The row is detached until
            ' added, and its PatientStageID is already drawn from the auto-increment sequence.
            Dim rowptPatientStageRow As ptPatientStageRow = CType(Me.NewRow,ptPatientStageRow)
            Return rowptPatientStageRow
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            ' This override is what makes every row in the table a ptPatientStageRow. GetRowType
            ' below must name the same class.
            Return New ptPatientStageRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ptPatientStageRow)
        End Function
        
        Public Sub RemoveptPatientStageRow(ByVal row As ptPatientStageRow)
            ' Rows.Remove takes the row out entirely rather than marking it Deleted, so no pending
            ' change is kept for it.
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Describes the table for embedding in another schema. The DataSet's full schema is added
        ''' to xs. The returned type allows any number of optional elements from the XML Schema
        ''' namespace followed by exactly one diffgram element, and fixed attributes name the
        ''' namespace and the typed table class.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
            Dim ds As ptPatientStageDataSet = New ptPatientStageDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            ' MinOccurs 0 with MaxOccurs Decimal.MaxValue lets the schema part be absent or
            ' repeated. Lax processing validates elements only where a schema for them is known.
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' MinOccurs 1 with the default MaxOccurs of 1 requires exactly one diffgram part.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "ptPatientStageDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function
        
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base restores the columns and rows; InitVars then binds the cached column fields
            ' to them.
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' This and the other column properties return the cached fields. Each is Nothing until
        ''' InitClass or InitVars has run.
        ''' </summary>
        Public ReadOnly Property PatientStageIDColumn() As System.Data.DataColumn
            Get
                Return Me.columnPatientStageID
            End Get
        End Property
        
        Public ReadOnly Property PatientIDColumn() As System.Data.DataColumn
            Get
                Return Me.columnPatientID
            End Get
        End Property
        
        Public ReadOnly Property StageIDColumn() As System.Data.DataColumn
            Get
                Return Me.columnStageID
            End Get
        End Property
        
        Public ReadOnly Property PatientStageDateColumn() As System.Data.DataColumn
            Get
                Return Me.columnPatientStageDate
            End Get
        End Property
        
        Public ReadOnly Property PatientStageDueDateColumn() As System.Data.DataColumn
            Get
                Return Me.columnPatientStageDueDate
            End Get
        End Property
        
        Public ReadOnly Property OutcomeIDColumn() As System.Data.DataColumn
            Get
                Return Me.columnOutcomeID
            End Get
        End Property
        
        Public ReadOnly Property PatientStageNoteColumn() As System.Data.DataColumn
            Get
                Return Me.columnPatientStageNote
            End Get
        End Property
        
        ''' <summary>
        ''' PatientStageID is not a parameter because NewRow has already filled it from the
        ''' auto-increment sequence. In a fresh table the first row added this way gets -1 and the
        ''' next gets -2. The other values are set by column name before Rows.Add, which raises the
        ''' change events and enforces the key and non-null rules.
        ''' </summary>
        Public Function AddptPatientStageRow(ByVal patientID As Long, ByVal stageID As Long, ByVal patientStageDate As System.DateTime, ByVal patientStageDueDate As System.DateTime, ByVal outcomeID As Long, ByVal patientStageNote As String) As ptPatientStageRow
            Dim rowptPatientStageRow As ptPatientStageRow = CType(Me.NewRow,ptPatientStageRow)
            rowptPatientStageRow.Item("PatientID") = patientID
            rowptPatientStageRow.Item("StageID") = stageID
            rowptPatientStageRow.Item("PatientStageDate") = patientStageDate
            rowptPatientStageRow.Item("PatientStageDueDate") = patientStageDueDate
            rowptPatientStageRow.Item("OutcomeID") = outcomeID
            rowptPatientStageRow.Item("PatientStageNote") = patientStageNote
            Me.Rows.Add(rowptPatientStageRow)
            Return rowptPatientStageRow
        End Function
        
        Public Function FindByPatientStageID(ByVal patientStageID As Long) As ptPatientStageRow
            ' Find searches on the primary key and returns Nothing when no row has that ID. It
            ' throws MissingPrimaryKeyException if the table has no primary key.
            Return CType(Me.Rows.Find(New Object() {patientStageID}),ptPatientStageRow)
        End Function
        
        Friend Sub InitVars()
            ' Columns are bound by name. A column missing from the table leaves its field Nothing,
            ' and the matching row property then fails when used.
            Me.columnPatientStageID = MyBase.Columns("PatientStageID")
            Me.columnPatientID = MyBase.Columns("PatientID")
            Me.columnStageID = MyBase.Columns("StageID")
            Me.columnPatientStageDate = MyBase.Columns("PatientStageDate")
            Me.columnPatientStageDueDate = MyBase.Columns("PatientStageDueDate")
            Me.columnOutcomeID = MyBase.Columns("OutcomeID")
            Me.columnPatientStageNote = MyBase.Columns("PatientStageNote")
        End Sub
        
        Public Sub InitClass()
            ' Public, but meant to run once per table on an empty column set; a second call fails
            ' on the duplicate column names. The primary key is assigned only after all seven
            ' columns are added.
            Me.columnPatientStageID = New System.Data.DataColumn("PatientStageID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnPatientStageID.AllowDBNull = false
            Me.columnPatientStageID.Caption = "Patient Stage ID"
            Me.columnPatientStageID.Unique = true
            Me.columnPatientStageID.AutoIncrement = true
            ' Seed and step of -1 make new IDs count down from -1: -1, -2, -3 and so on. Loaded
            ' rows with positive IDs do not shift this sequence, so new IDs stay below zero.
            Me.columnPatientStageID.AutoIncrementSeed = -1
            Me.columnPatientStageID.AutoIncrementStep = -1
            ' String metadata attached to the column. Nothing in this class reads these entries,
            ' but they are written out with the schema when it is saved as XSD.
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnPatientStageID.ExtendedProperties.Add("AutoNumber","true")
            Me.columnPatientStageID.ExtendedProperties.Add("IsKey","true")
            Me.columnPatientStageID.ExtendedProperties.Add("ReadOnly","false")
            Me.columnPatientStageID.ExtendedProperties.Add("DeklaritType","int")
            Me.columnPatientStageID.ExtendedProperties.Add("Description","Patient Stage ID")
            Me.columnPatientStageID.ExtendedProperties.Add("Length","12")
            Me.columnPatientStageID.ExtendedProperties.Add("Decimals","0")
            Me.columnPatientStageID.ExtendedProperties.Add("IsDomainAttribute","true")
            Me.columnPatientStageID.ExtendedProperties.Add("DomainType","AutoNumberType")
            Me.columnPatientStageID.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnPatientStageID.ExtendedProperties.Add("IsInReader","true")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnPatientStageID.ExtendedProperties.Add("Deklarit.InternalName","PatientStageID")
            Me.Columns.Add(Me.columnPatientStageID)
            Me.columnPatientID = New System.Data.DataColumn("PatientID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnPatientID.AllowDBNull = false
            Me.columnPatientID.Caption = "Patient ID"
            ' A DBNull default with AllowDBNull False means a new row starts with no value here
            ' and must be given one before it is added. The same pairing applies to every non-key
            ' column below.
            Me.columnPatientID.DefaultValue = System.Convert.DBNull
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnPatientID.ExtendedProperties.Add("IsKey","false")
            Me.columnPatientID.ExtendedProperties.Add("ReadOnly","false")
            Me.columnPatientID.ExtendedProperties.Add("DeklaritType","int")
            Me.columnPatientID.ExtendedProperties.Add("Description","Patient ID")
            Me.columnPatientID.ExtendedProperties.Add("Length","12")
            Me.columnPatientID.ExtendedProperties.Add("Decimals","0")
            Me.columnPatientID.ExtendedProperties.Add("IsDomainAttribute","true")
            Me.columnPatientID.ExtendedProperties.Add("DomainType","AutoNumberType")
            Me.columnPatientID.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnPatientID.ExtendedProperties.Add("IsInReader","true")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.InternalName","PatientID")
            Me.Columns.Add(Me.columnPatientID)
            Me.columnStageID = New System.Data.DataColumn("StageID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnStageID.AllowDBNull = false
            Me.columnStageID.Caption = "Stage ID"
            Me.columnStageID.DefaultValue = System.Convert.DBNull
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnStageID.ExtendedProperties.Add("IsKey","false")
            Me.columnStageID.ExtendedProperties.Add("ReadOnly","false")
            Me.columnStageID.ExtendedProperties.Add("DeklaritType","int")
            Me.columnStageID.ExtendedProperties.Add("Description","Stage ID")
            Me.columnStageID.ExtendedProperties.Add("Length","12")
            Me.columnStageID.ExtendedProperties.Add("Decimals","0")
            Me.columnStageID.ExtendedProperties.Add("IsDomainAttribute","true")
            Me.columnStageID.ExtendedProperties.Add("DomainType","AutoNumberType")
            Me.columnStageID.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnStageID.ExtendedProperties.Add("IsInReader","true")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnStageID.ExtendedProperties.Add("Deklarit.InternalName","StageID")
            Me.Columns.Add(Me.columnStageID)
            Me.columnPatientStageDate = New System.Data.DataColumn("PatientStageDate", GetType(System.DateTime), "", System.Data.MappingType.Element)
            Me.columnPatientStageDate.AllowDBNull = false
            Me.columnPatientStageDate.Caption = "Patient Stage Date"
            Me.columnPatientStageDate.DefaultValue = System.Convert.DBNull
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnPatientStageDate.ExtendedProperties.Add("IsKey","false")
            Me.columnPatientStageDate.ExtendedProperties.Add("ReadOnly","false")
            Me.columnPatientStageDate.ExtendedProperties.Add("DeklaritType","date")
            Me.columnPatientStageDate.ExtendedProperties.Add("Description","Patient Stage Date")
            Me.columnPatientStageDate.ExtendedProperties.Add("Length","8")
            Me.columnPatientStageDate.ExtendedProperties.Add("Decimals","0")
            Me.columnPatientStageDate.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnPatientStageDate.ExtendedProperties.Add("IsInReader","true")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnPatientStageDate.ExtendedProperties.Add("Deklarit.InternalName","PatientStageDate")
            Me.Columns.Add(Me.columnPatientStageDate)
            Me.columnPatientStageDueDate = New System.Data.DataColumn("PatientStageDueDate", GetType(System.DateTime), "", System.Data.MappingType.Element)
            Me.columnPatientStageDueDate.AllowDBNull = false
            Me.columnPatientStageDueDate.Caption = "Patient Stage Due Date"
            Me.columnPatientStageDueDate.DefaultValue = System.Convert.DBNull
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("IsKey","false")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("ReadOnly","false")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("DeklaritType","date")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Description","Patient Stage Due Date")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Length","8")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Decimals","0")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("IsInReader","true")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnPatientStageDueDate.ExtendedProperties.Add("Deklarit.InternalName","PatientStageDueDate")
            Me.Columns.Add(Me.columnPatientStageDueDate)
            Me.columnOutcomeID = New System.Data.DataColumn("OutcomeID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnOutcomeID.AllowDBNull = false
            Me.columnOutcomeID.Caption = "Outcome ID"
            Me.columnOutcomeID.DefaultValue = System.Convert.DBNull
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnOutcomeID.ExtendedProperties.Add("IsKey","false")
            Me.columnOutcomeID.ExtendedProperties.Add("ReadOnly","false")
            Me.columnOutcomeID.ExtendedProperties.Add("DeklaritType","int")
            Me.columnOutcomeID.ExtendedProperties.Add("Description","Outcome ID")
            Me.columnOutcomeID.ExtendedProperties.Add("Length","12")
            Me.columnOutcomeID.ExtendedProperties.Add("Decimals","0")
            Me.columnOutcomeID.ExtendedProperties.Add("IsDomainAttribute","true")
            Me.columnOutcomeID.ExtendedProperties.Add("DomainType","AutoNumberType")
            Me.columnOutcomeID.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnOutcomeID.ExtendedProperties.Add("IsInReader","true")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnOutcomeID.ExtendedProperties.Add("Deklarit.InternalName","OutcomeID")
            Me.Columns.Add(Me.columnOutcomeID)
            Me.columnPatientStageNote = New System.Data.DataColumn("PatientStageNote", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnPatientStageNote.AllowDBNull = false
            Me.columnPatientStageNote.Caption = "Patient Stage Note"
            Me.columnPatientStageNote.DefaultValue = System.Convert.DBNull
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.IsDescription","false")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.IsVisibleOnForm","true")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith","true")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.WinGridFormat","")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.WinInputMask","")
            Me.columnPatientStageNote.ExtendedProperties.Add("IsKey","false")
            Me.columnPatientStageNote.ExtendedProperties.Add("ReadOnly","false")
            Me.columnPatientStageNote.ExtendedProperties.Add("DeklaritType","svchar")
            Me.columnPatientStageNote.ExtendedProperties.Add("Description","Patient Stage Note")
            ' This length is metadata only. MaxLength is never set, so the table itself does not
            ' cap the note's length.
            Me.columnPatientStageNote.ExtendedProperties.Add("Length","500")
            Me.columnPatientStageNote.ExtendedProperties.Add("Decimals","0")
            Me.columnPatientStageNote.ExtendedProperties.Add("AllowDBNulls","false")
            Me.columnPatientStageNote.ExtendedProperties.Add("IsInReader","true")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.Casing","default")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.IsPassword","false")
            Me.columnPatientStageNote.ExtendedProperties.Add("Deklarit.InternalName","PatientStageNote")
            Me.Columns.Add(Me.columnPatientStageNote)
            ' FindByPatientStageID and Rows.Find rely on this primary key.
            Me.PrimaryKey = New System.Data.DataColumn() {Me.columnPatientStageID}
            ' Table-level string metadata, written out with the schema in the same way as the
            ' column entries.
            Me.ExtendedProperties.Add("ParentLvl","")
            Me.ExtendedProperties.Add("LevelName","ptPatientStage")
            Me.ExtendedProperties.Add("Description","ptPatientStage")
            Me.ExtendedProperties.Add("msprop:AllowInsert","true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate","true")
            Me.ExtendedProperties.Add("msprop:AllowDelete","true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString","")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid","True")
        End Sub
        
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            ' The base call raises the untyped RowChanged event first. The typed event follows
            ' with the row cast to ptPatientStageRow and the same action. With no handlers
            ' attached, RaiseEvent does nothing.
            MyBase.OnRowChanged(e)
            RaiseEvent ptPatientStageRowChanged(Me, New ptPatientStageRowChangeEvent(CType(e.Row,ptPatientStageRow), e.Action))
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            ' This follows the same order as OnRowChanged. A handler of either event that throws
            ' cancels the pending change.
            MyBase.OnRowChanging(e)
            RaiseEvent ptPatientStageRowChanging(Me, New ptPatientStageRowChangeEvent(CType(e.Row,ptPatientStageRow), e.Action))
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            ' Raised after the delete has been applied. The row is then in the Deleted state, so
            ' reading its current values through the typed properties fails.
            MyBase.OnRowDeleted(e)
            RaiseEvent ptPatientStageRowDeleted(Me, New ptPatientStageRowChangeEvent(CType(e.Row,ptPatientStageRow), e.Action))
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            ' Raised before the delete is applied, while the row's values can still be read.
            MyBase.OnRowDeleting(e)
            RaiseEvent ptPatientStageRowDeleting(Me, New ptPatientStageRowChangeEvent(CType(e.Row,ptPatientStageRow), e.Action))
        End Sub
        
    End Class
    
    Public Class ptPatientStageRow
        Inherits System.Data.DataRow
        
        Private tableptPatientStage As ptPatientStageDataTable
        
        ''' <summary>
        ''' Friend, so rows are created only through the table's builder. The owning table is cached
        ''' as its typed class so the properties can reach its column fields.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableptPatientStage = CType(Me.Table,ptPatientStageDataTable)
        End Sub
        
        Public Property PatientStageID() As Long
            Get
                ' This getter has no DBNull guard. The column is auto-incremented and non-null, so
                ' a DBNull value here would surface as a plain InvalidCastException.
                Return CType(Me(Me.tableptPatientStage.PatientStageIDColumn),Long)
            End Get
            Set
                Me(Me.tableptPatientStage.PatientStageIDColumn) = value
            End Set
        End Property
        
        Public Function IsPatientStageIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.PatientStageIDColumn)
        End Function
        
        Public Property PatientID() As Long
            Get
                ' Casting DBNull to Long raises InvalidCastException, which is rethrown as
                ' StrongTypingException naming the column. On a fresh row whose value is not yet
                ' set, call IsPatientIDNull first. The other getters below follow the same
                ' pattern.
                Try 
                    Return CType(Me(Me.tableptPatientStage.PatientIDColumn),Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value PatientID because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableptPatientStage.PatientIDColumn) = value
            End Set
        End Property
        
        Public Function IsPatientIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.PatientIDColumn)
        End Function
        
        Public Sub SetPatientIDNull()
            ' Writes DBNull. Because the column disallows nulls, a row holding this value is
            ' rejected when added to the table. The other Set…Null methods behave the same way.
            Me(Me.tableptPatientStage.PatientIDColumn) = System.Convert.DBNull
        End Sub
        
        Public Property StageID() As Long
            Get
                Try 
                    Return CType(Me(Me.tableptPatientStage.StageIDColumn),Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value StageID because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableptPatientStage.StageIDColumn) = value
            End Set
        End Property
        
        Public Function IsStageIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.StageIDColumn)
        End Function
        
        Public Sub SetStageIDNull()
            Me(Me.tableptPatientStage.StageIDColumn) = System.Convert.DBNull
        End Sub
        
        Public Property PatientStageDate() As Date
            Get
                Try 
                    ' The date getter follows the same pattern: DBNull cannot be cast to Date, so
                    ' the InvalidCastException becomes a StrongTypingException.
                    Return CType(Me(Me.tableptPatientStage.PatientStageDateColumn),Date)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value PatientStageDate because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableptPatientStage.PatientStageDateColumn) = value
            End Set
        End Property
        
        Public Function IsPatientStageDateNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.PatientStageDateColumn)
        End Function
        
        Public Sub SetPatientStageDateNull()
            Me(Me.tableptPatientStage.PatientStageDateColumn) = System.Convert.DBNull
        End Sub
        
        Public Property PatientStageDueDate() As Date
            Get
                Try 
                    Return CType(Me(Me.tableptPatientStage.PatientStageDueDateColumn),Date)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value PatientStageDueDate because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableptPatientStage.PatientStageDueDateColumn) = value
            End Set
        End Property
        
        Public Function IsPatientStageDueDateNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.PatientStageDueDateColumn)
        End Function
        
        Public Sub SetPatientStageDueDateNull()
            Me(Me.tableptPatientStage.PatientStageDueDateColumn) = System.Convert.DBNull
        End Sub
        
        Public Property OutcomeID() As Long
            Get
                Try 
                    Return CType(Me(Me.tableptPatientStage.OutcomeIDColumn),Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value OutcomeID because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableptPatientStage.OutcomeIDColumn) = value
            End Set
        End Property
        
        Public Function IsOutcomeIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.OutcomeIDColumn)
        End Function
        
        Public Sub SetOutcomeIDNull()
            Me(Me.tableptPatientStage.OutcomeIDColumn) = System.Convert.DBNull
        End Sub
        
        Public Property PatientStageNote() As String
            Get
                Try 
                    ' Casting DBNull to String also raises InvalidCastException, so the note needs
                    ' the same guard as the numeric columns.
                    Return CType(Me(Me.tableptPatientStage.PatientStageNoteColumn),String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value PatientStageNote because it is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableptPatientStage.PatientStageNoteColumn) = value
            End Set
        End Property
        
        Public Function IsPatientStageNoteNull() As Boolean
            Return Me.IsNull(Me.tableptPatientStage.PatientStageNoteColumn)
        End Function
        
        Public Sub SetPatientStageNoteNull()
            Me(Me.tableptPatientStage.PatientStageNoteColumn) = System.Convert.DBNull
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds the row and the DataRowAction taken from the base event. Row is the same object held
    ''' in the table, not a copy, and neither value changes after construction.
    ''' </summary>
    Public Class ptPatientStageRowChangeEvent
        Inherits System.EventArgs
        
        Private eventRow As ptPatientStageRow
        
        Private eventAction As System.Data.DataRowAction
        
        Public Sub New(ByVal row As ptPatientStageRow, ByVal action As System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As ptPatientStageRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The signature shared by all four typed table events. Sender is the table that raised the
    ''' event.
    ''' </summary>
    Public Delegate Sub ptPatientStageRowChangeEventHandler(ByVal sender As Object, ByVal e As ptPatientStageRowChangeEvent)
End Class
