' Holds one typed table, xPrivileges, whose three columns are an auto-numbered Long key
' PrivilegeID, a required Integer PrivilegeLevel and a required String PrivilegeDescription of at
' most 50 characters. The outer set builds the table in its constructor through InitClass and
' InitClassBase and caches it in tablexPrivileges. Whenever Tables may hold a different instance
' (after Clone, XML reads, deserialization or a table or relation removal), InitVars re-reads that
' field and the table's column fields by name. The table makes xPrivilegesRow objects through
' NewRowFromBuilder, and each row reaches its values through the cached column fields. The table
' also re-raises the base row events with xPrivilegesRowChangeEvent arguments.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml


''' <summary>
''' Together with the protected SerializationInfo constructor below, this attribute lets the set go
''' through runtime serialization, in either binary or XML form.
''' </summary>
<Serializable()> _
Public Class xPrivilegesDataSet
    Inherits DataSet


    ''' <summary>
    ''' Points at the member of Tables named "xPrivileges". InitVars sets it to Nothing if the data
    ''' read in had no such table, so callers of the xPrivileges property must allow for Nothing.
    ''' </summary>
    Private tablexPrivileges As xPrivilegesDataTable

    ''' <summary>
    ''' BeginInit and EndInit bracket the schema setup. SchemaChanged is attached only after
    ''' InitClass, so adding the table during setup never reaches the handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()

    End Sub

    ''' <summary>
    ''' The overridden property below returns this value. The base DataSet reads that property when
    ''' it serializes itself, and IncludeSchema makes the schema travel with the data.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property


    ''' <summary>
    ''' Tables and Relations are shadowed only to carry the Hidden designer attribute; both return
    ''' the base collections unchanged.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Passes straight through to the base. The DefaultValue attribute only tells designers that
    ''' True needs no persisting.
    ''' </summary>
    <DefaultValue(True)> _
    Public Shadows Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached field rather than looking the table up in Tables, so it is only as
    ''' current as the last InitVars or InitClassBase call.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xPrivileges() As xPrivilegesDataTable
        Get
            Return Me.tablexPrivileges
        End Get
    End Property

    ''' <summary>
    ''' Repeats the constructor's schema setup but attaches no SchemaChanged handler. Because
    ''' InitClass adds extended properties with Add, it must not run twice on the same instance.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' The base copy holds its own table instance, so InitVars repoints the clone's cached fields
    ''' at that copy instead of leaving them on stale or empty references.
    ''' </summary>
    Public Overrides Function Clone() As DataSet
        Dim cln As xPrivilegesDataSet = CType(MyBase.Clone, xPrivilegesDataSet)
        cln.InitVars()
        Return cln
    End Function

    ''' <summary>
    ''' Returning False from these three functions keeps designers from persisting the collections
    ''' and the table as content.
    ''' </summary>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    Private Function ShouldSerializexPrivileges() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reads this set through its XML serialization path. The IncludeSchema branch rebuilds the
    ''' schema from the stream, while the other branch keeps the one built by the constructor.
    ''' </summary>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears the constructor-built table; without it, adding a second table named
            ' "xPrivileges" would fail on the duplicate name.
            Me.Reset()
            Dim ds As DataSet = New DataSet
            ds.ReadXml(reader)
            ' The new typed table copies only metadata from the loaded one and has no columns yet.
            ' The Merge below adds the columns and rows. If the stream has no "xPrivileges" table,
            ' Merge brings in whatever tables it holds as plain DataTables, and InitVars leaves
            ' the field Nothing.
            If (Not (ds.Tables("xPrivileges")) Is Nothing) Then
                Me.Tables.Add(New xPrivilegesDataTable(ds.Tables("xPrivileges")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            ' Set-level properties are copied before Merge, so the merged rows are checked under
            ' the stream's own constraint setting.
            Me.EnforceConstraints = ds.EnforceConstraints
            ' With preserveChanges False, incoming values overwrite matching rows.
            ' MissingSchemaAction.Add creates any columns or tables the typed set lacks.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' In this branch the schema built by the constructor is kept and only data is read.
            ' The extended properties are kept too, since the stream carries none.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Writes the current schema to memory and reads it back as an XmlSchema object. The rewind to
    ''' position 0 is required, because otherwise the reader would start at the end of the stream
    ''' and find nothing.
    ''' </summary>
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As MemoryStream = New MemoryStream
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' Shorthand that refreshes both the set's table field and the table's column fields.
    ''' </summary>
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' If a table named "xPrivileges" exists but is a plain DataTable, the CType throws
    ''' InvalidCastException; if it is absent, the field becomes Nothing. A False argument skips the
    ''' column refresh, which the binary deserialization path relies on after the table has restored
    ''' its own fields.
    ''' </summary>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tablexPrivileges = CType(Me.Tables("xPrivileges"), xPrivilegesDataTable)
        If (initTable = True) Then
            If (Not (Me.tablexPrivileges) Is Nothing) Then
                Me.tablexPrivileges.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only removals refresh the cache. Additions are picked up only by the explicit InitVars calls
    ''' after Clone, reads and deserialization.
    ''' </summary>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Builds a throwaway set, adds its schema to xs and returns a complex type whose sequence
    ''' holds a single wildcard element in the set's namespace. Calling it therefore runs a full
    ''' constructor each time.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As xPrivilegesDataSet = New xPrivilegesDataSet
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function

    ''' <summary>
    ''' Passing False tells the base constructor not to build the schema itself, so each branch
    ''' below has to supply the schema before any data arrives.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, False)
        ' In binary form the base has already restored the tables, so only the cached set field is
        ' re-read, and the handlers are attached afterwards.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
        Else
            ' The XML form stores the schema as a string under the "XmlSchema" entry. The
            ' IncludeSchema branch mirrors ReadXmlSerializable, except that here the plain set
            ' reads schema only, so Merge adds columns but no rows.
            Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(String)))
            If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
                Dim ds As DataSet = New DataSet
                ds.ReadXmlSchema(New XmlTextReader(New StringReader(strSchema)))
                If (Not (ds.Tables("xPrivileges")) Is Nothing) Then
                    Me.Tables.Add(New xPrivilegesDataTable(ds.Tables("xPrivileges")))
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
                Me.ReadXmlSchema(New XmlTextReader(New StringReader(strSchema)))
            End If
            ' Row data is read only after the schema exists, so every value has a column to land
            ' in; the handlers are attached last, as in the public constructor.
            Me.GetSerializationData(info, context)
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        End If
    End Sub

    ''' <summary>
    ''' Every key is added with Add, so a second call on the same instance throws for a duplicate
    ''' key. The set itself never reads these values back.
    ''' </summary>
    Private Sub InitClass()
        Me.InitClassBase()
        Me.ExtendedProperties.Add("DataAdapterName", "xPrivilegesDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2004")
        Me.ExtendedProperties.Add("DataSetName", "xPrivilegesDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IxPrivilegesDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "xPrivileges")
        Me.ExtendedProperties.Add("ObjectDescription", "xPrivileges")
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

    ''' <summary>
    ''' Namespace is set before the table is added, so the table, which sets no namespace of its
    ''' own, reports the set's namespace.
    ''' </summary>
    Private Sub InitClassBase()
        Me.DataSetName = "xPrivilegesDataSet"
        Me.Namespace = "http://www.tempuri.org/xPrivileges"
        Me.tablexPrivileges = New xPrivilegesDataTable
        Me.Tables.Add(Me.tablexPrivileges)
    End Sub

    ''' <summary>
    ''' Shared signature of the table's four typed row events.
    ''' </summary>
    Public Delegate Sub xPrivilegesRowChangeEventHandler(ByVal sender As Object, ByVal e As xPrivilegesRowChangeEvent)

    ''' <summary>
    ''' Enumerating the table yields the members of Rows, and each is an xPrivilegesRow, because
    ''' NewRowFromBuilder is the only row factory.
    ''' </summary>
    <Serializable()> _
    Public Class xPrivilegesDataTable
        Inherits DataTable
        Implements IEnumerable

        ''' <summary>
        ''' These fields are filled either by InitClass, which creates the columns, or by InitVars,
        ''' which finds existing columns by name; every typed row accessor goes through them.
        ''' </summary>
        Private columnPrivilegeID As DataColumn

        Private columnPrivilegeLevel As DataColumn

        Private columnPrivilegeDescription As DataColumn

        ''' <summary>
        ''' TableName is set before InitClass, so the table carries its name before any columns
        ''' exist.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "xPrivileges"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table metadata; the caller must Merge afterwards to get columns and rows.
        ''' table.DataSet must not be Nothing. CaseSensitive, Locale and Namespace are copied only
        ''' where they differ from the source set, so otherwise they keep following the set this
        ''' table joins; Locale is compared by its culture name.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
            If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
            Me.DisplayExpression = table.DisplayExpression
        End Sub

        ''' <summary>
        ''' Equals Rows.Count, which still includes rows marked Deleted until changes are accepted.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return MyBase.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Rows does the range check and throws for an index outside 0 to Count minus 1.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As xPrivilegesRow
            Get
                Return CType(Me.Rows(index), xPrivilegesRow)
            End Get
        End Property

        Public Event xPrivilegesRowChanged As xPrivilegesRowChangeEventHandler

        Public Event xPrivilegesRowChanging As xPrivilegesRowChangeEventHandler

        Public Event xPrivilegesRowDeleted As xPrivilegesRowChangeEventHandler

        Public Event xPrivilegesRowDeleting As xPrivilegesRowChangeEventHandler

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
            Return MyBase.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' The base copy carries the columns, and InitVars binds the copy's fields to them by name.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As xPrivilegesDataTable = CType(MyBase.Clone, xPrivilegesDataTable)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The row must have been made by this table's NewxPrivilegesRow and must not already be in
        ''' Rows, or Rows.Add throws.
        ''' </summary>
        Public Sub AddxPrivilegesRow(ByVal row As xPrivilegesRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder below, so this cast cannot fail.
        ''' </summary>
        Public Function NewxPrivilegesRow() As xPrivilegesRow
            Dim rowxPrivileges As xPrivilegesRow = CType(Me.NewRow, xPrivilegesRow)
            Return rowxPrivileges
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As System.Data.DataRow
            Return New xPrivilegesRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xPrivilegesRow)
        End Function

        Public Sub RemovexPrivilegesRow(ByVal row As xPrivilegesRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' The returned type allows any number of lax elements from the XML Schema namespace,
        ''' followed by exactly one element from the diffgram namespace. Two fixed attributes name
        ''' the set's namespace and this table type, and the schema is added to xs by building a
        ''' throwaway set.
        ''' </summary>
        Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType
            Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence
            Dim ds As xPrivilegesDataSet = New xPrivilegesDataSet
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "xPrivilegesDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        ''' <summary>
        ''' The base restores columns and rows from info, and InitVars then binds the column fields
        ''' to them by name.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property PrivilegeIDColumn() As DataColumn
            Get
                Return Me.columnPrivilegeID
            End Get
        End Property

        Public ReadOnly Property PrivilegeLevelColumn() As DataColumn
            Get
                Return Me.columnPrivilegeLevel
            End Get
        End Property

        Public ReadOnly Property PrivilegeDescriptionColumn() As DataColumn
            Get
                Return Me.columnPrivilegeDescription
            End Get
        End Property

        ''' <summary>
        ''' PrivilegeID is left to auto-increment. In an empty table the first row gets -1 and the
        ''' second -2, because seed and step are both -1. A Nothing description fails the column's
        ''' AllowDBNull rule when the row is added, and a description over 50 characters exceeds
        ''' MaxLength.
        ''' </summary>
        Public Function AddxPrivilegesRow(ByVal privilegeLevel As Integer, _
                    ByVal privilegeDescription As String) As xPrivilegesRow
            Dim rowxPrivilegesRow As xPrivilegesRow = CType(Me.NewRow, xPrivilegesRow)
            rowxPrivilegesRow.Item("PrivilegeLevel") = privilegeLevel
            rowxPrivilegesRow.Item("PrivilegeDescription") = privilegeDescription
            Me.Rows.Add(rowxPrivilegesRow)
            Return rowxPrivilegesRow
        End Function

        ''' <summary>
        ''' Searches the primary key set in InitClass and returns Nothing when no row has that ID.
        ''' </summary>
        Public Function FindByPrivilegeID(ByVal privilegeID As Long) As xPrivilegesRow
            Return CType(Me.Rows.Find(New Object() _
                        {privilegeID}), xPrivilegesRow)
        End Function

        ''' <summary>
        ''' A column missing by name leaves its field Nothing, and row accessors using that field
        ''' then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.columnPrivilegeID = Me.Columns("PrivilegeID")
            Me.columnPrivilegeLevel = Me.Columns("PrivilegeLevel")
            Me.columnPrivilegeDescription = Me.Columns("PrivilegeDescription")
        End Sub

        ''' <summary>
        ''' Public but not idempotent: a second call fails on the duplicate column "PrivilegeID".
        ''' Only AllowDBNull, Unique, AutoIncrement, MaxLength, DefaultValue and PrimaryKey are
        ''' enforced by the table; the extended properties are metadata strings and are never
        ''' checked here.
        ''' </summary>
        Public Sub InitClass()
            Me.columnPrivilegeID = New DataColumn("PrivilegeID", GetType(Long), "", MappingType.Element)
            Me.columnPrivilegeID.AllowDBNull = False
            Me.columnPrivilegeID.Caption = "Privilege ID"
            Me.columnPrivilegeID.Unique = True
            ' Auto-numbering counts down from -1, so locally added rows get negative keys that
            ' cannot collide with positive keys merged in.
            Me.columnPrivilegeID.AutoIncrement = True
            Me.columnPrivilegeID.AutoIncrementSeed = -1
            Me.columnPrivilegeID.AutoIncrementStep = -1
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPrivilegeID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnPrivilegeID.ExtendedProperties.Add("IsKey", "true")
            Me.columnPrivilegeID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPrivilegeID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPrivilegeID.ExtendedProperties.Add("Description", "Privilege ID")
            Me.columnPrivilegeID.ExtendedProperties.Add("Length", "12")
            Me.columnPrivilegeID.ExtendedProperties.Add("Decimals", "0")
            Me.columnPrivilegeID.ExtendedProperties.Add("IsDomainAttribute", "true")
            Me.columnPrivilegeID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            Me.columnPrivilegeID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnPrivilegeID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPrivilegeID.ExtendedProperties.Add("Deklarit.InternalName", "PrivilegeID")
            MyBase.Columns.Add(Me.columnPrivilegeID)
            Me.columnPrivilegeLevel = New DataColumn("PrivilegeLevel", GetType(Integer), "", MappingType.Element)
            Me.columnPrivilegeLevel.AllowDBNull = False
            Me.columnPrivilegeLevel.Caption = "Privilege Level"
            ' A DBNull default combined with AllowDBNull False means a new row is accepted by
            ' Rows.Add only after a level has been assigned.
            Me.columnPrivilegeLevel.DefaultValue = System.DBNull.Value
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("IsKey", "false")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Description", "Privilege Level")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Length", "5")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Decimals", "0")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.InternalName", "PrivilegeLevel")
            MyBase.Columns.Add(Me.columnPrivilegeLevel)
            Me.columnPrivilegeDescription = New DataColumn("PrivilegeDescription", GetType(String), "", MappingType.Element)
            Me.columnPrivilegeDescription.AllowDBNull = False
            Me.columnPrivilegeDescription.Caption = "Privilege Description"
            Me.columnPrivilegeDescription.MaxLength = 50
            Me.columnPrivilegeDescription.DefaultValue = System.DBNull.Value
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("IsKey", "false")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Description", "Privilege Description")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Length", "50")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Decimals", "0")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("IsInReader", "true")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.InternalName", "PrivilegeDescription")
            MyBase.Columns.Add(Me.columnPrivilegeDescription)
            ' The primary key is what Rows.Find uses in FindByPrivilegeID.
            Me.PrimaryKey = New DataColumn() {Me.columnPrivilegeID}
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "xPrivileges")
            Me.ExtendedProperties.Add("Description", "xPrivileges")
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")
        End Sub

        ''' <summary>
        ''' The base handlers run first, then the typed event fires with the same row cast to
        ''' xPrivilegesRow and the same action. The three overrides below follow the same order.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent xPrivilegesRowChanged(Me, New xPrivilegesRowChangeEvent(CType(e.Row, xPrivilegesRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent xPrivilegesRowChanging(Me, New xPrivilegesRowChangeEvent(CType(e.Row, xPrivilegesRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent xPrivilegesRowDeleted(Me, New xPrivilegesRowChangeEvent(CType(e.Row, xPrivilegesRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent xPrivilegesRowDeleting(Me, New xPrivilegesRowChangeEvent(CType(e.Row, xPrivilegesRow), e.Action))
        End Sub
    End Class

    ''' <summary>
    ''' Instances are created only by the table's NewRowFromBuilder, which is what makes the cast of
    ''' Table to xPrivilegesDataTable valid.
    ''' </summary>
    Public Class xPrivilegesRow
        Inherits DataRow

        Private tablexPrivileges As xPrivilegesDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tablexPrivileges = CType(Me.Table, xPrivilegesDataTable)
        End Sub

        Public Property PrivilegeID() As Long
            Get
                ' Unlike the other getters, this one has no Try, so a DBNull value surfaces as a
                ' plain InvalidCastException. A setter value already held by another row in the
                ' table violates the Unique constraint.
                Return CType(Me(Me.tablexPrivileges.PrivilegeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.tablexPrivileges.PrivilegeIDColumn) = value
            End Set
        End Property

        Public Function IsPrivilegeIDNull() As Boolean
            Return Me.IsNull(Me.tablexPrivileges.PrivilegeIDColumn)
        End Function

        ''' <summary>
        ''' A DBNull value makes the cast throw, and that exception is rewrapped as a
        ''' StrongTypingException; callers can test IsPrivilegeLevelNull first to avoid it.
        ''' </summary>
        Public Property PrivilegeLevel() As Integer
            Get
                Try
                    Return CType(Me(Me.tablexPrivileges.PrivilegeLevelColumn), Integer)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value PrivilegeLevel because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tablexPrivileges.PrivilegeLevelColumn) = value
            End Set
        End Property

        Public Function IsPrivilegeLevelNull() As Boolean
            Return Me.IsNull(Me.tablexPrivileges.PrivilegeLevelColumn)
        End Function

        ''' <summary>
        ''' The column disallows nulls, so this DBNull is rejected while the row belongs to the
        ''' table.
        ''' </summary>
        Public Sub SetPrivilegeLevelNull()
            Me(Me.tablexPrivileges.PrivilegeLevelColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same pattern as PrivilegeLevel: DBNull is rewrapped as a
        ''' StrongTypingException, and the setter's value must fit the 50-character MaxLength.
        ''' </summary>
        Public Property PrivilegeDescription() As String
            Get
                Try
                    Return CType(Me(Me.tablexPrivileges.PrivilegeDescriptionColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("Cannot get value PrivilegeDescription because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tablexPrivileges.PrivilegeDescriptionColumn) = value
            End Set
        End Property

        Public Function IsPrivilegeDescriptionNull() As Boolean
            Return Me.IsNull(Me.tablexPrivileges.PrivilegeDescriptionColumn)
        End Function

        Public Sub SetPrivilegeDescriptionNull()
            Me(Me.tablexPrivileges.PrivilegeDescriptionColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Event arguments fixed at construction; Row and Action expose the values passed in and have
    ''' no setters.
    ''' </summary>
    Public Class xPrivilegesRowChangeEvent
        Inherits EventArgs

        Private eventRow As xPrivilegesRow

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As xPrivilegesRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As xPrivilegesRow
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
