' Defines a typed ADO.NET DataSet holding one table, xAttachment, with four columns (two Int64
' IDs, an Int16 ID and a file name of up to 250 characters), plus its typed row, event-argument
' and delegate types. Construction runs InitClass inside BeginInit/EndInit, which builds the table
' through InitClassBase and attaches string metadata as extended properties. The dataset caches
' its table in a field, and the table caches its columns in fields. Cloning, XML reading and table
' removal therefore re-run InitVars, which looks those objects up again by name. Typed row
' accessors read through the cached columns, so they depend on those fields being current.
#Region "Imports directives"
Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema
Imports System.ComponentModel
Imports System.Collections
#End Region

''' <summary>
''' Serializable so the dataset can pass through runtime serialization; the protected constructor
''' taking SerializationInfo is the matching entry point.
''' </summary>
<Serializable()> _
Public Class vwAttachmentDataSet
    Inherits DataSet


    ''' <summary>
    ''' Cached reference to the typed table. InitClassBase sets it and InitVars re-reads it by name,
    ''' so it becomes Nothing once no table named xAttachment is in Tables.
    ''' </summary>
    Private tablexAttachment As xAttachmentDataTable


    ''' <summary>
    ''' Content visibility tells the designer to serialize the table's contents rather than the
    ''' reference. The property returns the cached field, not a lookup, so it reflects Tables only
    ''' after InitVars has run.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xAttachment() As xAttachmentDataTable
        Get
            Return Me.tablexAttachment
        End Get
    End Property

    
    ''' <summary>
    ''' InitClass runs inside the BeginInit/EndInit block. One handler instance is then shared by
    ''' both collections and is attached only after InitClass has added the table.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()

        Dim schemaChangedHandler As CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()

    End Sub


    ''' <summary>
    ''' Defaults to IncludeSchema. The reading paths below branch on the mode found in the incoming
    ''' data, not on this field.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal Value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to add the Hidden designer attribute. It returns the base collection
    ''' unchanged, so removing a table here still raises CollectionChanged and thus SchemaChanged.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    ''' <summary>
    ''' Same as Tables: hidden from the designer, and it returns the same base collection.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Shadowed to declare True as the designer default; get and set pass straight through to the
    ''' base property.
    ''' </summary>
    <DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EnforceConstraints = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the name, namespace, table and extended properties inside BeginInit/EndInit.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        ' InitClass uses Add for the table and for each extended property, and Add throws on a
        ' duplicate table name or key. This therefore expects an instance that has none of them
        ' yet.
        Me.InitClass()
        Me.EndInit()
    End Sub


    Public Overrides Function Clone() As System.Data.DataSet
        Dim cln As vwAttachmentDataSet = CType(MyBase.Clone, vwAttachmentDataSet)

        ' InitVars re-reads "xAttachment" from the clone, so the typed property and the table's
        ' column fields match the clone's own Tables collection.
        cln.InitVars()

        Return cln
    End Function

    ''' <summary>
    ''' Returning False here, in ShouldSerializeRelations and in ShouldSerializexAttachment keeps
    ''' the designer from writing these members into generated code; construction rebuilds them
    ''' through InitClass.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Follows the ShouldSerialize&lt;Property&gt; naming that ComponentModel finds by reflection,
    ''' which is why it can be Private.
    ''' </summary>
    Private Function ShouldSerializexAttachment() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Called when the dataset is read through IXmlSerializable. In the schema-included case the
    ''' XML is first loaded into an untyped DataSet so its tables can be inspected.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears the current schema and data, so the typed table is rebuilt from the
            ' incoming schema rather than layered onto the one InitClass built.
            Me.Reset()
            Dim ds As New DataSet
            ds.ReadXml(reader)
            ' The copy constructor brings over only table-level settings and no columns; the
            ' columns and rows arrive later through Merge. If the XML has no xAttachment table,
            ' none is added and InitVars leaves the typed property Nothing.
            If (Not (ds.Tables("xAttachment")) Is Nothing) Then Tables.Add(New xAttachmentDataTable(ds.Tables("xAttachment")))


            ' Copies the incoming dataset-level settings onto this instance before merging.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' With preserveChanges False and MissingSchemaAction.Add, columns present only in the
            ' XML are added to this dataset's tables. This is how the typed table gets its
            ' columns, together with the incoming rows.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Re-binds the table field and, through the table's InitVars, its column fields to the
            ' columns Merge just created.
            Me.InitVars()
        Else
            ' With the schema excluded, rows are read into the existing schema. Existing extended
            ' properties are kept, since the XML carries none.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Serializes the schema to an in-memory stream and parses it back into an XmlSchema object.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As XmlSchema
        Dim stream As New System.IO.MemoryStream
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' Writing leaves the position at the end of the stream. Without the rewind, the reader
        ' would start there and find nothing.
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function


    ''' <summary>
    ''' Shorthand for the overload below that also re-binds the table's column fields.
    ''' </summary>
    Friend Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' With initTable False only the dataset's table field is refreshed, and the column fields
    ''' inside the table are left as they are. A missing "xAttachment" table yields Nothing, and the
    ''' Nothing check then skips the table step.
    ''' </summary>
    Friend Sub InitVars(ByVal initTable As Boolean)
        Me.tablexAttachment = CType(Me.Tables("xAttachment"), xAttachmentDataTable)
        If (initTable = True) Then
            If (Not (Me.tablexAttachment) Is Nothing) Then Me.tablexAttachment.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to removals: after a table or relation is removed, the cached table field is
    ''' re-read so it cannot keep pointing at a table no longer in Tables. Adds and refreshes leave
    ''' the cached field unchanged.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Adds this dataset's full schema to the given set. It returns a complex type whose only
    ''' content is a wildcard element limited to the dataset's namespace, and it builds a throwaway
    ''' instance just to supply that schema and namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As New vwAttachmentDataSet()
        Dim type As New XmlSchemaComplexType()
        Dim sequence As New XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As New XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function

    ''' <summary>
    ''' Deserialization constructor. Passing False as the third argument tells the base not to build
    ''' the schema itself, which leaves that to the branches below.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, False)

        ' For binary payloads the base constructor restores the tables. Only the cached field is
        ' re-bound, without the table's InitVars, and the handlers are attached before the early
        ' return.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML path stores the schema as a string under "XmlSchema"; GetValue throws if that
        ' entry is missing.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        ' Same rebuild as ReadXmlSerializable, except that ReadXmlSchema loads only the schema, so
        ' Merge supplies columns but no rows.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("xAttachment")) Is Nothing) Then Me.Tables.Add(New xAttachmentDataTable(ds.Tables("xAttachment")))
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
        ' Rows are loaded only now, after the schema is in place, from the serialization info.
        Me.GetSerializationData(info, context)

        ' The handlers are attached last, so the schema building above never runs SchemaChanged.
        Dim schemaChangedHandler As CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler

    End Sub


    ''' <summary>
    ''' InitializeDerivedDataSet calls this too, so instances built that way carry these
    ''' dataset-level properties.
    ''' </summary>
    Private Sub InitClass()
        ' Builds the name, namespace and table first, then adds string metadata entries. Each Add
        ' throws on an existing key, so this runs once per instance.
        Me.InitClassBase()
        ExtendedProperties.Add("DataAdapterName", "vwAttachmentDataAdapter")
        ExtendedProperties.Add("BigImage", " ")
        ExtendedProperties.Add("SmallImage", " ")
        ExtendedProperties.Add("Image", " ")
        ExtendedProperties.Add("Deklarit.PermissionBaseId", "2048")
        ExtendedProperties.Add("DataSetName", "vwAttachmentDataSet")
        ExtendedProperties.Add("DataAdapterInterfaceName", "IvwAttachmentDataAdapter")
        ExtendedProperties.Add("ObjectName", "vwAttachment")
        ExtendedProperties.Add("ObjectDescription", "vwAttachment")
        ExtendedProperties.Add("ObjectType", "DataProvider")
        ExtendedProperties.Add("ObjectPath", "\DataProviders")
        ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
        ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        ExtendedProperties.Add("CachePriority", "Medium")
        ExtendedProperties.Add("DefaultBusinessComponent", "xAttachment")
        ExtendedProperties.Add("Deklarit.GroupByAttributes", "")
        ExtendedProperties.Add("Deklarit.GenerateCRUDForDP", "false")
        ExtendedProperties.Add("Deklarit.ExtendedView", "false")
        ExtendedProperties.Add("Deklarit.ShowGroupByDP", "True")
        ExtendedProperties.Add("Deklarit.UseSuggestInFK", "False")
        ExtendedProperties.Add("Deklarit.BCForNewOption", "")
        ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")
        ExtendedProperties.Add("Deklarit.LowCardinality", "False")

    End Sub


    Private Sub InitClassBase()
        ' GetTypedDataSetSchema and GetTypedTableSchema read this name and namespace from a fresh
        ' instance.
        Me.DataSetName = "vwAttachmentDataSet"
        Me.Namespace = "http://www.tempuri.org/vwAttachment"

        ' The parameterless table constructor builds the four columns. Adding the table to Tables
        ' makes it reachable under the name "xAttachment" that InitVars looks up.
        Me.tablexAttachment = New xAttachmentDataTable()
        Me.Tables.Add(Me.tablexAttachment)
    End Sub

    ''' <summary>
    ''' Typed table that caches its four columns in fields, builds its rows as xAttachmentRow and
    ''' re-raises row events with typed arguments. Implementing IEnumerable lets For Each walk its
    ''' rows.
    ''' </summary>
    <Serializable()> _
    Public Class xAttachmentDataTable
        Inherits DataTable
        Implements IEnumerable


        ''' <summary>
        ''' Set either by InitClass, which creates the columns, or by InitVars, which finds existing
        ''' ones by name. Row accessors read through these fields.
        ''' </summary>
        Private columnAttachmentID As DataColumn
        Private columnForeignID As DataColumn
        Private columnAttachmentTypeID As DataColumn
        Private columnAttachmentFileName As DataColumn

        ''' <summary>
        ''' Builds the table with its full column set inside a BeginInit/EndInit block.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "xAttachment"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an untyped table but creates no columns; callers fill
        ''' the columns afterwards by merging. The source must belong to a DataSet, because
        ''' table.DataSet is dereferenced. Case sensitivity, locale and namespace are copied only
        ''' when they differ from the source's dataset, so values the source merely inherited stay
        ''' inherited here too.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)

            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then Me.CaseSensitive = table.CaseSensitive
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then Me.Locale = table.Locale
            If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Browsable(False) hides this from property grids. The value equals Rows.Count.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at the given index. An index outside 0 to Count-1 makes Rows throw.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As xAttachmentRow
            Get
                Return CType(Me.Rows(index), xAttachmentRow)
            End Get
        End Property

        ''' <summary>
        ''' Typed counterparts of the base row events. The On... overrides below raise them after
        ''' the base events.
        ''' </summary>
        Public Event xAttachmentRowChanged As xAttachmentRowChangeEventHandler

        Public Event xAttachmentRowChanging As xAttachmentRowChangeEventHandler

        Public Event xAttachmentRowDeleted As xAttachmentRowChangeEventHandler

        Public Event xAttachmentRowDeleting As xAttachmentRowChangeEventHandler

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' Re-binds the clone's column fields by name, so they refer to the clone's columns and not
        ''' this table's.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As xAttachmentDataTable = CType(MyBase.Clone, xAttachmentDataTable)
            cln.InitVars()
            Return cln
        End Function


        ''' <summary>
        ''' Rows.Add throws if the row belongs to another table or has already been added.
        ''' </summary>
        Public Sub AddxAttachmentRow(ByVal row As xAttachmentRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The cast succeeds because NewRowFromBuilder makes NewRow return an xAttachmentRow. The
        ''' row stays detached until it is added, and all four fields start as DBNull through the
        ''' column defaults.
        ''' </summary>
        Public Function NewxAttachmentRow() As xAttachmentRow
            Dim rowxAttachmentRow As xAttachmentRow = CType(Me.NewRow, xAttachmentRow)
            Return rowxAttachmentRow
        End Function

        ''' <summary>
        ''' Called by the base NewRow. GetRowType below reports the same type to the base class.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New xAttachmentRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xAttachmentRow)
        End Function

        ''' <summary>
        ''' Rows.Remove takes the row out of the table completely rather than marking it Deleted, so
        ''' no pending change is left behind.
        ''' </summary>
        Public Sub RemovexAttachmentRow(ByVal row As xAttachmentRow)
            Me.Rows.Remove(row)
        End Sub


        ''' <summary>
        ''' Describes this table in serialized form. The sequence holds any number of lax elements
        ''' from the XML Schema namespace, followed by exactly one lax element from the diffgram
        ''' namespace.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
            Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
            Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            Dim ds As vwAttachmentDataSet = New vwAttachmentDataSet()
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
            ' Two fixed attributes name the dataset namespace and the typed table type.
            Dim attribute1 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "xAttachmentDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function


        ''' <summary>
        ''' The base constructor restores the columns and rows; InitVars then points the column
        ''' fields at the restored columns.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property AttachmentIDColumn() As DataColumn
            Get
                Return Me.columnAttachmentID
            End Get
        End Property

        Public ReadOnly Property ForeignIDColumn() As DataColumn
            Get
                Return Me.columnForeignID
            End Get
        End Property

        Public ReadOnly Property AttachmentTypeIDColumn() As DataColumn
            Get
                Return Me.columnAttachmentTypeID
            End Get
        End Property

        Public ReadOnly Property AttachmentFileNameColumn() As DataColumn
            Get
                Return Me.columnAttachmentFileName
            End Get
        End Property


        ''' <summary>
        ''' Values are stored in ItemArray order, which must match the order in which InitClass adds
        ''' the columns: ID, foreign ID, type ID, file name. For example, AddxAttachmentRow(7, 3, 2,
        ''' "scan.pdf") yields a row with AttachmentID 7 and AttachmentFileName "scan.pdf". A file
        ''' name longer than the 250-character MaxLength makes the assignment throw.
        ''' </summary>
        Public Function AddxAttachmentRow(ByVal attachmentID As Long, ByVal foreignID As Short, ByVal attachmentTypeID As Long, ByVal attachmentFileName As String) As xAttachmentRow
            Dim rowxAttachmentRow As xAttachmentRow = CType(Me.NewRow, xAttachmentRow)
            rowxAttachmentRow.ItemArray = New Object() {attachmentID, foreignID, attachmentTypeID, attachmentFileName}
            Me.Rows.Add(rowxAttachmentRow)
            Return rowxAttachmentRow
        End Function

        ''' <summary>
        ''' Looks the columns up by name. A missing column leaves its field Nothing, and the
        ''' matching row accessor then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnAttachmentID = MyBase.Columns("AttachmentID")
            Me.columnForeignID = MyBase.Columns("ForeignID")
            Me.columnAttachmentTypeID = MyBase.Columns("AttachmentTypeID")
            Me.columnAttachmentFileName = MyBase.Columns("AttachmentFileName")
        End Sub

        Public Sub InitClass()
            ' The order of the Columns.Add calls here defines the ItemArray order. DefaultValue
            ' DBNull means a new row has no value in this column until one is set.
            Me.columnAttachmentID = New DataColumn("AttachmentID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnAttachmentID.Caption = ""
            Me.columnAttachmentID.DefaultValue = System.Convert.DBNull
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            ' AutoNumber, IsKey, ReadOnly and AllowDBNulls are stored as plain strings in
            ' ExtendedProperties. The DataColumn's own ReadOnly, AllowDBNull, Unique and
            ' AutoIncrement stay at their defaults, so the table itself does not apply them.
            Me.columnAttachmentID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("IsKey", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnAttachmentID.ExtendedProperties.Add("Description", "")
            Me.columnAttachmentID.ExtendedProperties.Add("Length", "12")
            Me.columnAttachmentID.ExtendedProperties.Add("Decimals", "0")
            Me.columnAttachmentID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnAttachmentID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnAttachmentID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.InternalName", "AttachmentID")

            MyBase.Columns.Add(Me.columnAttachmentID)
            ' ForeignID is Int16, so its values range from -32768 to 32767, unlike the two Int64
            ' ID columns.
            Me.columnForeignID = New DataColumn("ForeignID", GetType(System.Int16), "", System.Data.MappingType.Element)
            Me.columnForeignID.Caption = ""
            Me.columnForeignID.DefaultValue = System.Convert.DBNull
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnForeignID.ExtendedProperties.Add("IsKey", "false")
            Me.columnForeignID.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnForeignID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnForeignID.ExtendedProperties.Add("Description", "")
            Me.columnForeignID.ExtendedProperties.Add("Length", "4")
            Me.columnForeignID.ExtendedProperties.Add("Decimals", "0")
            Me.columnForeignID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnForeignID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.InternalName", "ForeignID")

            MyBase.Columns.Add(Me.columnForeignID)
            Me.columnAttachmentTypeID = New DataColumn("AttachmentTypeID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnAttachmentTypeID.Caption = "Attachment Type ID"
            Me.columnAttachmentTypeID.DefaultValue = System.Convert.DBNull
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("IsKey", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Description", "Attachment Type ID")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Length", "12")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Decimals", "0")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.InternalName", "AttachmentTypeID")

            MyBase.Columns.Add(Me.columnAttachmentTypeID)
            Me.columnAttachmentFileName = New DataColumn("AttachmentFileName", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnAttachmentFileName.Caption = "Attachment File Name"
            ' DataColumn enforces MaxLength on string values, matching the 250 recorded under
            ' Length below.
            Me.columnAttachmentFileName.MaxLength = 250
            Me.columnAttachmentFileName.DefaultValue = System.Convert.DBNull
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("IsKey", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Description", "Attachment File Name")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Length", "250")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Decimals", "0")
            Me.columnAttachmentFileName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.InternalName", "AttachmentFileName")

            MyBase.Columns.Add(Me.columnAttachmentFileName)
            ' Table-level metadata. OrderAttributes names AttachmentID, but the table itself
            ' applies no sort.
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "vwAttachment")
            Me.ExtendedProperties.Add("Description", "xAttachment")
            Me.ExtendedProperties.Add("HasOrder", "true")
            Me.ExtendedProperties.Add("OrderAttributes", "AttachmentID")
            Me.ExtendedProperties.Add("Deklarit.NumberOfRows", "0")
        End Sub

        ''' <summary>
        ''' The base handler runs first, and the typed event fires only when it has subscribers;
        ''' xAttachmentRowChangedEvent is the backing field the language creates for the event. The
        ''' cast holds because NewRowFromBuilder builds this table's rows as xAttachmentRow.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.xAttachmentRowChangedEvent) Is Nothing) Then
                RaiseEvent xAttachmentRowChanged(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for Changing: handlers run before the change is committed.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.xAttachmentRowChangingEvent) Is Nothing) Then
                RaiseEvent xAttachmentRowChanging(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for Deleted. By this point the row is in the Deleted state, so the typed
        ''' getters, which read current values, throw.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.xAttachmentRowDeletedEvent) Is Nothing) Then
                RaiseEvent xAttachmentRowDeleted(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for Deleting: the row's values are still readable here.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.xAttachmentRowDeletingEvent) Is Nothing) Then
                RaiseEvent xAttachmentRowDeleting(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
            End If
        End Sub
    End Class

    '<summary>
    'Represents strongly named DataRow class.
    '</summary>
    Public Class xAttachmentRow
        Inherits DataRow

        ''' <summary>
        ''' The owning table, cast once at construction so the accessors can use its typed column
        ''' properties.
        ''' </summary>
        Private tablexAttachment As xAttachmentDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tablexAttachment = CType(Me.Table, xAttachmentDataTable)
        End Sub

        Public Property AttachmentID() As Long
            Get
                ' A DBNull value fails the cast to Long with InvalidCastException, which is
                ' rewrapped as StrongTypingException. Call IsAttachmentIDNull first on a row that
                ' may be unset, such as one fresh from NewxAttachmentRow.
                Try
                    Return CType(Me(Me.tablexAttachment.AttachmentIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value AttachmentID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Long)
                ' Setting a value raises the table's Changing and Changed events.
                Me(Me.tablexAttachment.AttachmentIDColumn) = Value
            End Set
        End Property

        Public Function IsAttachmentIDNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.AttachmentIDColumn)
        End Function

        Public Sub SetAttachmentIDNull()
            ' Stores DBNull; the DataColumn accepts it because its AllowDBNull was never changed.
            Me(Me.tablexAttachment.AttachmentIDColumn) = System.Convert.DBNull
        End Sub

        Public Property ForeignID() As Short
            Get
                Try
                    ' Same DBNull-to-StrongTypingException pattern as AttachmentID; the cast to
                    ' Short also fails on DBNull.
                    Return CType(Me(Me.tablexAttachment.ForeignIDColumn), Short)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value ForeignID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Short)
                Me(Me.tablexAttachment.ForeignIDColumn) = Value
            End Set
        End Property

        Public Function IsForeignIDNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.ForeignIDColumn)
        End Function

        Public Sub SetForeignIDNull()
            Me(Me.tablexAttachment.ForeignIDColumn) = System.Convert.DBNull
        End Sub

        Public Property AttachmentTypeID() As Long
            Get
                Try
                    ' Same pattern as AttachmentID for the type ID.
                    Return CType(Me(Me.tablexAttachment.AttachmentTypeIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value AttachmentTypeID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Long)
                Me(Me.tablexAttachment.AttachmentTypeIDColumn) = Value
            End Set
        End Property

        Public Function IsAttachmentTypeIDNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.AttachmentTypeIDColumn)
        End Function

        Public Sub SetAttachmentTypeIDNull()
            Me(Me.tablexAttachment.AttachmentTypeIDColumn) = System.Convert.DBNull
        End Sub

        Public Property AttachmentFileName() As String
            Get
                Try
                    ' Casting DBNull to String also throws InvalidCastException. A null file name
                    ' is therefore reported as StrongTypingException rather than returned as
                    ' Nothing.
                    Return CType(Me(Me.tablexAttachment.AttachmentFileNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value AttachmentFileName because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.tablexAttachment.AttachmentFileNameColumn) = Value
            End Set
        End Property

        Public Function IsAttachmentFileNameNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.AttachmentFileNameColumn)
        End Function

        Public Sub SetAttachmentFileNameNull()
            Me(Me.tablexAttachment.AttachmentFileNameColumn) = System.Convert.DBNull
        End Sub

    End Class

    '<summary>
    'Row event argument class
    '</summary>

    Public Class xAttachmentRowChangeEvent
        Inherits EventArgs

        ''' <summary>
        ''' The row and action are fixed at construction. The table passes in e.Row and e.Action
        ''' from the base event.
        ''' </summary>
        Private eventRow As xAttachmentRow

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As xAttachmentRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As xAttachmentRow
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
    ''' Handler signature shared by the four typed row events on xAttachmentDataTable.
    ''' </summary>
    Public Delegate Sub xAttachmentRowChangeEventHandler(ByVal sender As Object, ByVal e As xAttachmentRowChangeEvent)

End Class
