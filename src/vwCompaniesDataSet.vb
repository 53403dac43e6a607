' Defines a typed DataSet that holds one table, xCompanies, with nine typed columns, and nests the
' matching table, row and row-event classes inside it. Construction runs InitClass, which creates
' the table and its columns and attaches metadata strings as extended properties. Every later path
' (clone, XML read, deserialization, removal of a table or relation) calls InitVars, which points
' the typed fields back at whatever table and columns the base collections now hold. Rows reach
' callers as xCompaniesRow, whose properties read and write cells through the table's column
' fields, so those fields must be bound before any row accessor runs. Row notifications from the
' base table are raised again as typed events that carry an xCompaniesRowChangeEvent.
#Region "System"
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema
#End Region


'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Serializable()> _
Public Class vwCompaniesDataSet
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the xCompanies table. It is set by InitClassBase and re-read by
    ''' InitVars, and it is Nothing whenever the Tables collection holds no table by that name.
    ''' </summary>
    Private tablexCompanies As xCompaniesDataTable

    ''' <summary>
    ''' Starts as IncludeSchema, so unless a caller changes it, serialization writes the schema
    ''' along with the data and the reading paths below rebuild the table from that schema.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    ''' <summary>
    ''' Content visibility tells the designer to serialize the table's contents rather than the
    ''' property reference. The getter returns the cached field, so it reflects the last InitVars or
    ''' InitClassBase call and not a fresh lookup.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xCompanies() As xCompaniesDataTable
        Get
            Return Me.tablexCompanies
        End Get
    End Property

    ''' <summary>
    ''' BeginInit and EndInit bracket the schema setup so the DataSet treats the table and column
    ''' additions as initialization. The schema handlers are attached only after InitClass, so the
    ''' table added during construction does not fire SchemaChanged.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()

        ' One handler instance serves both collections, because SchemaChanged does not look at
        ' which collection raised the event.
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged

        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        ' EndInit closes the initialization bracket opened by BeginInit; from here on, changes to
        ' Tables or Relations reach SchemaChanged.
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' Backed by the private field rather than the base property. ReadXmlSerializable and the
    ''' serialization constructor decide between rebuilding the schema and reading it directly
    ''' through DetermineSchemaSerializationMode, not through this property.
    ''' </summary>
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base collection only to hide it from designer serialization; it returns the same
    ''' base collection, so adding or removing through it still raises the CollectionChanged events
    ''' handled by SchemaChanged.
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
    ''' Shadows the base property only to declare a designer default of True; reads and writes go
    ''' straight through to the base DataSet.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the name, namespace, table and the DataSet-level extended properties added by
    ''' InitClass.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Same BeginInit, InitClass, EndInit sequence as the parameterless constructor, but
        ' without attaching the schema-change handlers.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' The base Clone copies the schema into a new instance of this class, and the table that
    ''' instance ends up holding need not be the one its constructor created. InitVars therefore
    ''' re-reads tablexCompanies from the clone's own Tables collection so the typed property points
    ''' at the table the clone actually contains.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim cln As vwCompaniesDataSet = CType(MyBase.Clone(), vwCompaniesDataSet)

        cln.InitVars()

        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps the designer from writing the Tables and Relations collections. The
    ''' table content is exposed through the xCompanies property instead, which is marked for
    ''' Content serialization.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    Private Function ShouldSerializexCompanies() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reads this DataSet from XML produced by its own serialization. With IncludeSchema the whole
    ''' schema is rebuilt from the incoming document; otherwise the data is read into the schema
    ''' already built by the constructor.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(reader As XmlReader)
        If Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema Then
            ' Reset clears the tables, relations and constraints built by the constructor so that
            ' the table added next is the only xCompanies table and no duplicate-name error
            ' occurs.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            ' The typed table is built from the incoming table only when the XML contains one
            ' named xCompanies. The copy constructor takes name, locale, namespace and similar
            ' settings but no columns; the columns arrive with the Merge below.
            If (Not (ds.Tables("xCompanies")) Is Nothing) Then
                MyBase.Tables.Add(New xCompaniesDataTable(ds.Tables("xCompanies")))
            End If
            ' DataSet-level settings are copied from the parsed DataSet before the merge, so the
            ' merged rows are held under the incoming locale, case sensitivity and constraint
            ' setting.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' preserveChanges False lets incoming values overwrite existing ones, and
            ' MissingSchemaAction.Add adds every column and any extra table present only in the
            ' XML. This is how the typed table built above receives its nine columns.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Binds the table field and then the column fields; it must come after the Merge,
            ' because before it the typed table has no columns to look up.
            Me.InitVars()
        Else
            ' In this branch the schema built by the constructor is kept and only data is read
            ' into it; the DataSet-level extended properties set by InitClass are kept.
            Me.ReadXml(reader)
            ' Without this call, tablexCompanies could still refer to a table the read had
            ' replaced.
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Builds an XmlSchema object by writing the DataSet's own schema as XSD text and parsing it
    ''' back.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As XmlSchema
        Dim stream As MemoryStream = New MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' Rewinds the memory stream; WriteXmlSchema leaves the position at the end, and
        ' XmlSchema.Read would otherwise start there and find no content.
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' Convenience overload that also refreshes the table's column fields; used after clone, XML
    ''' read, rebuild from the schema, and removal from Tables or Relations.
    ''' </summary>
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' When initTable is False only the table reference is refreshed and the column fields inside
    ''' the table are left as they are; the binary deserialization path below uses that form.
    ''' </summary>
    Friend Overloads Sub InitVars(initTable As Boolean)
        ' Tables("xCompanies") yields Nothing when no table has that name, so the field becomes
        ' Nothing after that table is removed. A table with that name but of a different class
        ' makes this cast throw InvalidCastException.
        Me.tablexCompanies = CType(MyBase.Tables("xCompanies"), xCompaniesDataTable)
        ' The Nothing check matters: after a removal the table call would otherwise fail with a
        ' NullReferenceException.
        If initTable Then
            If (Not (Me.tablexCompanies) Is Nothing) Then
                Me.tablexCompanies.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only removals trigger a rebind, because a removal is what can leave tablexCompanies pointing
    ''' at a table no longer in the DataSet. Additions leave the field as it was.
    ''' </summary>
    Private Sub SchemaChanged(sender As Object, e As CollectionChangeEventArgs)
        If (e.Action = CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Returns a schema type for this DataSet: the full DataSet schema goes into the supplied set,
    ''' and the returned type is a sequence holding a single xs:any element limited to the DataSet's
    ''' namespace. A throwaway instance is created only to produce that schema and namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As vwCompaniesDataSet = New vwCompaniesDataSet()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        ' Each call adds a schema to xs, so xs gains another schema on every call.
        xs.Add(ds.GetSchemaSerializable)
        ' The wildcard's Namespace is the one set in InitClassBase, so only elements from that
        ' namespace match this type.
        Dim any1 As XmlSchemaAny = New XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function

    ''' <summary>
    ''' Deserialization constructor. The third base argument, False, tells the base class not to
    ''' build the content itself, so this constructor rebuilds the schema and then loads the data
    ''' through GetSerializationData.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context, False)
        ' In the binary format the base constructor has already restored the tables, so only the
        ' table field needs binding and the handlers need attaching; the XML-schema steps below
        ' are skipped by the early Return.
        If (Me.IsBinarySerialized(info, context) = True) Then
            ' False because the deserialized table binds its own column fields in its own
            ' deserialization constructor.
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML path stores the schema as a string under the key XmlSchema; GetValue throws
        ' SerializationException if that entry is absent.
        Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(String)))
        ' Mirrors ReadXmlSerializable: IncludeSchema rebuilds the typed table from the stored
        ' schema through a temporary DataSet and Merge; otherwise the stored schema is read
        ' straight into this instance.
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("xCompanies")) Is Nothing) Then
                MyBase.Tables.Add(New xCompaniesDataTable(ds.Tables("xCompanies")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge brings over the columns of xCompanies and any further tables the stored schema
            ' defines; InitVars then binds the typed fields to them.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' In this branch InitVars is not called afterwards, so the table field keeps the value
            ' it had before the schema was read.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data only after the schema exists, since the rows need the columns to be
        ' in place.
        Me.GetSerializationData(info, context)
        ' Handlers are attached last, so neither the schema rebuild nor the data load above
        ' reaches SchemaChanged.
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' ExtendedProperties.Add throws on a duplicate key, so this may run only once per instance; it
    ''' is called from the parameterless constructor and InitializeDerivedDataSet. The values are
    ''' metadata strings for the generating tool and are not read anywhere in this file.
    ''' </summary>
    Private Sub InitClass()
        Me.InitClassBase()
        Me.ExtendedProperties.Add("DataAdapterName", "vwCompaniesDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2031")
        Me.ExtendedProperties.Add("DataSetName", "vwCompaniesDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IvwCompaniesDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "vwCompanies")
        Me.ExtendedProperties.Add("ObjectDescription", "vwCompanies")
        Me.ExtendedProperties.Add("ObjectType", "DataProvider")
        Me.ExtendedProperties.Add("ObjectPath", "\DataProviders")
        Me.ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
        Me.ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        Me.ExtendedProperties.Add("CachePriority", "Medium")
        Me.ExtendedProperties.Add("DefaultBusinessComponent", "xCompanies")
        Me.ExtendedProperties.Add("Deklarit.GroupByAttributes", "")
        Me.ExtendedProperties.Add("Deklarit.GenerateCRUDForDP", "false")
        Me.ExtendedProperties.Add("Deklarit.ExtendedView", "false")
        Me.ExtendedProperties.Add("Deklarit.ShowGroupByDP", "True")
        Me.ExtendedProperties.Add("Deklarit.UseSuggestInFK", "False")
        Me.ExtendedProperties.Add("Deklarit.BCForNewOption", "")
        Me.ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")
        Me.ExtendedProperties.Add("Deklarit.LowCardinality", "False")
    End Sub

    ''' <summary>
    ''' Sets the DataSet name and namespace and creates and adds the single table. The namespace set
    ''' here is the one GetTypedDataSetSchema and the table's GetTypedTableSchema later publish.
    ''' </summary>
    Private Sub InitClassBase()
        Me.DataSetName = "vwCompaniesDataSet"
        Me.Namespace = "http://www.tempuri.org/vwCompanies"
        ' The table's own constructor creates all nine columns, so the table is complete when it
        ' is added to Tables.
        Me.tablexCompanies = New xCompaniesDataTable()
        MyBase.Tables.Add(Me.tablexCompanies)
    End Sub

    ''' <summary>
    ''' Signature shared by the four typed row events of xCompaniesDataTable; the argument wraps the
    ''' typed row and the DataRowAction from the base event.
    ''' </summary>
    Public Delegate Sub xCompaniesRowChangeEventHandler(sender As Object, e As xCompaniesRowChangeEvent)

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Serializable()> _
    Public Class xCompaniesDataTable
        Inherits DataTable
        Implements IEnumerable

        ''' <summary>
        ''' Each column field caches a DataColumn of this table. InitClass sets them when creating
        ''' the columns, and InitVars re-reads them by name after a clone or deserialization; a
        ''' field is Nothing when its column is missing.
        ''' </summary>
        Private columnCompanyID As DataColumn

        Private columnCompanyCode As DataColumn

        Private columnCompanyName As DataColumn

        Private columnCompanyABN As DataColumn

        Private columnCompanyDate As DataColumn

        Private columnCompanyIsActive As DataColumn

        Private columnCompanyNote As DataColumn

        Private columnCompanyTypeName As DataColumn

        Private columnCompanyWebsite As DataColumn

        ''' <summary>
        ''' TableName is set before InitClass so the table carries its final name from the start of
        ''' initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "xCompanies"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copy constructor used while rebuilding from XML or a stored schema. It copies
        ''' table-level settings but no columns or rows. The source table must belong to a DataSet,
        ''' because its DataSet is read for the comparisons below.
        ''' </summary>
        Friend Sub New(table As DataTable)
            MyBase.New(table.TableName)
            ' CaseSensitive, Locale and Namespace are copied only when the source table overrides
            ' its DataSet's value. When they match, the new table keeps following whatever DataSet
            ' it is added to.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their string names, so two culture objects for the same
            ' culture, such as en-US and en-US, count as equal.
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix, MinimumCapacity and DisplayExpression are copied in every case, whether or
            ' not they differ from the DataSet.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Same as Rows.Count and includes rows in any row state; hidden from property browsers.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the base row to the typed row. With three rows, valid indexes are 0 to 2, and
        ''' index 3 fails in the Rows indexer before the cast.
        ''' </summary>
        Public Default ReadOnly Property Item(index As Integer) As xCompaniesRow
            Get
                Return CType(Me.Rows(index), xCompaniesRow)
            End Get
        End Property

        ''' <summary>
        ''' Enumerates the base Rows collection, so a For Each loop yields objects that are
        ''' xCompaniesRow instances but typed as Object.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        ''' <summary>
        ''' The column accessors return the cached fields and not a fresh lookup, so after a schema
        ''' change they are current only once InitVars has run.
        ''' </summary>
        Public ReadOnly Property CompanyIDColumn() As DataColumn
            Get
                Return Me.columnCompanyID
            End Get
        End Property

        Public ReadOnly Property CompanyCodeColumn() As DataColumn
            Get
                Return Me.columnCompanyCode
            End Get
        End Property

        Public ReadOnly Property CompanyNameColumn() As DataColumn
            Get
                Return Me.columnCompanyName
            End Get
        End Property

        Public ReadOnly Property CompanyABNColumn() As DataColumn
            Get
                Return Me.columnCompanyABN
            End Get
        End Property

        Public ReadOnly Property CompanyDateColumn() As DataColumn
            Get
                Return Me.columnCompanyDate
            End Get
        End Property

        Public ReadOnly Property CompanyIsActiveColumn() As DataColumn
            Get
                Return Me.columnCompanyIsActive
            End Get
        End Property

        Public ReadOnly Property CompanyNoteColumn() As DataColumn
            Get
                Return Me.columnCompanyNote
            End Get
        End Property

        Public ReadOnly Property CompanyTypeNameColumn() As DataColumn
            Get
                Return Me.columnCompanyTypeName
            End Get
        End Property

        Public ReadOnly Property CompanyWebsiteColumn() As DataColumn
            Get
                Return Me.columnCompanyWebsite
            End Get
        End Property

        ''' <summary>
        ''' Raised by the On* overrides below after the base table's own notification; each passes
        ''' the row as xCompaniesRow.
        ''' </summary>
        Public Event xCompaniesRowChanged As xCompaniesRowChangeEventHandler

        Public Event xCompaniesRowChanging As xCompaniesRowChangeEventHandler

        Public Event xCompaniesRowDeleted As xCompaniesRowChangeEventHandler

        Public Event xCompaniesRowDeleting As xCompaniesRowChangeEventHandler

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection at once instead of marking it Deleted,
        ''' so no deletion is recorded for a later update pass.
        ''' </summary>
        Public Overloads Sub RemovexCompaniesRow(row As xCompaniesRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Same reasoning as the DataSet's Clone: the base copy gets its column fields bound by
        ''' name through InitVars before being returned.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As xCompaniesDataTable = CType(MyBase.Clone(), xCompaniesDataTable)

            cln.InitVars()

            Return cln
        End Function

        ''' <summary>
        ''' Returns a detached row with every column at its DBNull default; it joins the table only
        ''' when passed to AddxCompaniesRow.
        ''' </summary>
        Public Function NewxCompaniesRow() As xCompaniesRow
            Return CType(Me.NewRow(), xCompaniesRow)
        End Function

        ''' <summary>
        ''' The base table calls this whenever it creates a row, which is why every row in this
        ''' table can be cast to xCompaniesRow.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New xCompaniesRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row class to use when it builds typed arrays of rows.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xCompaniesRow)
        End Function

        ''' <summary>
        ''' Describes this table for XML schema export: the DataSet schema goes into the supplied
        ''' set, and the returned type allows any number of schema elements followed by a required
        ''' diffgram element.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(xs As XmlSchemaSet) As XmlSchemaComplexType
            Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
            Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            Dim ds As vwCompaniesDataSet = New vwCompaniesDataSet()
            xs.Add(ds.GetSchemaSerializable())
            Dim any1 As XmlSchemaAny = New XmlSchemaAny()
            ' MinOccurs 0 and MaxOccurs Decimal.MaxValue allow zero to unbounded inline schema
            ' elements, and Lax processing validates them only if their schema is known.
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' MinOccurs 1 with the default MaxOccurs of 1 requires exactly one element from the
            ' diffgram namespace after the schema elements.
            Dim any2 As XmlSchemaAny = New XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            ' The two fixed attributes record the DataSet namespace and the table class name, so a
            ' reader can match the XML to this typed table.
            Dim attribute1 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "xCompaniesDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        ''' <summary>
        ''' The base constructor restores the columns and rows; InitVars then binds the typed column
        ''' fields by name, without which every row accessor would fail.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Adds a row built with NewxCompaniesRow. Adding a row that already belongs to this or
        ''' another table makes the base Rows.Add throw.
        ''' </summary>
        Public Overloads Sub AddxCompaniesRow(row As xCompaniesRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Creates, fills and adds a row in one call and returns the added row.
        ''' </summary>
        Public Overloads Function AddxCompaniesRow(companyID As Long, companyCode As String, companyName As String, companyABN As String, companyDate As Date, companyIsActive As Boolean, companyNote As String, companyTypeName As String, companyWebsite As String) As xCompaniesRow
            Dim rowxCompaniesRow As xCompaniesRow = CType(Me.NewRow(), xCompaniesRow)
            ' ItemArray assigns by position, so the array must follow the column order set in
            ' InitClass: ID, Code, Name, ABN, Date, IsActive, Note, TypeName, Website. A string
            ' longer than its column's MaxLength, for example 51 characters for CompanyCode, makes
            ' this assignment throw.
            rowxCompaniesRow.ItemArray = New Object() {companyID, companyCode, companyName, companyABN, companyDate, companyIsActive, companyNote, companyTypeName, companyWebsite}
            Me.Rows.Add(rowxCompaniesRow)
            Return rowxCompaniesRow
        End Function

        ''' <summary>
        ''' Looks every column up by name; a name absent from the table leaves its field Nothing,
        ''' and any row accessor using that field then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnCompanyID = MyBase.Columns("CompanyID")
            Me.columnCompanyCode = MyBase.Columns("CompanyCode")
            Me.columnCompanyName = MyBase.Columns("CompanyName")
            Me.columnCompanyABN = MyBase.Columns("CompanyABN")
            Me.columnCompanyDate = MyBase.Columns("CompanyDate")
            Me.columnCompanyIsActive = MyBase.Columns("CompanyIsActive")
            Me.columnCompanyNote = MyBase.Columns("CompanyNote")
            Me.columnCompanyTypeName = MyBase.Columns("CompanyTypeName")
            Me.columnCompanyWebsite = MyBase.Columns("CompanyWebsite")
        End Sub

        ''' <summary>
        ''' Creates the nine columns in a fixed order, the order AddxCompaniesRow depends on.
        ''' Calling it again on the same table throws, since both Columns.Add and
        ''' ExtendedProperties.Add reject a name that already exists.
        ''' </summary>
        Public Sub InitClass()
            ' An empty expression makes this a stored column, and MappingType.Element writes it as
            ' a child element in XML.
            Me.columnCompanyID = New DataColumn("CompanyID", GetType(Long), "", System.Data.MappingType.Element)
            Me.columnCompanyID.Caption = "Company ID"
            ' Every column defaults to DBNull, so a new row reports each IsXxxNull as True until a
            ' value is set.
            Me.columnCompanyID.DefaultValue = System.Convert.DBNull
            ' The extended properties are strings stored on the column for other code to read;
            ' none of the DataColumn's own settings, such as ReadOnly or AllowDBNull, are set from
            ' them in this method.
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnCompanyID.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyID.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnCompanyID.ExtendedProperties.Add("Description", "Company ID")
            Me.columnCompanyID.ExtendedProperties.Add("Length", "12")
            Me.columnCompanyID.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnCompanyID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnCompanyID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyID.ExtendedProperties.Add("Deklarit.InternalName", "CompanyID")
            MyBase.Columns.Add(Me.columnCompanyID)
            Me.columnCompanyCode = New DataColumn("CompanyCode", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyCode.Caption = "Company Code"
            ' MaxLength 50 is enforced by the DataColumn: a value of 51 characters or more is
            ' rejected when assigned. The Code, Name, ABN, Note and TypeName columns use 50, and
            ' Website uses 250.
            Me.columnCompanyCode.MaxLength = 50
            Me.columnCompanyCode.DefaultValue = System.Convert.DBNull
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyCode.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyCode.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyCode.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyCode.ExtendedProperties.Add("Description", "Company Code")
            Me.columnCompanyCode.ExtendedProperties.Add("Length", "50")
            Me.columnCompanyCode.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyCode.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyCode.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyCode.ExtendedProperties.Add("Deklarit.InternalName", "CompanyCode")
            MyBase.Columns.Add(Me.columnCompanyCode)
            Me.columnCompanyName = New DataColumn("CompanyName", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyName.Caption = "Company Name"
            Me.columnCompanyName.MaxLength = 50
            Me.columnCompanyName.DefaultValue = System.Convert.DBNull
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyName.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyName.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyName.ExtendedProperties.Add("Description", "Company Name")
            Me.columnCompanyName.ExtendedProperties.Add("Length", "50")
            Me.columnCompanyName.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyName.ExtendedProperties.Add("Deklarit.InternalName", "CompanyName")
            MyBase.Columns.Add(Me.columnCompanyName)
            Me.columnCompanyABN = New DataColumn("CompanyABN", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyABN.Caption = "Company ABN"
            Me.columnCompanyABN.MaxLength = 50
            Me.columnCompanyABN.DefaultValue = System.Convert.DBNull
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyABN.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyABN.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyABN.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyABN.ExtendedProperties.Add("Description", "Company ABN")
            Me.columnCompanyABN.ExtendedProperties.Add("Length", "50")
            Me.columnCompanyABN.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyABN.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyABN.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyABN.ExtendedProperties.Add("Deklarit.InternalName", "CompanyABN")
            MyBase.Columns.Add(Me.columnCompanyABN)
            ' The Date and Boolean columns get no MaxLength, since it applies only to string
            ' columns.
            Me.columnCompanyDate = New DataColumn("CompanyDate", GetType(Date), "", System.Data.MappingType.Element)
            Me.columnCompanyDate.Caption = "Company Date"
            Me.columnCompanyDate.DefaultValue = System.Convert.DBNull
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyDate.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyDate.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyDate.ExtendedProperties.Add("DeklaritType", "date")
            Me.columnCompanyDate.ExtendedProperties.Add("Description", "Company Date")
            Me.columnCompanyDate.ExtendedProperties.Add("Length", "8")
            Me.columnCompanyDate.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyDate.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyDate.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyDate.ExtendedProperties.Add("Deklarit.InternalName", "CompanyDate")
            MyBase.Columns.Add(Me.columnCompanyDate)
            Me.columnCompanyIsActive = New DataColumn("CompanyIsActive", GetType(Boolean), "", System.Data.MappingType.Element)
            Me.columnCompanyIsActive.Caption = "Company Is Active"
            Me.columnCompanyIsActive.DefaultValue = System.Convert.DBNull
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyIsActive.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyIsActive.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyIsActive.ExtendedProperties.Add("DeklaritType", "boolean")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Description", "Company Is Active")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Length", "1")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyIsActive.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyIsActive.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyIsActive.ExtendedProperties.Add("Deklarit.InternalName", "CompanyIsActive")
            MyBase.Columns.Add(Me.columnCompanyIsActive)
            Me.columnCompanyNote = New DataColumn("CompanyNote", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyNote.Caption = "Company Note"
            Me.columnCompanyNote.MaxLength = 50
            Me.columnCompanyNote.DefaultValue = System.Convert.DBNull
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyNote.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyNote.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyNote.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyNote.ExtendedProperties.Add("Description", "Company Note")
            Me.columnCompanyNote.ExtendedProperties.Add("Length", "50")
            Me.columnCompanyNote.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyNote.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyNote.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyNote.ExtendedProperties.Add("Deklarit.InternalName", "CompanyNote")
            MyBase.Columns.Add(Me.columnCompanyNote)
            ' CompanyTypeName is the only column whose AllowDBNulls string is "true"; all eight
            ' others carry "false".
            Me.columnCompanyTypeName = New DataColumn("CompanyTypeName", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyTypeName.Caption = "Company Type Name"
            Me.columnCompanyTypeName.MaxLength = 50
            Me.columnCompanyTypeName.DefaultValue = System.Convert.DBNull
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Description", "Company Type Name")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Length", "50")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyTypeName.ExtendedProperties.Add("AllowDBNulls", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.InternalName", "CompanyTypeName")
            MyBase.Columns.Add(Me.columnCompanyTypeName)
            Me.columnCompanyWebsite = New DataColumn("CompanyWebsite", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyWebsite.Caption = "Company Website"
            Me.columnCompanyWebsite.MaxLength = 250
            Me.columnCompanyWebsite.DefaultValue = System.Convert.DBNull
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyWebsite.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyWebsite.ExtendedProperties.Add("ReadOnly", "true")
            Me.columnCompanyWebsite.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Description", "Company Website")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Length", "250")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyWebsite.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyWebsite.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyWebsite.ExtendedProperties.Add("Deklarit.InternalName", "CompanyWebsite")
            MyBase.Columns.Add(Me.columnCompanyWebsite)
            ' Table-level metadata strings; like the column ones, they are only stored here.
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "vwCompanies")
            Me.ExtendedProperties.Add("Description", "xCompanies")
            Me.ExtendedProperties.Add("HasOrder", "false")
            Me.ExtendedProperties.Add("OrderAttributes", "")
            Me.ExtendedProperties.Add("Deklarit.NumberOfRows", "0")
        End Sub

        ''' <summary>
        ''' The base handler runs first, so standard RowChanged subscribers are notified before the
        ''' typed event. The check skips building the event argument when no typed handler is
        ''' attached.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The cast of e.Row holds because NewRowFromBuilder makes every row of this table an
            ' xCompaniesRow.
            If (Not (Me.xCompaniesRowChangedEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowChanged(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.xCompaniesRowChangingEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowChanging(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.xCompaniesRowDeletedEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowDeleted(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.xCompaniesRowDeletingEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowDeleting(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))
            End If
        End Sub

    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class xCompaniesRow
        Inherits DataRow

        ''' <summary>
        ''' Typed owner table, captured once at construction; every accessor reaches its column
        ''' through it.
        ''' </summary>
        Private tablexCompanies As xCompaniesDataTable

        ''' <summary>
        ''' Called only through the table's NewRowFromBuilder, so the owning table is already set
        ''' and the cast to xCompaniesDataTable succeeds.
        ''' </summary>
        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tablexCompanies = CType(Me.Table, xCompaniesDataTable)
        End Sub

        ''' <summary>
        ''' Reading a DBNull cell makes the cast throw InvalidCastException, which is rethrown as
        ''' StrongTypingException with the original as inner exception. Callers should test
        ''' IsCompanyIDNull first, because a new row holds DBNull here.
        ''' </summary>
        Public Property CompanyID() As Long
            Get
                ' The other eight properties follow this same pattern, differing only in column
                ' and target type.
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyID because it is DBNull.", e)
                End Try
            End Get
            Set(value As Long)
                Me(Me.tablexCompanies.CompanyIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Checks the cell through the typed column field, so it needs InitVars or InitClass to
        ''' have bound that field.
        ''' </summary>
        Public Function IsCompanyIDNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyIDColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull instead of a typed default, so IsCompanyIDNull then returns True and the
        ''' getter throws.
        ''' </summary>
        Public Sub SetCompanyIDNull()
            Me(Me.tablexCompanies.CompanyIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A string property given Nothing stores a null reference, which the DataColumn treats as
        ''' DBNull; SetCompanyCodeNull gives the same result.
        ''' </summary>
        Public Property CompanyCode() As String
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyCode because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablexCompanies.CompanyCodeColumn) = value
            End Set
        End Property

        Public Function IsCompanyCodeNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyCodeColumn)
        End Function

        Public Sub SetCompanyCodeNull()
            Me(Me.tablexCompanies.CompanyCodeColumn) = System.Convert.DBNull
        End Sub

        Public Property CompanyName() As String
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyName because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablexCompanies.CompanyNameColumn) = value
            End Set
        End Property

        Public Function IsCompanyNameNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyNameColumn)
        End Function

        Public Sub SetCompanyNameNull()
            Me(Me.tablexCompanies.CompanyNameColumn) = System.Convert.DBNull
        End Sub

        Public Property CompanyABN() As String
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyABNColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyABN because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablexCompanies.CompanyABNColumn) = value
            End Set
        End Property

        Public Function IsCompanyABNNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyABNColumn)
        End Function

        Public Sub SetCompanyABNNull()
            Me(Me.tablexCompanies.CompanyABNColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Only the Date value is stored; the column applies no date range or format of its own.
        ''' </summary>
        Public Property CompanyDate() As Date
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyDate because it is DBNull.", e)
                End Try
            End Get
            Set(value As Date)
                Me(Me.tablexCompanies.CompanyDateColumn) = value
            End Set
        End Property

        Public Function IsCompanyDateNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyDateColumn)
        End Function

        Public Sub SetCompanyDateNull()
            Me(Me.tablexCompanies.CompanyDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A row fresh from NewxCompaniesRow holds DBNull here, not False, so this getter throws
        ''' until a value is set.
        ''' </summary>
        Public Property CompanyIsActive() As Boolean
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyIsActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyIsActive because it is DBNull.", e)
                End Try
            End Get
            Set(value As Boolean)
                Me(Me.tablexCompanies.CompanyIsActiveColumn) = value
            End Set
        End Property

        Public Function IsCompanyIsActiveNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyIsActiveColumn)
        End Function

        Public Sub SetCompanyIsActiveNull()
            Me(Me.tablexCompanies.CompanyIsActiveColumn) = System.Convert.DBNull
        End Sub

        Public Property CompanyNote() As String
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyNoteColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyNote because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablexCompanies.CompanyNoteColumn) = value
            End Set
        End Property

        Public Function IsCompanyNoteNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyNoteColumn)
        End Function

        Public Sub SetCompanyNoteNull()
            Me(Me.tablexCompanies.CompanyNoteColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same pattern; the AllowDBNulls string is "true" for this column, but the getter still
        ''' throws on DBNull exactly as the others do.
        ''' </summary>
        Public Property CompanyTypeName() As String
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyTypeNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyTypeName because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablexCompanies.CompanyTypeNameColumn) = value
            End Set
        End Property

        Public Function IsCompanyTypeNameNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyTypeNameColumn)
        End Function

        Public Sub SetCompanyTypeNameNull()
            Me(Me.tablexCompanies.CompanyTypeNameColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Accepts values up to 250 characters, the limit set on this column in InitClass.
        ''' </summary>
        Public Property CompanyWebsite() As String
            Get
                Try
                    Return CType(Me(Me.tablexCompanies.CompanyWebsiteColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value CompanyWebsite because it is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablexCompanies.CompanyWebsiteColumn) = value
            End Set
        End Property

        Public Function IsCompanyWebsiteNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyWebsiteColumn)
        End Function

        Public Sub SetCompanyWebsiteNull()
            Me(Me.tablexCompanies.CompanyWebsiteColumn) = System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class xCompaniesRowChangeEvent
        Inherits EventArgs

        ''' <summary>
        ''' Both fields are set once in the constructor and exposed read-only, so a handler cannot
        ''' change what later handlers see.
        ''' </summary>
        Private eventRow As xCompaniesRow

        Private eventAction As DataRowAction

        ''' <summary>
        ''' The table's On* overrides build one instance per notification from the base event's row
        ''' and action.
        ''' </summary>
        Public Sub New(row As xCompaniesRow, action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As xCompaniesRow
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
End Class
