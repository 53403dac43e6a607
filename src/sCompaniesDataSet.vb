' Defines a typed DataSet holding one table, xCompanies, whose single nullable Int64 column
' CompanyID is read and written through strongly typed row, table and event classes. The
' constructor builds the schema through InitClass and InitClassBase, then attaches SchemaChanged
' so that removing a table or relation re-binds the cached table field through InitVars. Restoring
' from XML or from serialization info follows the same sequence: rebuild or merge the schema, then
' call InitVars so tablexCompanies and the table's columnCompanyID point at the live objects. The
' typed table and row classes rely on those cached fields being current after every schema change.
Option Explicit On 
Option Strict On

''' <summary>
''' Marked serializable so the serialization constructor further down can rebuild the dataset from
''' binary or XML serialization info.
''' </summary>
<System.Serializable()> _
Public Class sCompaniesDataSet
    Inherits DataSet

#Region "Private variables"
    ' Table fields
    Private tablexCompanies As xCompaniesDataTable
    ''' <summary>
    ''' Starts at IncludeSchema and is changed only through the overridden SchemaSerializationMode
    ''' property.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
#End Region

#Region "Public properties"
    ''' <summary>
    ''' Returns the cached field, not a lookup by name, so it is Nothing whenever InitVars last
    ''' found no table called xCompanies.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xCompanies() As xCompaniesDataTable
        Get
            Return Me.tablexCompanies
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' BeginInit and EndInit bracket InitClass so the table and the extended properties are added
    ''' as one initialisation step.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        ' One handler serves both collections, and SchemaChanged reacts only to removals, so
        ' adding tables or relations later leaves the cached field unchanged.
        Dim schemaChangedDelegate As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedDelegate
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedDelegate
        Me.EndInit()
    End Sub
#End Region

#Region "Overridden Properties"
    ''' <summary>
    ''' Stores the mode in a private field, which starts as IncludeSchema.
    ''' </summary>
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization, so the tables are not written out as a collection; the
    ''' typed table is reached through xCompanies.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables()
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations()
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base property only to declare a designer default of True; reads and writes go
    ''' straight to the base DataSet.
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
#End Region

#Region "Overridden methods"
    ''' <summary>
    ''' InitClass runs here, so a dataset built this way has the table and the extended properties
    ''' too.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        BeginInit()
        Me.InitClass()
        EndInit()
    End Sub

    ''' <summary>
    ''' After the base clone, InitVars looks up xCompanies by name in the copy, so the copy's typed
    ''' accessors use its own table and column, not those of this instance.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim ds As sCompaniesDataSet = CType(MyBase.Clone(), sCompaniesDataSet)
        ds.InitVars()
        Return ds
    End Function

    ''' <summary>
    ''' Returning False here and in ShouldSerializeRelations keeps designer serialization from
    ''' writing the tables and relations collections.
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
    ''' The serialization mode found in the reader selects the branch. With IncludeSchema the schema
    ''' is rebuilt from the XML itself; with any other mode the schema built by InitClass is kept
    ''' and only data is read.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        Dim bIsDataSet As Boolean = (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema)

        If bIsDataSet = True Then
            ' Reset removes the existing tables, which fires SchemaChanged for each removal and
            ' leaves the cached table field as Nothing until InitVars runs at the end of this
            ' branch.
            Me.Reset()
            Dim ds As System.Data.DataSet
            ds = New System.Data.DataSet

            ds.ReadXml(reader)

            ' bIsDataSet is reused here to record whether the XML contained a table named
            ' xCompanies.
            bIsDataSet = (ds.Tables("xCompanies") IsNot Nothing)
            If bIsDataSet = True Then
                ' The copy constructor copies only table-level settings and no columns; the
                ' CompanyID column arrives through the Merge below.
                Me.Tables.Add(New xCompaniesDataTable(ds.Tables("xCompanies")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings in the columns and rows of every table in the XML,
            ' including tables other than xCompanies, which are added as plain DataTables.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Without this call columnCompanyID would still be Nothing, because the typed table
            ' was created without columns, and every row accessor would fail.
            Me.InitVars()
        Else
            ' The entries added by InitClass are kept.
            Me.ReadXml(reader)
            ' Re-binds the cached table and column fields after the read, so the typed accessors
            ' point at the live table and column.
            Me.InitVars()
        End If
    End Sub

    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema is written into memory and then parsed back, which turns the dataset's schema
        ' into an XmlSchema object.
        Dim stream As New System.IO.MemoryStream()

        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' The writer leaves the stream positioned at its end; rewinding to 0 lets the reader parse
        ' the schema from the start.
        stream.Position = 0

        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function
#End Region

#Region "Initializations"

    ''' <summary>
    ''' The parameterless overload re-binds both the dataset's table field and the table's column
    ''' field.
    ''' </summary>
    Friend Sub InitVars()
        InitVars(True)
    End Sub

    Friend Sub InitVars(ByVal initTable As Boolean)
        ' CType of a missing table yields Nothing, so after the table is removed or renamed the
        ' field is Nothing rather than an exception being thrown.
        Me.tablexCompanies = CType(MyBase.Tables("xCompanies"), xCompaniesDataTable)

        If initTable = True Then
            If Me.tablexCompanies IsNot Nothing Then
                Me.tablexCompanies.InitVars()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs for changes to the Tables and Relations collections. Only removals matter: for example,
    ''' Tables.Remove("xCompanies") raises Remove, InitVars finds no table by that name, and the
    ''' xCompanies property then returns Nothing.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Creates a throwaway instance only to obtain its schema, adds that schema to the set, and
    ''' returns a type whose content is a single xs:any in the dataset's namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As sCompaniesDataSet = New sCompaniesDataSet()
        Dim type As New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As New System.Xml.Schema.XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As New System.Xml.Schema.XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function
#End Region

#Region "Serialization Constructors"

    ''' <summary>
    ''' Restores the dataset from serialization info. Binary payloads already carry the tables, so
    ''' only the fields and handlers are set up; XML payloads carry a schema string that is applied
    ''' first, after which GetSerializationData loads the rows.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing False tells the base constructor not to build the schema itself, since this
        ' constructor applies it below.
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            ' False re-binds only the dataset's table field and skips the table's own InitVars.
            Me.InitVars(False)
            Dim schemaChangedDelegate As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedDelegate
            AddHandler Me.Relations.CollectionChanged, schemaChangedDelegate
            Return
        End If

        ' Under the XML path the schema text is stored under the key XmlSchema.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)

        ' Mirrors the IncludeSchema branch of ReadXmlSerializable: build a plain dataset from the
        ' schema, copy the typed table and the dataset settings, merge, then re-bind.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then

            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            ' If the schema has no xCompanies table, no typed table is added, and the Merge below
            ' still brings in whatever tables the schema does define.
            If (Not (ds.Tables("xCompanies")) Is Nothing) Then
                Me.Tables.Add(New xCompaniesDataTable(ds.Tables("xCompanies")))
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
            ' In this branch the schema is read straight into this instance, on top of the schema
            ' that already exists.
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))

        End If

        ' Data is loaded only after the schema is in place, because the rows need their columns to
        ' exist.
        Me.GetSerializationData(info, context)
        Dim schemaChangedDelegate2 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedDelegate2
        AddHandler Me.Relations.CollectionChanged, schemaChangedDelegate2
    End Sub
#End Region

#Region "Private initialization functions"
    ''' <summary>
    ''' Adds the table first and then the dataset-level extended properties. Each Add throws if its
    ''' key is already present, so InitClass can run only once on a given instance.
    ''' </summary>
    Private Sub InitClass()
        Me.InitClassBase()
        ' These entries are metadata strings kept in ExtendedProperties; the code in this class
        ' only adds them and never reads them back.
        Me.ExtendedProperties.Add("DataAdapterName", "sCompaniesDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2035")
        Me.ExtendedProperties.Add("DataSetName", "sCompaniesDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IsCompaniesDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "sCompanies")
        Me.ExtendedProperties.Add("ObjectDescription", "sCompanies")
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
    ''' Sets the dataset name and XML namespace before adding the table, so the table's namespace is
    ''' compared against the dataset's value from then on.
    ''' </summary>
    Private Sub InitClassBase()
        Me.DataSetName = "sCompaniesDataSet"
        Me.Namespace = "http://www.tempuri.org/sCompanies"
        ' Table setup
        Me.tablexCompanies = New xCompaniesDataTable()
        ' The constructor attaches SchemaChanged only after this Add, and the handler ignores
        ' additions anyway.
        Me.Tables.Add(Me.tablexCompanies)

    End Sub
#End Region

#Region "Table classes"

    ''' <summary>
    ''' Typed DataTable for the xCompanies rows. It creates xCompaniesRow instances through
    ''' NewRowFromBuilder and re-raises the base row events as typed events.
    ''' </summary>
    <System.Serializable()> _
    Public Class xCompaniesDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Cached reference to the CompanyID column. InitClass sets it when it creates the column,
        ''' and InitVars resets it by name after a clone, merge or deserialization.
        ''' </summary>
        Private columnCompanyID As DataColumn

        ''' <summary>
        ''' Builds a complete table, with its name, column and extended properties, inside BeginInit
        ''' and EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "xCompanies"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an untyped table but no columns or rows; callers merge
        ''' those in afterwards.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New(table.TableName)

            ' Case sensitivity, Locale and Namespace are copied only when they differ from the
            ' source's dataset; otherwise the table keeps following the dataset it is later added
            ' to.
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix, MinimumCapacity and DisplayExpression are copied unconditionally.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression

        End Sub

        ''' <summary>
        ''' Browsable(False) keeps Count out of property grids.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count

            End Get

        End Property

        ''' <summary>
        ''' The cast succeeds for rows created through NewRow, because NewRowFromBuilder always
        ''' builds xCompaniesRow; an index outside 0 to Count minus 1 fails in Rows.
        ''' </summary>
        Public Overloads Default ReadOnly Property Item(ByVal index As Integer) As xCompaniesRow
            Get
                Return CType(Me.Rows(index), xCompaniesRow)

            End Get
        End Property

        ''' <summary>
        ''' These four events are raised from the OnRow overrides below, each after the base
        ''' DataTable event of the same kind.
        ''' </summary>
        Public Event xCompaniesRowChanged As xCompaniesRowChangeEventHandler

        Public Event xCompaniesRowChanging As xCompaniesRowChangeEventHandler

        Public Event xCompaniesRowDeleted As xCompaniesRowChangeEventHandler

        Public Event xCompaniesRowDeleting As xCompaniesRowChangeEventHandler

        ''' <summary>
        ''' Enumerates the DataRow objects of Rows, which lets the table be used directly in a For
        ''' Each loop.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator

        End Function

        ''' <summary>
        ''' InitVars rebinds columnCompanyID to the clone's own CompanyID column.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim t As xCompaniesDataTable = CType(MyBase.Clone(), xCompaniesDataTable)
            t.InitVars()
            Return t
        End Function

        ''' <summary>
        ''' The row must come from NewxCompaniesRow on this table; Rows.Add rejects a row that
        ''' belongs to a different table.
        ''' </summary>
        Public Overloads Sub AddxCompaniesRow(ByVal row As xCompaniesRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' NewRow calls NewRowFromBuilder, so the cast to xCompaniesRow holds.
        ''' </summary>
        Public Function NewxCompaniesRow() As xCompaniesRow
            Dim r As xCompaniesRow = CType(Me.NewRow, xCompaniesRow)
            Return r
        End Function

        ''' <summary>
        ''' Called by the base class for every new row, which is what makes all rows of this table
        ''' typed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New xCompaniesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xCompaniesRow)
        End Function

        Public Sub RemovexCompaniesRow(ByVal row As xCompaniesRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Builds the schema type for this table alone: an optional and repeatable xs:any in the
        ''' XML Schema namespace, a required xs:any in the diffgram namespace, and fixed attributes
        ''' naming the dataset namespace and the table type.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType

            Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
            Dim ds As sCompaniesDataSet = New sCompaniesDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            ' MinOccurs 0 with MaxOccurs Decimal.MaxValue allows any number of schema elements,
            ' including none.
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            ' MinOccurs is 1 and MaxOccurs keeps its default of 1, so exactly one diffgram element
            ' is expected.
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)

            ' FixedValue takes the namespace of a freshly built dataset, which is the value set in
            ' InitClassBase.
            Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)

            Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "xCompaniesDataTable"
            type.Attributes.Add(attribute2)

            type.Particle = sequence
            Return type

        End Function


        ' Get Typed Table Schema() ends here

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the columns; InitVars then re-binds columnCompanyID by
            ' name.
            MyBase.New(info, context)
            Me.InitVars()

        End Sub

        ''' <summary>
        ''' Returns Nothing until InitClass or InitVars has run on a table that has a CompanyID
        ''' column.
        ''' </summary>
        Public ReadOnly Property CompanyIDColumn() As DataColumn
            Get
                Return Me.columnCompanyID

            End Get

        End Property

        ''' <summary>
        ''' ItemArray is filled by position, so the single value lands in CompanyID. For example,
        ''' AddxCompaniesRow(42) adds and returns a row whose CompanyID is 42.
        ''' </summary>
        Public Overloads Function AddxCompaniesRow(ByVal companyID As Long) As xCompaniesRow
            Dim rowxCompaniesRow As xCompaniesRow = CType(Me.NewRow, xCompaniesRow)
            rowxCompaniesRow.ItemArray = New Object() {companyID}

            Me.Rows.Add(rowxCompaniesRow)
            Return rowxCompaniesRow

        End Function

        ''' <summary>
        ''' Lookup by name returns Nothing if the table has no CompanyID column, for example a typed
        ''' table that has just been created from an untyped one and has not been merged yet.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnCompanyID = Me.Columns("CompanyID")
        End Sub

        Public Sub InitClass()
            ' The column is Int64, matching the Long type of the row property, with no expression
            ' and mapped as an XML element.
            Me.columnCompanyID = New DataColumn("CompanyID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnCompanyID.Caption = "Company ID"
            ' A new row therefore holds DBNull in CompanyID until a value is assigned, and
            ' IsCompanyIDNull returns True for it.
            Me.columnCompanyID.DefaultValue = Convert.DBNull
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
            Me.Columns.Add(Me.columnCompanyID)

            ' Table-level metadata entries; like those on the column, they are only added here and
            ' not read anywhere in this class.
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "sCompanies")
            Me.ExtendedProperties.Add("Description", "xCompanies")
            Me.ExtendedProperties.Add("HasOrder", "false")
            Me.ExtendedProperties.Add("OrderAttributes", "")
            Me.ExtendedProperties.Add("Deklarit.NumberOfRows", "0")
        End Sub

        ''' <summary>
        ''' The base handler runs first, so plain RowChanged subscribers are notified before the
        ''' typed xCompaniesRowChanged subscribers.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The backing field of the event is checked so that no event object is allocated when
            ' nobody is subscribed; the other three overrides follow the same pattern.
            If (Not (Me.xCompaniesRowChangedEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowChanged(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))

            End If

        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.xCompaniesRowChangingEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowChanging(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))

            End If

        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.xCompaniesRowDeletedEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowDeleted(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))

            End If

        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.xCompaniesRowDeletingEvent) Is Nothing) Then
                RaiseEvent xCompaniesRowDeleting(Me, New xCompaniesRowChangeEvent(CType(e.Row, xCompaniesRow), e.Action))

            End If

        End Sub
    End Class
#End Region

#Region "Row & RowEvent classes"

    ''' <summary>
    ''' Typed row exposing CompanyID as Long, with helpers to test for and set DBNull.
    ''' </summary>
    Public Class xCompaniesRow
        Inherits DataRow
        ''' <summary>
        ''' Cached when the row is built, so every accessor reads its column through this table's
        ''' CompanyIDColumn.
        ''' </summary>
        Private tablexCompanies As xCompaniesDataTable

        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablexCompanies = CType(Me.Table, xCompaniesDataTable)

        End Sub

        ''' <summary>
        ''' Reading a DBNull value makes the cast to Long throw, and the getter turns that into a
        ''' StrongTypingException; the setter stores the Long directly.
        ''' </summary>
        Public Property CompanyID() As Long
            Get
                Try

                    Return CType(Me(Me.tablexCompanies.CompanyIDColumn), Long)
                Catch e As InvalidCastException
                    ' Only InvalidCastException is wrapped; any other failure from the row indexer
                    ' passes through unchanged.
                    Throw New StrongTypingException("Cannot get value CompanyID because it is DBNull.", e)

                End Try

            End Get
            Set(ByVal value As Long)
                Me(Me.tablexCompanies.CompanyIDColumn) = value

            End Set

        End Property

        ''' <summary>
        ''' Use this before reading CompanyID on new rows, whose default value is DBNull.
        ''' </summary>
        Public Function IsCompanyIDNull() As Boolean
            Return Me.IsNull(Me.tablexCompanies.CompanyIDColumn)

        End Function

        ''' <summary>
        ''' Stores DBNull, after which reading CompanyID throws until a value is assigned.
        ''' </summary>
        Public Sub SetCompanyIDNull()
            Me(Me.tablexCompanies.CompanyIDColumn) = Convert.DBNull

        End Sub
    End Class

    ''' <summary>
    ''' Event arguments that carry the typed row and the DataRowAction from the base event.
    ''' </summary>
    Public Class xCompaniesRowChangeEvent
        Inherits EventArgs
        Private eventRow As xCompaniesRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As sCompaniesDataSet.xCompaniesRow, ByVal action As DataRowAction)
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

    ''' <summary>
    ''' Signature shared by all four typed row events of xCompaniesDataTable.
    ''' </summary>
    Public Delegate Sub xCompaniesRowChangeEventHandler(ByVal sender As Object, ByVal e As sCompaniesDataSet.xCompaniesRowChangeEvent)
#End Region

End Class
