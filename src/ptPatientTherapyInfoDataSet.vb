' Defines a typed DataSet that holds one table of patient therapy records, with the typed table,
' the typed row, the row-change event arguments and their delegate nested inside it. The public
' constructor runs InitClass; through InitClassBase this creates the table, and the table's own
' InitClass builds twenty-two columns, the primary key and string metadata. Clone, XML reading,
' deserialization and table removal can all replace the objects in the Tables and Columns
' collections. After each of them InitVars must run so that the cached table and column fields
' point at the objects actually in those collections. Typed rows exist only because the table
' overrides NewRowFromBuilder, and that override is what lets Item, NewptPatientTherapyInfoRow and
' the event wrappers cast DataRow to ptPatientTherapyInfoRow. Every row accessor reads and writes
' through the column fields the table caches, so those fields are the state all the nested classes
' share.
Imports System.Runtime.Serialization
Imports System.Xml


'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Serializable()> _
Public Class ptPatientTherapyInfoDataSet
    Inherits DataSet

    ''' <summary>
    ''' The cached typed table. InitClassBase sets it when the table is created, and InitVars
    ''' re-reads it by name from Tables. It becomes Nothing when no table named ptPatientTherapyInfo
    ''' is present, for example after the table is removed.
    ''' </summary>
    Private tableptPatientTherapyInfo As ptPatientTherapyInfoDataTable
    ''' <summary>
    ''' Backing store for the overridden SchemaSerializationMode property. It starts as
    ''' IncludeSchema, so unless a caller changes it, the base class treats this set as one whose
    ''' serialized form carries its schema.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
    ''' <summary>
    ''' Content visibility tells the designer's code serializer to persist what is inside the table
    ''' rather than the table reference. ShouldSerializeptPatientTherapyInfo returning False then
    ''' keeps that from actually being written.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ptPatientTherapyInfo() As ptPatientTherapyInfoDataTable
        Get
            ' Returns the cached field rather than looking the table up by name. If the table in
            ' Tables is replaced without a following InitVars call, this property still returns
            ' the old object.
            Return Me.tableptPatientTherapyInfo
        End Get
    End Property


    ''' <summary>
    ''' Builds a ready-to-use empty set: the schema comes from InitClass, and the collection
    ''' handlers are wired so that later removals rebind the cached fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the schema construction so that the table, columns and key
        ' created in InitClass are committed as a single initialization rather than one by one.
        Me.BeginInit()
        Me.InitClass()
        ' The handler is attached only after InitClass has added the table, so construction itself
        ' never passes through SchemaChanged. That method reacts only to removals in any case.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        ' The same handler watches Relations. The set defines no relations itself, but removing
        ' any relation added later also triggers a rebind of the cached fields.
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' Overridden so that the base class's serialization code reads this stored value. The setter
    ''' accepts any mode without validation, and the value is kept only in the private field.
    ''' </summary>
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base property only to attach the Hidden attribute, which stops the designer from
    ''' generating code for the collection. The getter returns the base collection unchanged.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as Tables: hidden from designer code generation, with the getter passing
    ''' straight through to the base Relations collection.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' The DefaultValue(true) attribute tells the designer that True is the default, so only a
    ''' False value would be persisted. Both accessors delegate to the base property and add no
    ''' behaviour of their own.
    ''' </summary>
    <System.ComponentModel.DefaultValue(true)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' Called by the DataSet base class to build the schema of a derived set. It creates the table
    ''' and the set-level extended properties that InitClass adds.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Uses the same BeginInit, InitClass, EndInit sequence as the public constructor. Unlike
        ' that constructor, it attaches no SchemaChanged handlers.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' Returns a schema-only copy whose typed field points at the copy's own table.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        ' The cast succeeds because the base Clone creates an instance of the runtime type, which
        ' here is ptPatientTherapyInfoDataSet, and copies the schema into it without rows.
        Dim cln As ptPatientTherapyInfoDataSet = CType(MyBase.Clone, ptPatientTherapyInfoDataSet)
        ' Rebinds the clone's table field and that table's column fields to the objects found in
        ' the clone's own collections, so accessors on the clone never reach into the original
        ' set.
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps designers and serializers from persisting the Tables collection. The
    ''' schema is rebuilt by InitClass every time an instance is constructed.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Same reasoning as ShouldSerializeTables, applied to the Relations collection.
    ''' </summary>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' A private ShouldSerialize method named after a property is found by reflection when
    ''' properties are serialized. Returning False stops the ptPatientTherapyInfo property from
    ''' being written even though it is marked Content-visible.
    ''' </summary>
    Private Function ShouldSerializeptPatientTherapyInfo() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Called by the base class when the set is read as XML through its serialization interface. It
    ''' rebuilds the schema from the XML when the XML carries one, and otherwise fills the built-in
    ''' schema.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        ' DetermineSchemaSerializationMode inspects the reader's current element to decide whether
        ' the incoming XML was written with an inline schema.
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            ' Reset empties the tables and relations first. Without it, the Add below would meet
            ' the built-in table of the same name and the set would end up with conflicting
            ' definitions.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ' An untyped set reads both the schema and the data, so the column list is taken from
            ' the XML rather than from InitClass.
            ds.ReadXml(reader)
            ' When the XML has no table of this name, nothing is added. The later InitVars call
            ' then leaves the typed field Nothing.
            If (Not (ds.Tables("ptPatientTherapyInfo")) Is Nothing) Then
                ' The copy constructor transfers only table-level settings such as prefix,
                ' capacity and display expression. Its columns and rows are added by the Merge
                ' call below.
                Me.Tables.Add(New ptPatientTherapyInfoDataTable(ds.Tables("ptPatientTherapyInfo")))
            End If
            ' The set-level settings are copied before the merge, so that the merge runs under the
            ' name, namespace, locale and case rules that the XML declared.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with preserveChanges False and MissingSchemaAction.Add first adds the columns
            ' the typed table lacks, then copies the rows. Rows keep the states they had in the
            ' untyped set.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Rebinds the typed table and column fields now that Merge has created the column
            ' objects. Before this call, the column fields on the new table are Nothing.
            Me.InitVars()
        Else
            ' In this branch the XML is read straight into the built-in schema. The set-level
            ' extended properties added by InitClass are kept.
            Me.ReadXml(reader)
            ' ReadXml changes the contents of the collections, so the cached fields are rebound
            ' just as in the schema-carrying branch.
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Produces this set's XML schema as an XmlSchema object by writing it to memory and parsing it
    ''' back.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        ' Passing Nothing as the encoding makes the XmlTextWriter use UTF-8. The schema written
        ' includes the table, its columns, the primary key and the extended properties.
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' The writer leaves the stream positioned at its end. Rewinding to zero is required,
        ' otherwise the reader below would see no content and the read would fail.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' The common form of the rebind, which also tells the typed table to rebind its column fields.
    ''' </summary>
    Friend Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' Re-reads the cached table field from Tables. With initTable True it also refreshes that
    ''' table's column fields; the binary deserialization path passes False.
    ''' </summary>
    Friend Sub InitVars(ByVal initTable As Boolean)
        ' A missing table yields Nothing, and CType passes Nothing through unchanged. If a table
        ' with this name exists but is not the typed class, the cast throws InvalidCastException.
        Me.tableptPatientTherapyInfo = CType(MyBase.Tables("ptPatientTherapyInfo"), ptPatientTherapyInfoDataTable)
        If (initTable = True) Then
            ' The guard lets InitVars run safely when the table is absent, such as just after
            ' removal or after XML that did not contain the table.
            If (tableptPatientTherapyInfo IsNot Nothing) Then
                Me.tableptPatientTherapyInfo.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the cached field in step with the Tables collection by rebinding whenever a table or
    ''' relation is removed.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only Remove triggers a rebind; Add and Refresh are ignored. For example, after
        ' Tables.Remove of the typed table, the field becomes Nothing, and the
        ' ptPatientTherapyInfo property stops returning the detached table.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Builds the XML schema type that describes this set. It adds the full set schema to the
    ''' caller's XmlSchemaSet and returns a complex type whose content is any element in the set's
    ''' namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        ' A throwaway instance is constructed only to obtain the schema and namespace that
        ' InitClassBase assigns.
        Dim ds As ptPatientTherapyInfoDataSet = New ptPatientTherapyInfoDataSet()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        ' Adds the complete set schema to the caller's schema set, so the element matched by the
        ' wildcard below can be resolved against it.
        xs.Add(ds.GetSchemaSerializable)
        ' The wildcard is restricted to the set's own namespace, so the returned type accepts the
        ' elements defined by the schema just added.
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Return type
    End Function

    ''' <summary>
    ''' The constructor used when the set is deserialized. It handles binary data, and XML data with
    ''' or without an embedded schema.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing False stops the base class from building the schema on its own. This constructor
        ' restores the schema itself in the branches below.
        MyBase.New(info, context, False)
        ' With binary serialization, the base constructor has already restored the tables, and
        ' their own deserialization constructors have already bound their columns.
        If (Me.IsBinarySerialized(info, context) = True) Then
            ' Passes False because each typed table's deserialization constructor has already run
            ' its InitVars. Only the set's table field needs to be read from Tables here.
            Me.InitVars(False)
            ' The public constructor did not run on this path, so the removal handlers are
            ' attached here. Without them, a later table removal would leave the cached field
            ' pointing at a detached table.
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            ' Returns early so that the XML-schema handling below is skipped for binary data.
            Return
        End If
        ' The XmlSchema entry holds the schema text that was stored when the set was serialized.
        ' GetValue throws if the entry is missing.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' Decides between rebuilding the schema from the stored text and reading that text
        ' straight into this set.
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ' Only the schema is read into the untyped set at this point. The row data is restored
            ' later by GetSerializationData.
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            ' When the stored schema lacks the table, nothing is added, and InitVars below leaves
            ' the typed field Nothing.
            If (Not (ds.Tables("ptPatientTherapyInfo")) Is Nothing) Then
                Me.Tables.Add(New ptPatientTherapyInfoDataTable(ds.Tables("ptPatientTherapyInfo")))
            End If
            ' The set-level settings come from the stored schema before the merge, in the same
            ' order as in ReadXmlSerializable.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Because the untyped set holds schema only, this merge adds the columns to the typed
            ' table and copies no rows.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Reads the stored schema directly into this set, which has no tables yet because the
            ' base constructor was told not to build any.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data from the serialization info. It must come after the schema is in
        ' place, because rows need their columns.
        Me.GetSerializationData(info, context)
        ' Attached last, so the table additions made during deserialization never pass through
        ' SchemaChanged.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Builds the set's schema through InitClassBase, then records set-level metadata as extended
    ''' properties. PropertyCollection.Add throws when the key is already present, so each of these
    ''' keys may be added only once per instance.
    ''' </summary>
    Private Sub InitClass()
        Me.InitClassBase()
        ' Extended properties are string pairs that travel with the set and are written into its
        ' XML schema as annotations. DataSet itself does not act on any of them.
        Me.ExtendedProperties.Add("DataAdapterName", "ptPatientTherapyInfoDataAdapter")

        ' The three image entries hold a single space rather than an empty string, and nothing in
        ' the code shown reads them back.
        Me.ExtendedProperties.Add("BigImage", " ")

        Me.ExtendedProperties.Add("SmallImage", " ")

        Me.ExtendedProperties.Add("Image", " ")

        ' Stored verbatim as text. The DataSet attaches no behaviour to this key or its value.
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2087")

        ' This metadata entry is separate from the DataSetName property set in InitClassBase.
        ' Changing the property later does not update this entry.
        Me.ExtendedProperties.Add("DataSetName", "ptPatientTherapyInfoDataSet")

        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IptPatientTherapyInfoDataAdapter")

        Me.ExtendedProperties.Add("ObjectName", "ptPatientTherapyInfo")

        Me.ExtendedProperties.Add("ObjectDescription", "ptPatientTherapyInfo")

        Me.ExtendedProperties.Add("ObjectType", "BusinessComponent")

        Me.ExtendedProperties.Add("ObjectPath", "\BusinessComponents")

        ' Unrelated to the Namespace property that InitClassBase sets, which is the one XML
        ' serialization uses. This entry is kept only as metadata.
        Me.ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")

        ' Entries such as change frequency, cache priority and the display flags below are stored
        ' as plain strings, and the code shown here does not interpret any of them.
        Me.ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")

        Me.ExtendedProperties.Add("CachePriority", "Medium")

        Me.ExtendedProperties.Add("Deklarit.ShowGroupBy", "False")

        Me.ExtendedProperties.Add("Deklarit.AddNewOptionToLowCardinality", "True")

        Me.ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")

        Me.ExtendedProperties.Add("Deklarit.LowCardinality", "False")

    End Sub

    ''' <summary>
    ''' Called by InitClass. It names the set, sets its XML namespace, and creates the one typed
    ''' table and registers it.
    ''' </summary>
    Private Sub InitClassBase()
        ' The set name becomes the root element name when the set is written as XML.
        Me.DataSetName = "ptPatientTherapyInfoDataSet"
        ' This namespace qualifies the set's XML, and GetTypedDataSetSchema copies it into its
        ' wildcard.
        Me.Namespace = "http://www.tempuri.org/ptPatientTherapyInfo"
        ' The table's public constructor builds all the columns and the primary key, so the table
        ' is complete before it is added.
        Me.tableptPatientTherapyInfo = New ptPatientTherapyInfoDataTable()
        ' Adding the table makes it findable by name, which InitVars relies on. The removal
        ' handlers are not yet attached at this point.
        Me.Tables.Add(Me.tableptPatientTherapyInfo)
    End Sub

    ''' <summary>
    ''' The typed table: it defines the column schema, caches the column objects, produces typed
    ''' rows, and re-raises the row events with typed arguments. Enumerating it walks Rows.
    ''' </summary>
    <Serializable()> _
    Public Class ptPatientTherapyInfoDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Each column field is set twice over the table's life: InitClass creates the column, and
        ''' InitVars re-reads it by name after cloning, merging or deserialization.
        ''' </summary>
        Private columnPatientTherapyInfoID As DataColumn
        Private columnPatientID As DataColumn
        Private columnPatientTherapyInfoDate As DataColumn
        Private columnPatientTherapyInfoESS As DataColumn
        Private columnPatientTherapyInfoAHI As DataColumn
        Private columnPatientTherapyBloodPressure As DataColumn
        Private columnPatientTherapyInfoPressure As DataColumn
        Private columnPatientTherapyInfoCompliance As DataColumn
        Private columnPatientTherapyInfoProblemLeak As DataColumn
        Private columnPatientTherapyInfoSymptomReport As DataColumn
        Private columnPatientTherapyCPAPSideEffects As DataColumn
        Private columnPatientTherapyTechnicalComment As DataColumn
        Private columnPatientTherapyPrescribedPressure As DataColumn
        Private columnPatientTherapyMask As DataColumn
        Private columnPatientTherapyChinstrap As DataColumn
        Private columnMachineID As DataColumn
        Private columnPatientTherapyMachineSerial As DataColumn
        Private columnPatientTherapyEquipmentDueDate As DataColumn
        Private columnHumidifierID As DataColumn
        Private columnPatientTherapyPercentNights As DataColumn
        Private columnPatientTherapyOutcome As DataColumn
        Private columnPatientTherapyReviewingClinician As DataColumn

        ''' <summary>
        ''' Builds a complete table with its columns and key. TableName is set before InitClass so
        ''' that the owning set can later find the table by this name.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "ptPatientTherapyInfo"
            ' BeginInit and EndInit bracket column creation so that the columns, the unique
            ' constraint and the primary key are committed together.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies the table-level settings of a table read from XML or a stored schema. It adds no
        ''' columns or rows; Merge supplies them afterwards.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            ' The source table must belong to a DataSet, because its settings are compared with
            ' the set's. Case sensitivity is copied only when it differs, so the new table keeps
            ' inheriting the value from whichever set it joins.
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their culture names. For example, a table whose locale
            ' differs from its set's locale gets that locale pinned, while a matching one keeps
            ' inheriting.
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            ' The namespace follows the same rule: it is pinned only when the source table
            ' overrode its set's namespace.
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix, minimum capacity and display expression are copied unconditionally, whatever
            ' the set's values are.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Browsable(False) hides the property from property grids. Rows.Count includes rows marked
        ''' Deleted that have not yet been accepted, so this is not a count of live rows.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The default indexed property, so table(0) returns a typed row. An index outside 0 to
        ''' Count minus 1 throws, and rows marked Deleted are included in the indexing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As ptPatientTherapyInfoRow
            Get
                ' The cast always succeeds, because every row in this table is created through
                ' NewRowFromBuilder.
                Return CType(Me.Rows(index), ptPatientTherapyInfoRow)
            End Get
        End Property

        ''' <summary>
        ''' Supports For Each over the table. It yields the typed rows as Object, in Rows order,
        ''' including rows marked Deleted.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        ''' <summary>
        ''' Returns an empty copy of the table's schema with the column fields bound to the copy's
        ''' own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As ptPatientTherapyInfoDataTable = CType(MyBase.Clone, ptPatientTherapyInfoDataTable)
            ' Without this rebind, the copy's column accessors would hold no columns or columns
            ' belonging to another table, and every typed row accessor would fail.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Adds a row that the caller has already filled in. The row must come from this table's
        ''' NewptPatientTherapyInfoRow; a row that already belongs to a table is rejected by
        ''' Rows.Add.
        ''' </summary>
        Public Sub AddptPatientTherapyInfoRow(ByVal row As ptPatientTherapyInfoRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Returns a detached typed row holding the column defaults. That means DBNull everywhere
        ''' except the key, which already holds its next auto-increment value.
        ''' </summary>
        Public Function NewptPatientTherapyInfoRow() As ptPatientTherapyInfoRow
            Dim newRowptPatientTherapyInfo As ptPatientTherapyInfoRow = CType(Me.NewRow, ptPatientTherapyInfoRow)
            Return newRowptPatientTherapyInfo
        End Function

        ''' <summary>
        ''' The base table calls this for every row it creates, including rows from NewRow, Merge
        ''' and deserialization. That makes every row in the table a typed row.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ptPatientTherapyInfoRow(builder)
        End Function

        ''' <summary>
        ''' The base class uses this type when it builds row arrays, so arrays returned for this
        ''' table are typed to ptPatientTherapyInfoRow.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(ptPatientTherapyInfoRow)
        End Function

        ''' <summary>
        ''' Each column accessor returns the cached field, not a lookup by name. If InitVars found
        ''' no column of that name, the accessor returns Nothing and the matching row properties
        ''' fail.
        ''' </summary>
        Public ReadOnly Property PatientTherapyInfoIDColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoID
            End Get
        End Property

        ''' <summary>
        ''' The required patient identifier column. The typed row accessor and
        ''' FindByPatientTherapyInfoID do not use it; the key is PatientTherapyInfoID.
        ''' </summary>
        Public ReadOnly Property PatientIDColumn() As DataColumn
            Get
                Return Me.columnPatientID
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoDateColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoDate
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoESSColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoESS
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoAHIColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoAHI
            End Get
        End Property

        Public ReadOnly Property PatientTherapyBloodPressureColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyBloodPressure
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoPressureColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoPressure
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoComplianceColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoCompliance
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoProblemLeakColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoProblemLeak
            End Get
        End Property

        Public ReadOnly Property PatientTherapyInfoSymptomReportColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyInfoSymptomReport
            End Get
        End Property

        Public ReadOnly Property PatientTherapyCPAPSideEffectsColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyCPAPSideEffects
            End Get
        End Property

        Public ReadOnly Property PatientTherapyTechnicalCommentColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyTechnicalComment
            End Get
        End Property

        Public ReadOnly Property PatientTherapyPrescribedPressureColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyPrescribedPressure
            End Get
        End Property

        Public ReadOnly Property PatientTherapyMaskColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyMask
            End Get
        End Property

        Public ReadOnly Property PatientTherapyChinstrapColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyChinstrap
            End Get
        End Property

        Public ReadOnly Property MachineIDColumn() As DataColumn
            Get
                Return Me.columnMachineID
            End Get
        End Property

        Public ReadOnly Property PatientTherapyMachineSerialColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyMachineSerial
            End Get
        End Property

        Public ReadOnly Property PatientTherapyEquipmentDueDateColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyEquipmentDueDate
            End Get
        End Property

        Public ReadOnly Property HumidifierIDColumn() As DataColumn
            Get
                Return Me.columnHumidifierID
            End Get
        End Property

        Public ReadOnly Property PatientTherapyPercentNightsColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyPercentNights
            End Get
        End Property

        Public ReadOnly Property PatientTherapyOutcomeColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyOutcome
            End Get
        End Property

        Public ReadOnly Property PatientTherapyReviewingClinicianColumn() As DataColumn
            Get
                Return Me.columnPatientTherapyReviewingClinician
            End Get
        End Property

        ''' <summary>
        ''' The four typed events are raised by the OnRow overrides below, each after the base class
        ''' has raised its own untyped event for the same change.
        ''' </summary>
        Public Event ptPatientTherapyInfoRowChanged As ptPatientTherapyInfoRowChangeEventHandler

        Public Event ptPatientTherapyInfoRowChanging As ptPatientTherapyInfoRowChangeEventHandler

        Public Event ptPatientTherapyInfoRowDeleted As ptPatientTherapyInfoRowChangeEventHandler

        Public Event ptPatientTherapyInfoRowDeleting As ptPatientTherapyInfoRowChangeEventHandler

        ''' <summary>
        ''' Creates, fills and adds a row in one call. The key is left to auto-increment. Every
        ''' other value must be supplied, so this overload cannot leave the nullable columns as
        ''' DBNull; for that, use NewptPatientTherapyInfoRow and the Set...Null methods.
        ''' </summary>
        Public Function AddptPatientTherapyInfoRow(ByVal patientID As Long, ByVal patientTherapyInfoDate As Date, _
                                                   ByVal patientTherapyInfoESS As Integer, ByVal patientTherapyInfoAHI As Integer, _
                                                   ByVal patientTherapyBloodPressure As String, ByVal patientTherapyInfoPressure As String, _
                                                   ByVal patientTherapyInfoCompliance As Integer, ByVal patientTherapyInfoProblemLeak As Boolean, _
                                                   ByVal patientTherapyInfoSymptomReport As String, ByVal patientTherapyCPAPSideEffects As String, _
                                                   ByVal patientTherapyTechnicalComment As String, ByVal patientTherapyPrescribedPressure As String, _
                                                   ByVal patientTherapyMask As String, ByVal patientTherapyChinstrap As String, _
                                                   ByVal machineID As Long, ByVal patientTherapyMachineSerial As String, _
                                                   ByVal patientTherapyEquipmentDueDate As Date, ByVal humidifierID As Long, _
                                                   ByVal patientTherapyPercentNights As Decimal, ByVal patientTherapyOutcome As String, _
                                                   ByVal patientTherapyReviewingClinician As String) As ptPatientTherapyInfoRow
            ' NewRow already assigns the auto-increment key. In a fresh table, the first row
            ' created this way gets PatientTherapyInfoID -1 and the next gets -2.
            Dim rowptPatientTherapyInfoRow As ptPatientTherapyInfoRow = CType(Me.NewRow, ptPatientTherapyInfoRow)

            ' Values are assigned by column name, so a name with no matching column throws here.
            ' The conversion to each column's type also happens on assignment.
            rowptPatientTherapyInfoRow("PatientID") = patientID
            rowptPatientTherapyInfoRow("PatientTherapyInfoDate") = patientTherapyInfoDate
            rowptPatientTherapyInfoRow("PatientTherapyInfoESS") = patientTherapyInfoESS
            rowptPatientTherapyInfoRow("PatientTherapyInfoAHI") = patientTherapyInfoAHI
            ' The blood pressure column has MaxLength 25, so a string of 26 or more characters
            ' throws on this assignment before the row is ever added.
            rowptPatientTherapyInfoRow("PatientTherapyBloodPressure") = patientTherapyBloodPressure
            ' The pressure text, the prescribed pressure and the machine serial are capped at 50
            ' characters each, and the reviewing clinician at 250, with the same
            ' throw-on-assignment behaviour.
            rowptPatientTherapyInfoRow("PatientTherapyInfoPressure") = patientTherapyInfoPressure
            rowptPatientTherapyInfoRow("PatientTherapyInfoCompliance") = patientTherapyInfoCompliance
            ' The Boolean parameter always stores True or False. Through this overload the column
            ' can never receive its third state, DBNull.
            rowptPatientTherapyInfoRow("PatientTherapyInfoProblemLeak") = patientTherapyInfoProblemLeak
            rowptPatientTherapyInfoRow("PatientTherapyInfoSymptomReport") = patientTherapyInfoSymptomReport
            rowptPatientTherapyInfoRow("PatientTherapyCPAPSideEffects") = patientTherapyCPAPSideEffects
            rowptPatientTherapyInfoRow("PatientTherapyTechnicalComment") = patientTherapyTechnicalComment
            rowptPatientTherapyInfoRow("PatientTherapyPrescribedPressure") = patientTherapyPrescribedPressure
            rowptPatientTherapyInfoRow("PatientTherapyMask") = patientTherapyMask
            rowptPatientTherapyInfoRow("PatientTherapyChinstrap") = patientTherapyChinstrap
            rowptPatientTherapyInfoRow("MachineID") = machineID
            rowptPatientTherapyInfoRow("PatientTherapyMachineSerial") = patientTherapyMachineSerial
            rowptPatientTherapyInfoRow("PatientTherapyEquipmentDueDate") = patientTherapyEquipmentDueDate
            rowptPatientTherapyInfoRow("HumidifierID") = humidifierID
            ' The decimal is stored as passed, with no rounding applied by the column.
            rowptPatientTherapyInfoRow("PatientTherapyPercentNights") = patientTherapyPercentNights
            rowptPatientTherapyInfoRow("PatientTherapyOutcome") = patientTherapyOutcome
            rowptPatientTherapyInfoRow("PatientTherapyReviewingClinician") = patientTherapyReviewingClinician

            ' Adding checks the not-null columns: PatientID, the therapy date, MachineID and
            ' HumidifierID are all set above, so the add passes that check. The add raises the
            ' changing and changed events with action Add and returns the attached row.
            Me.Rows.Add(rowptPatientTherapyInfoRow)
            Return rowptPatientTherapyInfoRow
        End Function

        ''' <summary>
        ''' Looks up a row by the primary key set in InitClass. It returns Nothing when no row has
        ''' that ID, and rows carrying the negative auto-increment values are found the same way.
        ''' </summary>
        Public Function FindByPatientTherapyInfoID(ByVal patientTherapyInfoID As Long) As ptPatientTherapyInfoRow
            Return CType(Me.Rows.Find(New Object() {patientTherapyInfoID}), ptPatientTherapyInfoRow)
        End Function

        Friend Sub InitVars()
            ' Each column is fetched by name from the current Columns collection. A name that is
            ' missing after a merge or deserialization leaves its field Nothing rather than
            ' raising an error.
            Me.columnPatientTherapyInfoID = MyBase.Columns("PatientTherapyInfoID")

            Me.columnPatientID = MyBase.Columns("PatientID")

            Me.columnPatientTherapyInfoDate = MyBase.Columns("PatientTherapyInfoDate")

            Me.columnPatientTherapyInfoESS = MyBase.Columns("PatientTherapyInfoESS")

            Me.columnPatientTherapyInfoAHI = MyBase.Columns("PatientTherapyInfoAHI")

            Me.columnPatientTherapyBloodPressure = MyBase.Columns("PatientTherapyBloodPressure")

            Me.columnPatientTherapyInfoPressure = MyBase.Columns("PatientTherapyInfoPressure")

            Me.columnPatientTherapyInfoCompliance = MyBase.Columns("PatientTherapyInfoCompliance")

            Me.columnPatientTherapyInfoProblemLeak = MyBase.Columns("PatientTherapyInfoProblemLeak")

            Me.columnPatientTherapyInfoSymptomReport = MyBase.Columns("PatientTherapyInfoSymptomReport")

            Me.columnPatientTherapyCPAPSideEffects = MyBase.Columns("PatientTherapyCPAPSideEffects")

            Me.columnPatientTherapyTechnicalComment = MyBase.Columns("PatientTherapyTechnicalComment")

            Me.columnPatientTherapyPrescribedPressure = MyBase.Columns("PatientTherapyPrescribedPressure")

            Me.columnPatientTherapyMask = MyBase.Columns("PatientTherapyMask")

            Me.columnPatientTherapyChinstrap = MyBase.Columns("PatientTherapyChinstrap")

            Me.columnMachineID = MyBase.Columns("MachineID")

            Me.columnPatientTherapyMachineSerial = MyBase.Columns("PatientTherapyMachineSerial")

            Me.columnPatientTherapyEquipmentDueDate = MyBase.Columns("PatientTherapyEquipmentDueDate")

            Me.columnHumidifierID = MyBase.Columns("HumidifierID")

            Me.columnPatientTherapyPercentNights = MyBase.Columns("PatientTherapyPercentNights")

            Me.columnPatientTherapyOutcome = MyBase.Columns("PatientTherapyOutcome")

            Me.columnPatientTherapyReviewingClinician = MyBase.Columns("PatientTherapyReviewingClinician")

        End Sub

        ''' <summary>
        ''' Creates the twenty-two columns in a fixed order, sets their rules and metadata, declares
        ''' the primary key, and records table metadata. Calling it a second time on the same table
        ''' would fail, because adding a column with an existing name throws.
        ''' </summary>
        Public Sub InitClass()

            ' The empty expression makes this a stored column rather than a computed one, and
            ' MappingType.Element writes its values as child elements in XML.
            Me.columnPatientTherapyInfoID = New DataColumn("PatientTherapyInfoID", GetType(Long), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoID.AllowDBNull = False
            Me.columnPatientTherapyInfoID.Caption = "Patient Therapy Info ID"
            ' Unique creates a unique constraint on the column. Setting the primary key below
            ' keeps the column unique and not nullable.
            Me.columnPatientTherapyInfoID.Unique = True
            Me.columnPatientTherapyInfoID.AutoIncrement = True
            ' Seed -1 and step -1 make locally created keys count downward: -1, -2, -3 and so on.
            ' They therefore stay apart from any positive keys loaded from elsewhere.
            Me.columnPatientTherapyInfoID.AutoIncrementSeed = -1
            Me.columnPatientTherapyInfoID.AutoIncrementStep = -1
            ' Column extended properties are string metadata written into the schema. Flags such
            ' as the key, auto-number and read-only entries do not change DataColumn behaviour;
            ' only the typed properties set above do.
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("IsKey", "true")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Description", "Patient Therapy Info ID")
            ' Length and Decimals here are metadata only. For a Long column the DataColumn
            ' enforces neither of them.
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Length", "12")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoID.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoID")
            ' The order of Columns.Add fixes the ordinals: this key is column 0 and PatientID is
            ' column 1. ItemArray and the element order in written XML follow the same order.
            Me.Columns.Add(Me.columnPatientTherapyInfoID)

            ' PatientID disallows DBNull, yet its default is DBNull. A new row therefore starts
            ' out invalid until a value is assigned, and adding it without one throws.
            Me.columnPatientID = New DataColumn("PatientID", GetType(Long), "", System.Data.MappingType.Element)
            Me.columnPatientID.AllowDBNull = False
            Me.columnPatientID.Caption = "Patient ID"
            Me.columnPatientID.DefaultValue = System.Convert.DBNull
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientID.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPatientID.ExtendedProperties.Add("Description", "Patient ID")
            Me.columnPatientID.ExtendedProperties.Add("Length", "12")
            Me.columnPatientID.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnPatientID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnPatientID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnPatientID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientID.ExtendedProperties.Add("Deklarit.InternalName", "PatientID")
            Me.Columns.Add(Me.columnPatientID)

            ' The therapy date follows the same rule: it is required and starts as DBNull, so
            ' callers must set it before the row is added.
            Me.columnPatientTherapyInfoDate = New DataColumn("PatientTherapyInfoDate", GetType(Date), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoDate.AllowDBNull = False
            Me.columnPatientTherapyInfoDate.Caption = "Patient Therapy Info Date"
            Me.columnPatientTherapyInfoDate.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("DeklaritType", "date")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Description", "Patient Therapy Info Date")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Length", "8")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoDate.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoDate")
            Me.Columns.Add(Me.columnPatientTherapyInfoDate)

            ' ESS is a nullable integer. A new row holds DBNull here until a value is assigned,
            ' and reading it before then through the typed property throws.
            Me.columnPatientTherapyInfoESS = New DataColumn("PatientTherapyInfoESS", GetType(Integer), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoESS.AllowDBNull = True
            Me.columnPatientTherapyInfoESS.Caption = "Patient Therapy Info ESS"
            Me.columnPatientTherapyInfoESS.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Description", "Patient Therapy Info ESS")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Length", "5")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoESS.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoESS")
            Me.Columns.Add(Me.columnPatientTherapyInfoESS)

            ' AHI is a nullable integer built exactly like ESS, so the same DBNull rules apply.
            Me.columnPatientTherapyInfoAHI = New DataColumn("PatientTherapyInfoAHI", GetType(Integer), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoAHI.AllowDBNull = True
            Me.columnPatientTherapyInfoAHI.Caption = "Patient Therapy Info AHI"
            Me.columnPatientTherapyInfoAHI.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Description", "Patient Therapy Info AHI")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Length", "5")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoAHI.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoAHI")
            Me.Columns.Add(Me.columnPatientTherapyInfoAHI)

            ' MaxLength 25 is enforced by the DataColumn itself, matching the Length metadata
            ' below. Assigning a longer string throws an ArgumentException.
            Me.columnPatientTherapyBloodPressure = New DataColumn("PatientTherapyBloodPressure", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyBloodPressure.AllowDBNull = True
            Me.columnPatientTherapyBloodPressure.Caption = "Patient Therapy Blood Pressure"
            Me.columnPatientTherapyBloodPressure.MaxLength = 25
            Me.columnPatientTherapyBloodPressure.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Description", "Patient Therapy Blood Pressure")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Length", "25")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyBloodPressure.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyBloodPressure")
            Me.Columns.Add(Me.columnPatientTherapyBloodPressure)

            ' Limited to 50 characters by MaxLength. Like the other text columns, it is nullable
            ' and starts as DBNull.
            Me.columnPatientTherapyInfoPressure = New DataColumn("PatientTherapyInfoPressure", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoPressure.AllowDBNull = True
            Me.columnPatientTherapyInfoPressure.Caption = "Patient Therapy Info Pressure"
            Me.columnPatientTherapyInfoPressure.MaxLength = 50
            Me.columnPatientTherapyInfoPressure.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Description", "Patient Therapy Info Pressure")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Length", "50")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoPressure.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoPressure")
            Me.Columns.Add(Me.columnPatientTherapyInfoPressure)

            ' The compliance value is a nullable integer, and nothing in the table restricts its
            ' range.
            Me.columnPatientTherapyInfoCompliance = New DataColumn("PatientTherapyInfoCompliance", GetType(Integer), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoCompliance.AllowDBNull = True
            Me.columnPatientTherapyInfoCompliance.Caption = "Patient Therapy Info Compliance"
            Me.columnPatientTherapyInfoCompliance.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Description", "Patient Therapy Info Compliance")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Length", "5")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoCompliance.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoCompliance")
            Me.Columns.Add(Me.columnPatientTherapyInfoCompliance)

            ' A nullable Boolean column, so each row holds True, False or DBNull. The typed getter
            ' throws in the DBNull case.
            Me.columnPatientTherapyInfoProblemLeak = New DataColumn("PatientTherapyInfoProblemLeak", GetType(Boolean), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoProblemLeak.AllowDBNull = True
            Me.columnPatientTherapyInfoProblemLeak.Caption = "Patient Therapy Info Problem Leak"
            Me.columnPatientTherapyInfoProblemLeak.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("DeklaritType", "boolean")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Description", "Patient Therapy Info Problem Leak")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Length", "1")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoProblemLeak.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoProblemLeak")
            Me.Columns.Add(Me.columnPatientTherapyInfoProblemLeak)

            ' Unlike the blood pressure column, this text column sets no MaxLength. The 500 in its
            ' metadata is therefore not enforced, and the DataColumn accepts any length.
            Me.columnPatientTherapyInfoSymptomReport = New DataColumn("PatientTherapyInfoSymptomReport", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyInfoSymptomReport.AllowDBNull = True
            Me.columnPatientTherapyInfoSymptomReport.Caption = "Patient Therapy Info Symptom Report"
            Me.columnPatientTherapyInfoSymptomReport.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Description", "Patient Therapy Info Symptom Report")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Length", "500")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyInfoSymptomReport.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyInfoSymptomReport")
            Me.Columns.Add(Me.columnPatientTherapyInfoSymptomReport)

            ' Same as the symptom report: no MaxLength, so the 500 in the metadata is
            ' informational only.
            Me.columnPatientTherapyCPAPSideEffects = New DataColumn("PatientTherapyCPAPSideEffects", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyCPAPSideEffects.AllowDBNull = True
            Me.columnPatientTherapyCPAPSideEffects.Caption = "Patient Therapy CPAP Side Effects"
            Me.columnPatientTherapyCPAPSideEffects.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Description", "Patient Therapy CPAP Side Effects")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Length", "500")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyCPAPSideEffects.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyCPAPSideEffects")
            Me.Columns.Add(Me.columnPatientTherapyCPAPSideEffects)

            Me.columnPatientTherapyTechnicalComment = New DataColumn("PatientTherapyTechnicalComment", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyTechnicalComment.AllowDBNull = True
            Me.columnPatientTherapyTechnicalComment.Caption = "Patient Therapy Technical Comment"
            Me.columnPatientTherapyTechnicalComment.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Description", "Patient Therapy Technical Comment")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Length", "500")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyTechnicalComment.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyTechnicalComment")
            Me.Columns.Add(Me.columnPatientTherapyTechnicalComment)

            ' The prescribed pressure is limited to 50 characters by MaxLength, like the pressure
            ' column above.
            Me.columnPatientTherapyPrescribedPressure = New DataColumn("PatientTherapyPrescribedPressure", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyPrescribedPressure.AllowDBNull = True
            Me.columnPatientTherapyPrescribedPressure.Caption = "Patient Therapy Prescribed Pressure"
            Me.columnPatientTherapyPrescribedPressure.MaxLength = 50
            Me.columnPatientTherapyPrescribedPressure.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Description", "Patient Therapy Prescribed Pressure")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Length", "50")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyPrescribedPressure.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyPrescribedPressure")
            Me.Columns.Add(Me.columnPatientTherapyPrescribedPressure)

            ' The mask and chinstrap columns carry 500 in their metadata but set no MaxLength, so
            ' their length is not enforced.
            Me.columnPatientTherapyMask = New DataColumn("PatientTherapyMask", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyMask.AllowDBNull = True
            Me.columnPatientTherapyMask.Caption = "Patient Therapy Mask"
            Me.columnPatientTherapyMask.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Description", "Patient Therapy Mask")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Length", "500")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyMask.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyMask")
            Me.Columns.Add(Me.columnPatientTherapyMask)

            Me.columnPatientTherapyChinstrap = New DataColumn("PatientTherapyChinstrap", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyChinstrap.AllowDBNull = True
            Me.columnPatientTherapyChinstrap.Caption = "Patient Therapy Chinstrap"
            Me.columnPatientTherapyChinstrap.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Description", "Patient Therapy Chinstrap")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Length", "500")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyChinstrap.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyChinstrap")
            Me.Columns.Add(Me.columnPatientTherapyChinstrap)

            ' MachineID is required and starts as DBNull, so it must be assigned before the row is
            ' added.
            Me.columnMachineID = New DataColumn("MachineID", GetType(Long), "", System.Data.MappingType.Element)
            Me.columnMachineID.AllowDBNull = False
            Me.columnMachineID.Caption = "Machine ID"
            Me.columnMachineID.DefaultValue = System.Convert.DBNull
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnMachineID.ExtendedProperties.Add("IsKey", "false")
            Me.columnMachineID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnMachineID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnMachineID.ExtendedProperties.Add("Description", "Machine ID")
            Me.columnMachineID.ExtendedProperties.Add("Length", "12")
            Me.columnMachineID.ExtendedProperties.Add("Decimals", "0")
            Me.columnMachineID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnMachineID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnMachineID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnMachineID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnMachineID.ExtendedProperties.Add("Deklarit.InternalName", "MachineID")
            Me.Columns.Add(Me.columnMachineID)

            ' The serial text is capped at 50 characters by MaxLength.
            Me.columnPatientTherapyMachineSerial = New DataColumn("PatientTherapyMachineSerial", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyMachineSerial.AllowDBNull = True
            Me.columnPatientTherapyMachineSerial.Caption = "Patient Therapy Machine Serial"
            Me.columnPatientTherapyMachineSerial.MaxLength = 50
            Me.columnPatientTherapyMachineSerial.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Description", "Patient Therapy Machine Serial")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Length", "50")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyMachineSerial.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyMachineSerial")
            Me.Columns.Add(Me.columnPatientTherapyMachineSerial)

            ' A nullable date, unlike the required therapy date, so rows may leave it as DBNull.
            Me.columnPatientTherapyEquipmentDueDate = New DataColumn("PatientTherapyEquipmentDueDate", GetType(Date), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyEquipmentDueDate.AllowDBNull = True
            Me.columnPatientTherapyEquipmentDueDate.Caption = "Patient Therapy Equipment Due Date"
            Me.columnPatientTherapyEquipmentDueDate.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("DeklaritType", "date")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Description", "Patient Therapy Equipment Due Date")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Length", "8")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyEquipmentDueDate.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyEquipmentDueDate")
            Me.Columns.Add(Me.columnPatientTherapyEquipmentDueDate)

            ' HumidifierID is required and starts as DBNull, the same as MachineID.
            Me.columnHumidifierID = New DataColumn("HumidifierID", GetType(Long), "", System.Data.MappingType.Element)
            Me.columnHumidifierID.AllowDBNull = False
            Me.columnHumidifierID.Caption = "Humidifier ID"
            Me.columnHumidifierID.DefaultValue = System.Convert.DBNull
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnHumidifierID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnHumidifierID.ExtendedProperties.Add("IsKey", "false")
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

            ' A Decimal column whose metadata declares two decimals. The DataColumn neither rounds
            ' nor scales values, so 87.456 is stored as 87.456.
            Me.columnPatientTherapyPercentNights = New DataColumn("PatientTherapyPercentNights", GetType(Decimal), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyPercentNights.AllowDBNull = True
            Me.columnPatientTherapyPercentNights.Caption = "Patient Therapy Percent Nights"
            Me.columnPatientTherapyPercentNights.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Description", "Patient Therapy Percent Nights")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Length", "5")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Decimals", "2")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyPercentNights.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyPercentNights")
            Me.Columns.Add(Me.columnPatientTherapyPercentNights)

            Me.columnPatientTherapyOutcome = New DataColumn("PatientTherapyOutcome", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyOutcome.AllowDBNull = True
            Me.columnPatientTherapyOutcome.Caption = "Patient Therapy Outcome"
            Me.columnPatientTherapyOutcome.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Description", "Patient Therapy Outcome")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Length", "500")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyOutcome.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyOutcome")
            Me.Columns.Add(Me.columnPatientTherapyOutcome)

            ' Capped at 250 characters by MaxLength. This is the largest enforced text limit in
            ' the table.
            Me.columnPatientTherapyReviewingClinician = New DataColumn("PatientTherapyReviewingClinician", GetType(String), "", System.Data.MappingType.Element)
            Me.columnPatientTherapyReviewingClinician.AllowDBNull = True
            Me.columnPatientTherapyReviewingClinician.Caption = "Patient Therapy Reviewing Clinician"
            Me.columnPatientTherapyReviewingClinician.MaxLength = 250
            Me.columnPatientTherapyReviewingClinician.DefaultValue = System.Convert.DBNull
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("IsKey", "false")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Description", "Patient Therapy Reviewing Clinician")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Length", "250")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Decimals", "0")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPatientTherapyReviewingClinician.ExtendedProperties.Add("Deklarit.InternalName", "PatientTherapyReviewingClinician")
            Me.Columns.Add(Me.columnPatientTherapyReviewingClinician)
            ' The primary key is set only after all the columns exist, and it is what makes
            ' Rows.Find and FindByPatientTherapyInfoID work.
            Me.PrimaryKey = New DataColumn() {Me.columnPatientTherapyInfoID}

            ' Table-level extended properties, stored verbatim as keys and values. The
            ' allow-insert, allow-update and allow-delete entries do not stop the DataTable from
            ' accepting any of those operations.
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "ptPatientTherapyInfo")
            Me.ExtendedProperties.Add("Description", "ptPatientTherapyInfo")
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row at once instead of marking it Deleted. No pending deletion
        ''' remains for a later change-tracking pass to pick up.
        ''' </summary>
        Public Sub RemoveptPatientTherapyInfoRow(ByVal row As ptPatientTherapyInfoRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Describes the table for XML schema consumers. It adds the set's schema to the caller's
        ''' schema set and returns a type made of wildcards plus fixed attributes that identify the
        ''' namespace and the table type.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
            ' A set is created only to obtain the schema and namespace that the table's XML
            ' depends on.
            Dim ds As ptPatientTherapyInfoDataSet = New ptPatientTherapyInfoDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            ' The first wildcard takes zero or more elements from the XML Schema namespace with
            ' lax validation, leaving room for an inline schema ahead of the data.
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            ' The second wildcard requires exactly one element from the diffgram namespace, which
            ' is where the table's rows appear.
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            ' The fixed namespace attribute repeats the set's namespace, and the tableTypeName
            ' attribute below names this typed table class.
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "ptPatientTherapyInfoDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        ''' <summary>
        ''' The base constructor restores the columns and rows from the serialization info. InitVars
        ''' then binds the cached column fields to the restored columns.
        ''' </summary>
        Protected Sub New( _
           ByVal info As System.Runtime.Serialization.SerializationInfo, _
           ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each override calls the base first, so handlers of the untyped DataTable event run
        ''' before handlers of the typed event.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The cast is safe because NewRowFromBuilder makes every row typed. RaiseEvent with no
            ' subscribers does nothing.
            RaiseEvent ptPatientTherapyInfoRowChanged(Me, New ptPatientTherapyInfoRowChangeEvent(CType(e.Row, ptPatientTherapyInfoRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            ' Raised before the change is committed, with the same action the base event carried.
            RaiseEvent ptPatientTherapyInfoRowChanging(Me, New ptPatientTherapyInfoRowChangeEvent(CType(e.Row, ptPatientTherapyInfoRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            ' For a deleted row, the typed event still carries the row object, so handlers can
            ' read its state.
            RaiseEvent ptPatientTherapyInfoRowDeleted(Me, New ptPatientTherapyInfoRowChangeEvent(CType(e.Row, ptPatientTherapyInfoRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            ' Raised while the deletion is pending, after the base OnRowDeleting has run.
            RaiseEvent ptPatientTherapyInfoRowDeleting(Me, New ptPatientTherapyInfoRowChangeEvent(CType(e.Row, ptPatientTherapyInfoRow), e.Action))
        End Sub
    End Class

    ''' <summary>
    ''' A row whose properties read and write the table's columns with .NET types. Each nullable
    ''' column gets an IsXNull check and a SetXNull method, because the typed getters throw on
    ''' DBNull.
    ''' </summary>
    Public Class ptPatientTherapyInfoRow
		Inherits DataRow

        ''' <summary>
        ''' The owning typed table, captured once when the row is built. Every property goes through
        ''' its cached column fields instead of looking columns up by name.
        ''' </summary>
        Private tableptPatientTherapyInfo As ptPatientTherapyInfoDataTable

        ''' <summary>
        ''' Only code in this assembly can construct rows. In practice the table does so through
        ''' NewRowFromBuilder, passing the builder the base class supplies.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The row's table is already known when the row is constructed, so the cast to the
            ' typed table succeeds for rows built by this table.
            Me.tableptPatientTherapyInfo = CType(Me.Table, ptPatientTherapyInfoDataTable)
        End Sub

        ''' <summary>
        ''' The primary key. It is normally filled by auto-increment, so callers rarely set it.
        ''' </summary>
        Public Property PatientTherapyInfoID() As Long
            Get
                ' This getter has no try block, so a DBNull here surfaces as the raw cast
                ' exception rather than a StrongTypingException. The column disallows null, so a
                ' row in the table holds a value.
                Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                ' Assigning an ID that another row already has breaks the unique constraint. For
                ' example, two rows both set to 5 cause a ConstraintException once both are in the
                ' table.
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoIDColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoIDColumn)
        End Function

        ''' <summary>
        ''' Each non-key getter follows this pattern: reading DBNull makes the CType throw
        ''' InvalidCastException, which is rethrown as StrongTypingException with the original
        ''' exception kept as the inner one.
        ''' </summary>
        Public Property PatientID() As Long
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientIDColumn), Long)
                Catch e As InvalidCastException
                    ' For example, a row returned by NewptPatientTherapyInfoRow and read here
                    ' before PatientID is assigned raises this exception.
                    Throw New StrongTypingException("Cannot get value PatientID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                ' The assignment goes through the cached column object, so it follows the column's
                ' type and null rules.
                Me(Me.tableptPatientTherapyInfo.PatientIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True while the column holds DBNull, which is the state of every row returned by
        ''' NewptPatientTherapyInfoRow until PatientID is assigned.
        ''' </summary>
        Public Function IsPatientIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientIDColumn)
        End Function

        ''' <summary>
        ''' PatientID disallows DBNull, so a row holding DBNull here fails the column's null rule
        ''' when the row is added or its edit ends.
        ''' </summary>
        Public Sub SetPatientIDNull()
            Me(Me.tableptPatientTherapyInfo.PatientIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A required column. Reading it from a new row before assignment throws
        ''' StrongTypingException, so check IsPatientTherapyInfoDateNull first when unsure.
        ''' </summary>
        Public Property PatientTherapyInfoDate() As Date
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoDate because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoDateColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoDateNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoDateColumn)
        End Function

        Public Sub SetPatientTherapyInfoDateNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A nullable column, so DBNull is a normal state here and callers should test
        ''' IsPatientTherapyInfoESSNull before reading.
        ''' </summary>
        Public Property PatientTherapyInfoESS() As Integer
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoESSColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoESS because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoESSColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoESSNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoESSColumn)
        End Function

        ''' <summary>
        ''' Sets the ESS column back to DBNull, which the column allows.
        ''' </summary>
        Public Sub SetPatientTherapyInfoESSNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoESSColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same nullable pattern as ESS: the getter throws on DBNull, and the setter accepts any
        ''' Integer.
        ''' </summary>
        Public Property PatientTherapyInfoAHI() As Integer
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoAHIColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoAHI because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoAHIColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoAHINull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoAHIColumn)
        End Function

        Public Sub SetPatientTherapyInfoAHINull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoAHIColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Even for String columns, the VB CType from DBNull throws InvalidCastException. A null
        ''' text value therefore throws instead of returning Nothing or an empty string.
        ''' </summary>
        Public Property PatientTherapyBloodPressure() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyBloodPressureColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyBloodPressure because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' A value longer than 25 characters makes this assignment throw, because of the
                ' column's MaxLength.
                Me(Me.tableptPatientTherapyInfo.PatientTherapyBloodPressureColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyBloodPressureNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyBloodPressureColumn)
        End Function

        Public Sub SetPatientTherapyBloodPressureNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyBloodPressureColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The pressure text: nullable, capped at 50 characters, and throwing on DBNull like the
        ''' other typed getters.
        ''' </summary>
        Public Property PatientTherapyInfoPressure() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoPressureColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoPressure because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoPressureColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoPressureNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoPressureColumn)
        End Function

        Public Sub SetPatientTherapyInfoPressureNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoPressureColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The compliance integer: nullable, and no range is enforced on it.
        ''' </summary>
        Public Property PatientTherapyInfoCompliance() As Integer
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoComplianceColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoCompliance because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoComplianceColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoComplianceNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoComplianceColumn)
        End Function

        Public Sub SetPatientTherapyInfoComplianceNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoComplianceColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A nullable Boolean. The getter cannot report DBNull as False; it throws, so
        ''' IsPatientTherapyInfoProblemLeakNull separates unknown from False.
        ''' </summary>
        Public Property PatientTherapyInfoProblemLeak() As Boolean
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoProblemLeakColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoProblemLeak because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoProblemLeakColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoProblemLeakNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoProblemLeakColumn)
        End Function

        Public Sub SetPatientTherapyInfoProblemLeakNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoProblemLeakColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' This column has no MaxLength, so the setter accepts strings of any length.
        ''' </summary>
        Public Property PatientTherapyInfoSymptomReport() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoSymptomReportColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyInfoSymptomReport because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoSymptomReportColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyInfoSymptomReportNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyInfoSymptomReportColumn)
        End Function

        Public Sub SetPatientTherapyInfoSymptomReportNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyInfoSymptomReportColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The CPAP side-effects text is stored without a length limit, like the symptom report.
        ''' </summary>
        Public Property PatientTherapyCPAPSideEffects() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyCPAPSideEffectsColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyCPAPSideEffects because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyCPAPSideEffectsColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyCPAPSideEffectsNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyCPAPSideEffectsColumn)
        End Function

        Public Sub SetPatientTherapyCPAPSideEffectsNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyCPAPSideEffectsColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The technical comment is stored without a length limit, like the symptom report.
        ''' </summary>
        Public Property PatientTherapyTechnicalComment() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyTechnicalCommentColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyTechnicalComment because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyTechnicalCommentColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyTechnicalCommentNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyTechnicalCommentColumn)
        End Function

        Public Sub SetPatientTherapyTechnicalCommentNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyTechnicalCommentColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Capped at 50 characters. Longer values throw in the setter.
        ''' </summary>
        Public Property PatientTherapyPrescribedPressure() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyPrescribedPressureColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyPrescribedPressure because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyPrescribedPressureColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyPrescribedPressureNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyPrescribedPressureColumn)
        End Function

        Public Sub SetPatientTherapyPrescribedPressureNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyPrescribedPressureColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The mask and chinstrap texts are stored without a length limit.
        ''' </summary>
        Public Property PatientTherapyMask() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyMaskColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyMask because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyMaskColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyMaskNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyMaskColumn)
        End Function

        Public Sub SetPatientTherapyMaskNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyMaskColumn) = System.Convert.DBNull
        End Sub

        Public Property PatientTherapyChinstrap() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyChinstrapColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyChinstrap because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyChinstrapColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyChinstrapNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyChinstrapColumn)
        End Function

        Public Sub SetPatientTherapyChinstrapNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyChinstrapColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A required column. The getter throws on a new row until a value is set, and
        ''' SetMachineIDNull leaves the row failing the column's null rule.
        ''' </summary>
        Public Property MachineID() As Long
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.MachineIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value MachineID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.tableptPatientTherapyInfo.MachineIDColumn) = value
            End Set
        End Property

        Public Function IsMachineIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.MachineIDColumn)
        End Function

        Public Sub SetMachineIDNull()
            Me(Me.tableptPatientTherapyInfo.MachineIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The machine serial text is capped at 50 characters.
        ''' </summary>
        Public Property PatientTherapyMachineSerial() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyMachineSerialColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyMachineSerial because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyMachineSerialColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyMachineSerialNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyMachineSerialColumn)
        End Function

        Public Sub SetPatientTherapyMachineSerialNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyMachineSerialColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A nullable date. Check IsPatientTherapyEquipmentDueDateNull before reading, because the
        ''' getter throws on DBNull.
        ''' </summary>
        Public Property PatientTherapyEquipmentDueDate() As Date
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyEquipmentDueDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyEquipmentDueDate because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyEquipmentDueDateColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyEquipmentDueDateNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyEquipmentDueDateColumn)
        End Function

        Public Sub SetPatientTherapyEquipmentDueDateNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyEquipmentDueDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' HumidifierID is required like MachineID, so SetHumidifierIDNull puts the row into a
        ''' state the column's null rule rejects.
        ''' </summary>
        Public Property HumidifierID() As Long
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.HumidifierIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value HumidifierID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.tableptPatientTherapyInfo.HumidifierIDColumn) = value
            End Set
        End Property

        Public Function IsHumidifierIDNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.HumidifierIDColumn)
        End Function

        Public Sub SetHumidifierIDNull()
            Me(Me.tableptPatientTherapyInfo.HumidifierIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Returns the stored Decimal unchanged. The column applies no scale, so the value has
        ''' whatever precision was assigned.
        ''' </summary>
        Public Property PatientTherapyPercentNights() As Decimal
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyPercentNightsColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyPercentNights because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyPercentNightsColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyPercentNightsNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyPercentNightsColumn)
        End Function

        Public Sub SetPatientTherapyPercentNightsNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyPercentNightsColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The outcome text is stored without a length limit.
        ''' </summary>
        Public Property PatientTherapyOutcome() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyOutcomeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyOutcome because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyOutcomeColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyOutcomeNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyOutcomeColumn)
        End Function

        Public Sub SetPatientTherapyOutcomeNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyOutcomeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The last column, capped at 250 characters. Its getter throws on DBNull like every other
        ''' getter here.
        ''' </summary>
        Public Property PatientTherapyReviewingClinician() As String
            Get
                Try
                    Return CType(Me(Me.tableptPatientTherapyInfo.PatientTherapyReviewingClinicianColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PatientTherapyReviewingClinician because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableptPatientTherapyInfo.PatientTherapyReviewingClinicianColumn) = value
            End Set
        End Property

        Public Function IsPatientTherapyReviewingClinicianNull() As Boolean
            Return Me.IsNull(Me.tableptPatientTherapyInfo.PatientTherapyReviewingClinicianColumn)
        End Function

        Public Sub SetPatientTherapyReviewingClinicianNull()
            Me(Me.tableptPatientTherapyInfo.PatientTherapyReviewingClinicianColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Event arguments for the four typed table events, pairing the typed row with the
    ''' DataRowAction the base event reported.
    ''' </summary>
    Public Class ptPatientTherapyInfoRowChangeEvent
        Inherits EventArgs

        Private eventRow As ptPatientTherapyInfoRow
        ''' <summary>
        ''' Both fields are set once in the constructor, and the read-only properties below only
        ''' return them.
        ''' </summary>
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As ptPatientTherapyInfoRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' The row the event concerns. For deletion events it may already be marked Deleted.
        ''' </summary>
        Public ReadOnly Property Row() As ptPatientTherapyInfoRow
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' The action copied from the base DataRowChangeEventArgs, for example Add, Change or
        ''' Delete.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The handler signature shared by all four typed table events. The sender is the typed table
    ''' raising the event.
    ''' </summary>
    Public Delegate Sub ptPatientTherapyInfoRowChangeEventHandler(ByVal sender As Object, ByVal e As ptPatientTherapyInfoRowChangeEvent)
End Class
