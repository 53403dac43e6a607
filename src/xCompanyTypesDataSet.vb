' Defines a typed ADO.NET DataSet that holds a single table of company types, with a long ID key,
' a name of at most 50 characters and a show flag. The outer DataSet owns one
' xCompanyTypesDataTable and caches it in a field. The nested table builds its columns and typed
' rows and raises typed row events. Construction, cloning, XML reading and deserialization all end
' by calling InitVars, which rebinds the cached table and column fields to whatever table and
' columns are present by name. Every typed accessor depends on that rebinding. A handler on the
' Tables and Relations collections reruns InitVars whenever an item is removed, so the cached
' table field never keeps pointing at a table that is gone.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Collections
Imports System.Xml
Imports System.Xml.Schema
Imports System.Collections.Generic

<Serializable()> _
Public Class xCompanyTypesDataSet
    Inherits System.Data.DataSet
    Private tablexCompanyTypes As xCompanyTypesDataTable
    ''' <summary>
    ''' Backs the overridden SchemaSerializationMode; it starts as IncludeSchema, which makes the
    ''' deserialization paths rebuild the table from the schema carried in the stream.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    Public Sub New()
        MyBase.New()
        ' InitClass runs between BeginInit and EndInit so the table and its columns are added
        ' while the DataSet is initializing. The SchemaChanged handlers are attached only after
        ' InitClass, so building the initial schema does not trigger them.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xCompanyTypes() As xCompanyTypesDataTable
        Get
            Return Me.tablexCompanyTypes
        End Get
    End Property

    ''' <summary>
    ''' Kept in a private field rather than delegated to the base property; ReadXmlSerializable and
    ''' the deserialization constructor then ask DetermineSchemaSerializationMode which path to
    ''' take.
    ''' </summary>
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to hide the collection from designer serialization; it returns the same base
    ''' collection.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Shadowed so DefaultValue(True) can be declared for designers; reads and writes go straight
    ''' to the base property.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the table, names and the ExtendedProperties entries that InitClass adds.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' The cast works because the base Clone produces an instance of this derived type. InitVars
    ''' then points the cached table field at the clone's own table rather than the source's.
    ''' </summary>
    Public Overrides Function Clone() As System.Data.DataSet
        Dim cln As xCompanyTypesDataSet = CType(MyBase.Clone, xCompanyTypesDataSet)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False here and in ShouldSerializeRelations keeps the Tables and Relations
    ''' collections out of designer serialization; the typed xCompanyTypes property, marked Content,
    ''' is serialized instead.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    Private Function ShouldSerializexCompanyTypes() As Boolean
        Return False
    End Function

    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        ' In IncludeSchema mode the XML is first read into a plain DataSet. A typed table is then
        ' created through the copying constructor, which takes only table-level settings and no
        ' columns. Merge with MissingSchemaAction.Add then adds the columns and rows. Any other
        ' mode reads straight into the schema this instance already has.
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("xCompanyTypes")) Is Nothing) Then
                ' This typed table has no columns yet. The Merge below supplies them, and InitVars
                ' afterwards binds the column fields by name.
                Me.Tables.Add(New xCompanyTypesDataTable(ds.Tables("xCompanyTypes")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge runs after the dataset-level properties are copied, so the merged data is
            ' checked against the source's EnforceConstraints and CaseSensitive settings. The
            ' False argument leaves any existing changes intact.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Required after Merge: it rebinds the cached table and then the table's column
            ' fields, without which the typed row properties would hold no column references.
            Me.InitVars()
        Else
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' The stream is rewound because writing left its position at the end; reading from there
        ' would find no schema.
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' Passing False rebinds only the cached table field and leaves the table's own column fields
    ''' alone. The binary-deserialization path uses this because the table's deserialization
    ''' constructor already ran its InitVars. If no table named xCompanyTypes exists, the field
    ''' becomes Nothing.
    ''' </summary>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tablexCompanyTypes = CType(Me.Tables("xCompanyTypes"), xCompanyTypesDataTable)
        If (initTable = True) Then
            If (Not (Me.tablexCompanyTypes) Is Nothing) Then
                Me.tablexCompanyTypes.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Remove actions matter. After a removal the cached field may refer to a table that is no
    ''' longer in the set, so InitVars looks it up again by name.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Adds this DataSet's schema to the set and returns a complex type whose sequence holds a
    ''' single xs:any, limited to the DataSet's namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As New xCompanyTypesDataSet()
        Dim type As New XmlSchemaComplexType()
        Dim sequence As New XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any As New XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Return type
    End Function

    Public Delegate Sub xCompanyTypesRowChangeEventHandler(ByVal sender As Object, ByVal e As xCompanyTypesRowChangeEvent)

    ''' <summary>
    ''' The False passed to the base constructor stops the base from building the schema itself;
    ''' this constructor chooses how to restore it.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        ' Binary payloads are fully restored by the base constructor, so only the cached fields
        ' and the schema-change handlers need to be set up before returning.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The serialized form carries the schema as an XML string under the XmlSchema key. In
        ' IncludeSchema mode it goes through the same plain-DataSet-then-Merge sequence as
        ' ReadXmlSerializable; otherwise it is read straight into this instance.
        Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(String)))
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("xCompanyTypes")) Is Nothing) Then
                Me.Tables.Add(New xCompanyTypesDataTable(ds.Tables("xCompanyTypes")))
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
        ' The schema must be in place before GetSerializationData loads the rows, because the rows
        ' are read into the tables and columns rebuilt above.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    Private Sub InitClass()
        ' Creates the table and sets the DataSet name and namespace before the extended properties
        ' are recorded.
        Me.InitClassBase()
        ' ExtendedProperties.Add throws on a duplicate key, so InitClass may run only once per
        ' instance.
        Me.ExtendedProperties.Add("DataAdapterName", "xCompanyTypesDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2008")
        Me.ExtendedProperties.Add("DataSetName", "xCompanyTypesDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IxCompanyTypesDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "xCompanyTypes")
        Me.ExtendedProperties.Add("ObjectDescription", "xCompanyTypes")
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
        Me.DataSetName = "xCompanyTypesDataSet"
        Me.Namespace = "http://www.tempuri.org/xCompanyTypes"
        ' The table's parameterless constructor builds all three columns and the primary key, so
        ' the table is complete before it is added.
        Me.tablexCompanyTypes = New xCompanyTypesDataTable()
        Me.Tables.Add(Me.tablexCompanyTypes)
    End Sub

    <Serializable()> _
    Public Class xCompanyTypesDataTable
        Inherits System.Data.DataTable
        Implements System.Collections.IEnumerable

        Private columnCompanyTypeID As System.Data.DataColumn
        Private columnCompanyTypeName As System.Data.DataColumn
        Private columnCompanyTypeShow As System.Data.DataColumn

        Public Sub New()
            MyBase.New()
            Me.TableName = "xCompanyTypes"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies the table-level settings of a table read into a plain DataSet. CaseSensitive,
        ''' Locale and Namespace are copied only when they differ from the source DataSet's values,
        ''' so matching values are left to be inherited from the DataSet this table joins. Locales
        ''' are compared by culture name. Columns and rows are not copied. The source table must
        ''' belong to a DataSet, because its DataSet properties are read.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New(table.TableName)
            If (Not (table.CaseSensitive = table.DataSet.CaseSensitive)) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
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
        ''' Hidden from property browsers; it is simply the number of rows in Rows.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast succeeds because NewRowFromBuilder makes every row of this table an
        ''' xCompanyTypesRow. An index outside 0 to Count - 1 fails in Rows.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As xCompanyTypesRow
            Get
                Return CType(Me.Rows(index), xCompanyTypesRow)
            End Get
        End Property

        Public Overloads Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' As with the DataSet clone, InitVars rebinds the column fields to the cloned table's own
        ''' columns.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As xCompanyTypesDataTable = CType(MyBase.Clone, xCompanyTypesDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The row must come from this table's NewRow or NewxCompanyTypesRow; Rows.Add rejects a
        ''' row that belongs to another table or has already been added.
        ''' </summary>
        Public Sub AddxCompanyTypesRow(ByVal row As xCompanyTypesRow)
            Me.Rows.Add(row)
        End Sub

        Public Function NewxCompanyTypesRow() As xCompanyTypesRow
            Dim rowxCompanyTypesRow As xCompanyTypesRow = CType(Me.NewRow, xCompanyTypesRow)
            Return rowxCompanyTypesRow
        End Function

        ''' <summary>
        ''' This override and GetRowType are what make NewRow and the row collection hand out
        ''' xCompanyTypesRow instances, which every typed cast in this class relies on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New xCompanyTypesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xCompanyTypesRow)
        End Function

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that deletion at once, so the table keeps no
        ''' deleted row for a later update to act on.
        ''' </summary>
        Public Sub RemovexCompanyTypesRow(ByVal row As xCompanyTypesRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' The returned type is a sequence of any number of XML Schema elements, with
        ''' Decimal.MaxValue standing for unbounded, followed by at least one diffgram element. Both
        ''' use lax processing. Two fixed attributes tie the type to this DataSet's namespace and to
        ''' the table type name.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
            Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
            Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            Dim ds As xCompanyTypesDataSet = New xCompanyTypesDataSet()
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
            attribute2.FixedValue = "xCompanyTypesDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' The base constructor restores the columns by name, and InitVars binds the typed
            ' column fields to them.
            Me.InitVars()
        End Sub

        Public ReadOnly Property CompanyTypeIDColumn() As System.Data.DataColumn
            Get
                Return Me.columnCompanyTypeID
            End Get
        End Property

        Public ReadOnly Property CompanyTypeNameColumn() As System.Data.DataColumn
            Get
                Return Me.columnCompanyTypeName
            End Get
        End Property

        Public ReadOnly Property CompanyTypeShowColumn() As System.Data.DataColumn
            Get
                Return Me.columnCompanyTypeShow
            End Get
        End Property

        Public Event xCompanyTypesRowChanged As xCompanyTypesRowChangeEventHandler

        Public Event xCompanyTypesRowChanging As xCompanyTypesRowChangeEventHandler

        Public Event xCompanyTypesRowDeleted As xCompanyTypesRowChangeEventHandler

        Public Event xCompanyTypesRowDeleting As xCompanyTypesRowChangeEventHandler

        ''' <summary>
        ''' The ID is left unset because the column auto-increments: with seed -1 and step -1, the
        ''' first row added this way gets -1 and the second gets -2. A name longer than MaxLength 50
        ''' is rejected.
        ''' </summary>
        Public Function AddxCompanyTypesRow(ByVal companyTypeName As String, _
                        ByVal companyTypeShow As Boolean) As xCompanyTypesRow
            Dim rowxCompanyTypesRow As xCompanyTypesRow = CType(Me.NewRow, xCompanyTypesRow)
            rowxCompanyTypesRow("CompanyTypeName") = companyTypeName
            rowxCompanyTypesRow("CompanyTypeShow") = companyTypeShow
            Me.Rows.Add(rowxCompanyTypesRow)
            Return rowxCompanyTypesRow
        End Function

        ''' <summary>
        ''' Searches on the primary key set in InitClass and returns Nothing when no row has that
        ''' ID.
        ''' </summary>
        Public Function FindByCompanyTypeID(ByVal companyTypeID As Long) As xCompanyTypesRow
            Return CType(Me.Rows.Find(New Object() {companyTypeID}), xCompanyTypesRow)
        End Function

        ''' <summary>
        ''' Looks columns up by name. A column that is missing leaves its field Nothing, and the row
        ''' accessors that use that field then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnCompanyTypeID = Me.Columns("CompanyTypeID")
            Me.columnCompanyTypeName = Me.Columns("CompanyTypeName")
            Me.columnCompanyTypeShow = Me.Columns("CompanyTypeShow")
        End Sub

        ''' <summary>
        ''' Each column is added to Columns only after it is fully configured. The primary key is
        ''' set only after the ID column exists. Calling this again on the same table would add
        ''' columns with names already in use, which Columns.Add rejects.
        ''' </summary>
        Public Sub InitClass()
            Me.columnCompanyTypeID = New System.Data.DataColumn("CompanyTypeID", GetType(Long), "", System.Data.MappingType.Element)
            Me.columnCompanyTypeID.AllowDBNull = False
            Me.columnCompanyTypeID.Caption = "Company Type ID"
            Me.columnCompanyTypeID.Unique = True
            Me.columnCompanyTypeID.AutoIncrement = True
            ' With seed and step both -1, locally created IDs count down from -1 (-1, -2, -3 and
            ' so on). They therefore stay apart from positive IDs held in the table.
            Me.columnCompanyTypeID.AutoIncrementSeed = -1
            Me.columnCompanyTypeID.AutoIncrementStep = -1
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyTypeID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("IsKey", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Description", "Company Type ID")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Length", "12")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyTypeID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnCompanyTypeID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.InternalName", "CompanyTypeID")
            Me.Columns.Add(Me.columnCompanyTypeID)
            Me.columnCompanyTypeName = New System.Data.DataColumn("CompanyTypeName", GetType(String), "", System.Data.MappingType.Element)
            Me.columnCompanyTypeName.AllowDBNull = False
            Me.columnCompanyTypeName.Caption = "Company Type Name"
            Me.columnCompanyTypeName.MaxLength = 50
            ' A DBNull default together with AllowDBNull False means a new row's name starts out
            ' null and must be set before the row can be added. The show column below follows the
            ' same rule.
            Me.columnCompanyTypeName.DefaultValue = System.Convert.DBNull
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyTypeName.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Description", "Company Type Name")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Length", "50")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyTypeName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.InternalName", "CompanyTypeName")
            Me.Columns.Add(Me.columnCompanyTypeName)
            Me.columnCompanyTypeShow = New System.Data.DataColumn("CompanyTypeShow", GetType(Boolean), "", System.Data.MappingType.Element)
            Me.columnCompanyTypeShow.AllowDBNull = False
            Me.columnCompanyTypeShow.Caption = "Company Type Show"
            Me.columnCompanyTypeShow.DefaultValue = System.Convert.DBNull
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("DeklaritType", "boolean")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Description", "Company Type Show")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Length", "1")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Decimals", "0")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyTypeShow.ExtendedProperties.Add("Deklarit.InternalName", "CompanyTypeShow")
            Me.Columns.Add(Me.columnCompanyTypeShow)
            ' Setting the key makes FindByCompanyTypeID possible and enforces the ID's uniqueness
            ' on its own as well.
            Me.PrimaryKey = New System.Data.DataColumn() {Me.columnCompanyTypeID}
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "xCompanyTypes")
            Me.ExtendedProperties.Add("Description", "xCompanyTypes")
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")
        End Sub

        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            ' The base handler runs first, so the untyped RowChanged event fires before the typed
            ' one. The typed event is raised only when it has subscribers, which avoids building
            ' the event object otherwise. The other three overrides follow the same pattern.
            MyBase.OnRowChanged(e)
            If (Not Me.xCompanyTypesRowChangedEvent Is Nothing) Then
                RaiseEvent xCompanyTypesRowChanged(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not Me.xCompanyTypesRowChangingEvent Is Nothing) Then
                RaiseEvent xCompanyTypesRowChanging(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not Me.xCompanyTypesRowDeletedEvent Is Nothing) Then
                RaiseEvent xCompanyTypesRowDeleted(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not Me.xCompanyTypesRowDeletingEvent Is Nothing) Then
                RaiseEvent xCompanyTypesRowDeleting(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
            End If
        End Sub
    End Class

    Public Class xCompanyTypesRow
        Inherits System.Data.DataRow

        Private tablexCompanyTypes As xCompanyTypesDataTable

        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' The owning table is cached once in the row constructor, so each property reaches its
            ' typed column without a cast on every access.
            Me.tablexCompanyTypes = CType(Me.Table, xCompanyTypesDataTable)
        End Sub

        Public Property CompanyTypeID() As Long
            Get
                ' Rows made by NewRow already hold an auto-incremented ID, so this getter has no
                ' DBNull handling like the name and show getters have.
                Return CType(Me(Me.tablexCompanyTypes.CompanyTypeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.tablexCompanyTypes.CompanyTypeIDColumn) = value
            End Set
        End Property

        Public Function IsCompanyTypeIDNull() As Boolean
            Return Me.IsNull(Me.tablexCompanyTypes.CompanyTypeIDColumn)
        End Function

        Public Property CompanyTypeName() As String
            Get
                ' A DBNull value fails the cast and is rethrown as a StrongTypingException with
                ' the original exception as its inner one. Callers that may meet a null should
                ' check IsCompanyTypeNameNull first.
                Try
                    Return CType(Me(Me.tablexCompanyTypes.CompanyTypeNameColumn), String)
                Catch e As InvalidCastException

                    Throw New System.Data.StrongTypingException("Cannot get value CompanyTypeName because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tablexCompanyTypes.CompanyTypeNameColumn) = value
            End Set
        End Property

        Public Function IsCompanyTypeNameNull() As Boolean
            Return Me.IsNull(Me.tablexCompanyTypes.CompanyTypeNameColumn)
        End Function

        Public Sub SetCompanyTypeNameNull()
            ' The column disallows nulls, so the table rejects this value once the row is added or
            ' its edit is committed. The same holds for SetCompanyTypeShowNull.
            Me(Me.tablexCompanyTypes.CompanyTypeNameColumn) = System.Convert.DBNull
        End Sub

        Public Property CompanyTypeShow() As Boolean
            Get
                Try
                    ' As with the name, a DBNull value surfaces as a StrongTypingException rather
                    ' than an InvalidCastException.
                    Return CType(Me(Me.tablexCompanyTypes.CompanyTypeShowColumn), Boolean)
                Catch e As InvalidCastException

                    Throw New System.Data.StrongTypingException("Cannot get value CompanyTypeShow because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tablexCompanyTypes.CompanyTypeShowColumn) = value
            End Set
        End Property

        Public Function IsCompanyTypeShowNull() As Boolean
            Return Me.IsNull(Me.tablexCompanyTypes.CompanyTypeShowColumn)
        End Function

        Public Sub SetCompanyTypeShowNull()
            Me(Me.tablexCompanyTypes.CompanyTypeShowColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction that the table's override handlers pass to the
    ''' four typed row events.
    ''' </summary>
    Public Class xCompanyTypesRowChangeEvent
        Inherits System.EventArgs

        Private eventRow As xCompanyTypesRow
        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As xCompanyTypesRow, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As xCompanyTypesRow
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
End Class
