' A typed DataSet with one table, xCompanyTypes, which has an Int64 CompanyTypeID column and a
' string CompanyTypeName column of at most 50 characters. The parameterless constructor builds the
' schema through InitClass and InitClassBase, then hooks SchemaChanged so that InitVars refreshes
' the cached table field whenever a table or relation is removed. Typed rows read their values
' through column fields cached on their table, so InitVars must re-bind those fields after any
' clone, XML read or deserialization that replaces tables or columns. The XML and serialization
' paths load the schema into a plain DataSet, wrap its table in a typed xCompanyTypesDataTable,
' copy the dataset-level settings, merge the data in and then re-bind. Row events from the base
' DataTable are raised again as typed events that carry an xCompanyTypesRow.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema


#Region "The Company Types DataSet"


<Serializable()> _
Public Class vwCompanyTypesDataSet
	Inherits DataSet

	''' <summary>
	''' Cached typed table behind the xCompanyTypes property. InitClassBase sets it, and InitVars
	''' re-reads it by name from Tables. It is Nothing when a loaded schema has no table named
	''' "xCompanyTypes".
	''' </summary>
	Private tablexCompanyTypes As xCompanyTypesDataTable

	<System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property xCompanyTypes() As xCompanyTypesDataTable
		Get
			Return tablexCompanyTypes
		End Get
	End Property
	''' <summary>
	''' The handlers are attached only after InitClass, so the table that InitClassBase adds never
	''' reaches SchemaChanged. SchemaChanged acts only on removals anyway.
	''' </summary>
	Public Sub New()
		MyBase.New()
		BeginInit()
		InitClass()
		AddHandler MyBase.Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
		AddHandler MyBase.Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
		EndInit()
	End Sub

    ''' <summary>
    ''' The base DataSet reads this property when serializing. IncludeSchema writes the schema along
    ''' with the data, and ExcludeSchema depends on the receiver already having this typed schema.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return _schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            _schemaSerializationMode = value
        End Set
    End Property


    ''' <summary>
    ''' Shadows only to hide the collection from designer serialization; it returns the base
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
    ''' DefaultValue(True) lets designers skip persisting the property while it is True.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EnforceConstraints = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets up the name, namespace, table and the extended properties that InitClass adds.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        BeginInit()
        InitClass()
        EndInit()
    End Sub
    Public Overrides Function Clone() As DataSet
        ' InitVars re-reads the table field by name from the clone's own Tables, so the clone's
        ' typed property and column fields point at the clone's table rather than at anything left
        ' over from base cloning.
        Dim cln As vwCompanyTypesDataSet = CType(MyBase.Clone, vwCompanyTypesDataSet)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False here and in ShouldSerializeRelations keeps designers from persisting tables
    ''' and relations on their own, because InitClass rebuilds them.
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
        ' With the schema included, Reset empties this instance so the payload alone defines the
        ' tables. The payload is read into a plain DataSet first, then copied in.
        If DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema Then
            Reset()
            Dim ds As New DataSet()
            ds.ReadXml(reader)
            If Not (ds.Tables("xCompanyTypes") Is Nothing) Then
                ' The copy constructor takes only table-level settings and no columns, so the
                ' typed table starts empty. The Merge below adds its columns and rows by name.
                Me.Tables.Add(New xCompanyTypesDataTable(ds.Tables("xCompanyTypes")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings in every column or table that this instance lacks.
            ' preserveChanges False lets incoming values replace existing ones.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' This must follow the Merge: the column fields can only bind to columns once the
            ' Merge has created them.
            Me.InitVars()
        Else
            ' Schema is excluded from the payload, so the data is read into the existing typed
            ' table. The extended properties added in InitClass are kept.
            Me.ReadXml(reader)
            ' Re-binding keeps the cached table and column fields matched to whatever Tables holds
            ' after the read.
            Me.InitVars()
        End If
    End Sub

    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema is written to memory and then parsed back as an XmlSchema object. Without the
        ' Position reset to 0 the reader would start at the end of the stream.
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    Friend Sub InitVars()
        ' Shorthand for a full re-bind of the table field and of the table's column fields.
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' With initTable False only the dataset's table field is re-read. The binary deserialization
    ''' path uses this because each typed table there runs its own serialization constructor, which
    ''' already binds its columns.
    ''' </summary>
    Friend Sub InitVars(ByVal initTable As Boolean)
        ' CType yields Nothing when the table is absent, but throws InvalidCastException when a
        ' table of that name exists and is not an xCompanyTypesDataTable.
        Me.tablexCompanyTypes = CType(Me.Tables("xCompanyTypes"), xCompanyTypesDataTable)
        If (initTable = True) Then
            If (Not (Me.tablexCompanyTypes) Is Nothing) Then
                Me.tablexCompanyTypes.InitVars()
            End If
        End If
    End Sub

	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
		' Add and Refresh are ignored. Only removals can leave the cached field pointing at a
		' table that is no longer in Tables.
		If e.Action = CollectionChangeAction.Remove Then
			InitVars()
		End If
	End Sub

	''' <summary>
	''' Adds this dataset's schema to xs and returns a complex type whose only content is an xs:any
	''' in the dataset's namespace, so that content is checked against the added schema. Each call
	''' builds a new vwCompanyTypesDataSet just to read its schema and namespace.
	''' </summary>
	Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
		Dim ds As New vwCompanyTypesDataSet()
		Dim type As New XmlSchemaComplexType()
		Dim sequence As New XmlSchemaSequence()
		xs.Add(ds.GetSchemaSerializable)
		Dim any As New XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
        type.Particle = sequence
        Return type
	End Function

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing False stops the base from building the schema itself; the steps below do that.
        MyBase.New(info, context, False)
        ' In binary form the tables arrive already deserialized as typed tables, so only the
        ' dataset's table field needs re-binding before the handlers are attached.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
            Return
        End If
        ' The schema travels as an XML string under the "XmlSchema" key and is parsed by both
        ' branches below.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' This branch mirrors ReadXmlSerializable: build the schema in a plain DataSet, wrap the
        ' table in a typed table, copy the settings, merge and re-bind.
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not (ds.Tables("xCompanyTypes") Is Nothing) Then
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
            ' With the schema excluded, the string is read straight into this instance's existing
            ' schema.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Rows are loaded only after the schema steps, because the data must land in tables and
        ' columns that already exist.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler1
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
    End Sub

	Private Sub InitClass()
        Me.InitClassBase()
        ' ExtendedProperties.Add throws on a key that is already present, so InitClass works only
        ' on an instance whose ExtendedProperties lack these keys.
        ExtendedProperties.Add("DataAdapterName", "vwCompanyTypesDataAdapter")
        ExtendedProperties.Add("BigImage", " ")
        ExtendedProperties.Add("SmallImage", " ")
        ExtendedProperties.Add("Image", " ")
        ExtendedProperties.Add("Deklarit.PermissionBaseId", "2029")
        ExtendedProperties.Add("DataSetName", "vwCompanyTypesDataSet")
        ExtendedProperties.Add("DataAdapterInterfaceName", "IvwCompanyTypesDataAdapter")
        ExtendedProperties.Add("ObjectName", "vwCompanyTypes")
        ExtendedProperties.Add("ObjectDescription", "vwCompanyTypes")
        ExtendedProperties.Add("ObjectType", "DataProvider")
        ExtendedProperties.Add("ObjectPath", "\DataProviders")
        ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
        ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        ExtendedProperties.Add("CachePriority", "Medium")
        ExtendedProperties.Add("DefaultBusinessComponent", "xCompanyTypes")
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
        Me.DataSetName = "vwCompanyTypesDataSet"
        Me.Namespace = "http://www.tempuri.org/vwCompanyTypes"

        ' The field is set before Tables.Add so the typed property is usable as soon as the table
        ' is in the collection.
        Me.tablexCompanyTypes = New xCompanyTypesDataTable
        Me.Tables.Add(tablexCompanyTypes)
    End Sub



	<Serializable()> _
	Public Class xCompanyTypesDataTable
		Inherits DataTable
		Implements System.Collections.IEnumerable

		''' <summary>
		''' Column fields that the typed row properties read through. They stay Nothing until
		''' InitClass or InitVars sets them.
		''' </summary>
		Private columnCompanyTypeID As DataColumn
		Private columnCompanyTypeName As DataColumn
		Public Sub New()
			MyBase.New()
            TableName = "xCompanyTypes"
			BeginInit()
            InitClass()
			EndInit()
		End Sub
        ''' <summary>
        ''' Used when wrapping a table taken from a plain DataSet. It copies case sensitivity,
        ''' locale and namespace only where the source table differs from its own DataSet; otherwise
        ''' this table inherits them from the DataSet it joins. For example, a source table with
        ''' CaseSensitive True inside a DataSet with False gets True set here. It copies no columns
        ''' or rows, and the source table must belong to a DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their culture names, so two CultureInfo objects for the same
            ' culture count as equal.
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

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal index As Integer) As xCompanyTypesRow
			Get
				' A negative or too-large index throws from Rows. A row that is not an
				' xCompanyTypesRow makes the cast throw InvalidCastException.
				Return CType(Rows(index), xCompanyTypesRow)
			End Get
		End Property

		Public Overloads Sub AddxCompanyTypesRow(ByVal row As xCompanyTypesRow)
			Rows.Add(row)
		End Sub
		Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return Me.Rows.GetEnumerator
		End Function
		Public Overrides Function Clone() As DataTable
			' Same re-binding reason as the dataset's Clone: the column fields are re-read by name
			' from the clone's own Columns.
			Dim cln As xCompanyTypesDataTable = CType(MyBase.Clone, xCompanyTypesDataTable)
			cln.InitVars()
			Return cln
		End Function

		Public Function NewxCompanyTypesRow() As xCompanyTypesRow
			' NewRow goes through the NewRowFromBuilder override, so the cast always finds an
			' xCompanyTypesRow.
			Return CType(Me.NewRow, xCompanyTypesRow)
		End Function
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xCompanyTypesRow(builder)
		End Function

		''' <summary>
		''' Tells the base DataTable which row type to use when it creates arrays of rows, so those
		''' arrays hold xCompanyTypesRow.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xCompanyTypesRow)
		End Function
		Public Sub RemovexCompanyTypesRow(ByVal row As xCompanyTypesRow)
			Rows.Remove(row)
		End Sub
		''' <summary>
		''' Registers the dataset schema in xs and describes the table as any number of lax schema
		''' elements followed by one required diffgram element. The namespace and tableTypeName
		''' attributes are fixed values. A MaxOccurs of Decimal.MaxValue is how System.Xml.Schema
		''' expresses "unbounded".
		''' </summary>
		Public Shared Function GetTypedTableSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
			Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
			Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            Dim ds As vwCompanyTypesDataSet = New vwCompanyTypesDataSet()
            xs.Add(ds.GetSchemaSerializable())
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

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' The base constructor rebuilds the columns from the serialized state, so the column
            ' fields are bound by name afterwards.
            InitVars()
        End Sub

		Public ReadOnly Property CompanyTypeIDColumn() As DataColumn
			Get
				Return Me.columnCompanyTypeID
			End Get
		End Property

		Public ReadOnly Property CompanyTypeNameColumn() As DataColumn
			Get
				Return Me.columnCompanyTypeName
			End Get
		End Property

		''' <summary>
		''' Typed events are raised after the base handlers run, from the OnRow* overrides at the
		''' end of this class.
		''' </summary>
		Public Event xCompanyTypesRowChanged As xCompanyTypesRowChangeEventHandler
		Public Event xCompanyTypesRowChanging As xCompanyTypesRowChangeEventHandler
		Public Event xCompanyTypesRowDeleted As xCompanyTypesRowChangeEventHandler
		Public Event xCompanyTypesRowDeleting As xCompanyTypesRowChangeEventHandler

		Public Overloads Function AddxCompanyTypesRow(ByVal companyTypeID As Long, ByVal companyTypeName As String) As xCompanyTypesRow
			Dim rowxCompanyTypesRow As xCompanyTypesRow = CType(Me.NewRow, xCompanyTypesRow)
			' ItemArray fills the columns by position, so the values must stay in column order: ID
			' first, then name.
			rowxCompanyTypesRow.ItemArray = New Object() {companyTypeID, companyTypeName}
			Me.Rows.Add(rowxCompanyTypesRow)
			Return rowxCompanyTypesRow
		End Function


		''' <summary>
		''' A column missing from Columns leaves its field Nothing, and any later row property that
		''' uses that field then fails.
		''' </summary>
		Friend Sub InitVars()
			Me.columnCompanyTypeID = Me.Columns("CompanyTypeID")
			Me.columnCompanyTypeName = Me.Columns("CompanyTypeName")
		End Sub


		''' <summary>
		''' Calling this a second time on the same table throws DuplicateNameException, because the
		''' column names are already taken.
		''' </summary>
		Public Sub InitClass()
            Me.columnCompanyTypeID = New DataColumn("CompanyTypeID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnCompanyTypeID.Caption = "Company Type ID"
            ' New rows start with DBNull here. Reading CompanyTypeID from such a row throws
            ' StrongTypingException until a value is assigned.
            Me.columnCompanyTypeID.DefaultValue = Convert.DBNull
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnCompanyTypeID.ExtendedProperties.Add("Deklarit.RelevantData", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnCompanyTypeID.ExtendedProperties.Add("IsKey", "false")
            Me.columnCompanyTypeID.ExtendedProperties.Add("ReadOnly", "true")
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
            Columns.Add(Me.columnCompanyTypeID)

            Me.columnCompanyTypeName = New DataColumn("CompanyTypeName", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnCompanyTypeName.Caption = "Company Type Name"
            ' DataTable enforces MaxLength when a value is set, so storing a 51-character name
            ' throws.
            Me.columnCompanyTypeName.MaxLength = 50
            Me.columnCompanyTypeName.DefaultValue = Convert.DBNull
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
            Me.columnCompanyTypeName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnCompanyTypeName.ExtendedProperties.Add("Deklarit.InternalName", "CompanyTypeName")
            Columns.Add(Me.columnCompanyTypeName)
            ExtendedProperties.Add("ParentLvl", "")
            ExtendedProperties.Add("LevelName", "vwCompanyTypes")
            ExtendedProperties.Add("Description", "xCompanyTypes")
            ExtendedProperties.Add("HasOrder", "false")
            ExtendedProperties.Add("OrderAttributes", "")
            ExtendedProperties.Add("Deklarit.NumberOfRows", "0")
        End Sub
		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The cast succeeds because the table only creates xCompanyTypesRow instances (see
            ' NewRowFromBuilder).
            RaiseEvent xCompanyTypesRowChanged(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
        End Sub
		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent xCompanyTypesRowChanging(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
        End Sub
		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent xCompanyTypesRowDeleted(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
        End Sub
		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent xCompanyTypesRowDeleting(Me, New xCompanyTypesRowChangeEvent(CType(e.Row, xCompanyTypesRow), e.Action))
        End Sub

	End Class

	Public Class xCompanyTypesRow
		Inherits DataRow

		Private tablexCompanyTypes As xCompanyTypesDataTable

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			' The builder has already attached the row to its table, so the typed table reference
			' can be cached at construction.
			Me.tablexCompanyTypes = CType(Me.Table, xCompanyTypesDataTable)
		End Sub

		Public Property CompanyTypeID() As Long
			Get
				Try
					' A DBNull value fails the cast with InvalidCastException, which is rethrown
					' as StrongTypingException. Callers should check IsCompanyTypeIDNull first on
					' a row whose ID may be unset.
					Return CType(Me(Me.tablexCompanyTypes.CompanyTypeIDColumn), Long)
				Catch e As InvalidCastException
					Throw New StrongTypingException("Cannot get value CompanyTypeID because it is DBNull.", e)
				End Try
			End Get
			Set(ByVal Value As Long)
				Me(Me.tablexCompanyTypes.CompanyTypeIDColumn) = Value
			End Set
		End Property
		Public Function IsCompanyTypeIDNull() As Boolean
			Return Me.IsNull(Me.tablexCompanyTypes.CompanyTypeIDColumn)
		End Function
		Public Sub SetCompanyTypeIDNull()
			' Writes DBNull, after which the typed getter throws until a new value is set.
			Me(Me.tablexCompanyTypes.CompanyTypeIDColumn) = System.Convert.DBNull
		End Sub


		Public Property CompanyTypeName() As String
			Get
				Try
					' As with CompanyTypeID, a DBNull value surfaces as StrongTypingException, so
					' IsCompanyTypeNameNull is the check to make before reading.
					Return CType(Me(Me.tablexCompanyTypes.CompanyTypeNameColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("Cannot get value CompanyTypeName because it is DBNull.", e)
				End Try
			End Get
			Set(ByVal Value As String)
				Me(Me.tablexCompanyTypes.CompanyTypeNameColumn) = Value
			End Set
		End Property
		Public Function IsCompanyTypeNameNull() As Boolean
			Return Me.IsNull(Me.tablexCompanyTypes.CompanyTypeNameColumn)
		End Function
		Public Sub SetCompanyTypeNameNull()
			Me(Me.tablexCompanyTypes.CompanyTypeNameColumn) = System.Convert.DBNull
		End Sub

	End Class

	Public Class xCompanyTypesRowChangeEvent
        Inherits EventArgs

        Private eventRow As xCompanyTypesRow
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As xCompanyTypesRow, ByVal action As DataRowAction)
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row() As xCompanyTypesRow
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
    ''' Signature shared by all four typed row events of xCompanyTypesDataTable.
    ''' </summary>
    Public Delegate Sub xCompanyTypesRowChangeEventHandler(ByVal sender As Object, ByVal e As xCompanyTypesRowChangeEvent)

End Class
#End Region
