' Defines a typed ADO.NET DataSet with one table, xUsers, whose rows hold a 64-bit user id, an
' integer privilege level, a privilege description of up to 50 characters and an active flag. The
' constructors and InitializeDerivedDataSet build the schema through InitClass.
' ReadXmlSerializable and the SerializationInfo constructor instead rebuild the schema from
' incoming XML or schema text. Every path ends by binding the typed fields to the live table and
' columns: the dataset's tablexUsers, the table's column fields and each row's cached table.
' InitVars rebinds them after a clone, reset, deserialization or table removal. The typed table
' creates its rows as xUsersRow, so the casts in the row accessors and in the typed row events
' hold.
Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml

<Serializable()> _
Public Class sLogonDataSet
    Inherits DataSet

    ''' <summary>
    ''' Typed shortcut to the table named "xUsers" in the base Tables collection. It is Nothing once
    ''' that table has been removed, because InitVars looks the table up by name.
    ''' </summary>
    Private tablexUsers As xUsersDataTable

    ''' <summary>
    ''' The base DataSet reads this through the SchemaSerializationMode override when it serializes.
    ''' It starts as IncludeSchema, so the schema travels with the data unless a caller switches it.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    ''' <summary>
    ''' Content visibility lets a designer serialize the table's contents through this property
    ''' instead of through the hidden Tables collection.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
     Public ReadOnly Property xUsers() As xUsersDataTable
        Get
            Return Me.tablexUsers
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ' InitClass runs between BeginInit and EndInit, so the table and its columns are added as
        ' one initialization batch.
        Me.BeginInit()
        Me.InitClass()

        ' Only Remove actions are acted on in SchemaChanged; the handlers let the typed field be
        ' cleared when xUsers is taken out of the collection.
        AddHandler MyBase.Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        Me.EndInit()
    End Sub

    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization, and ShouldSerializeTables returns False, so the schema
    ''' comes from InitClass and is not emitted twice. The getter returns the same collection as the
    ''' base.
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
    ''' Passes straight through to the base. The DefaultValue attribute tells designers that True
    ''' needs no serialized setting.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)> _
    Public Overloads Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    ''' <summary>
    ''' This builds the table, names and extended properties of the fresh instance that the base
    ''' class deserializes into.
    ''' </summary>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    Public Overrides Function Clone() As System.Data.DataSet
        ' The base Clone creates the copy and gives it this schema. InitVars then points the
        ' copy's tablexUsers at its own table rather than leaving it on an earlier table.
        Dim cln As sLogonDataSet = CType(MyBase.Clone(), sLogonDataSet)
        cln.InitVars()
        Return cln
    End Function

    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns False so designers never write out the xUsers property separately.
    ''' </summary>
    Private Function ShouldSerializexUsers() As Boolean
        Return False
    End Function

    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        ' The reader decides the branch: with an embedded schema the dataset is rebuilt from that
        ' schema, otherwise the schema already built by InitClass is kept.
        If Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema Then
            ' Reset drops the current tables and relations, including the xUsers table made by
            ' InitClass. That is why a fresh typed table is added below before any data is merged.
            Me.Reset()
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ' Loads schema and rows into an untyped DataSet first, so that the typed table can be
            ' created from the loaded table's settings.
            ds.ReadXml(reader)

            If Not ds.Tables("xUsers") Is Nothing Then
                ' The typed constructor copies only table-level settings. Columns and rows arrive
                ' through the Merge below, whose MissingSchemaAction.Add creates any column the
                ' typed table lacks.
                Me.Tables.Add(New xUsersDataTable(ds.Tables("xUsers")))
            End If

            ' The dataset-level settings are copied before Merge so the merged rows are compared
            ' and checked under the incoming locale, case rule and constraint setting.
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' preserveChanges False lets the incoming row values overwrite those of matching rows
            ' already present.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Rebinds tablexUsers and its column fields to the table that now holds the merged
            ' columns.
            Me.InitVars()
        Else

            ' Without an embedded schema the existing tables are kept and ReadXml only fills them.
            ' The extended properties are kept, since schema-less XML carries none to replace them.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As New System.IO.MemoryStream()
        ' Writes the schema into memory; Nothing as encoding makes the writer use UTF-8.
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' Rewinds the stream so XmlSchema.Read starts at the first byte. Without it the reader
        ' would begin at the end of the written schema and find nothing.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    Friend Sub InitVars()
        ' The parameterless overload always refreshes the table's column fields as well.
        Me.InitVars(True)
    End Sub

    Friend Sub InitVars( _
                    ByVal initTable As Boolean)
        ' The lookup is by name and returns Nothing when no table named "xUsers" exists. The cast
        ' also fails if a plain DataTable of that name has taken its place.
        Me.tablexUsers = CType(MyBase.Tables("xUsers"), xUsersDataTable)

        ' Passing False rebinds only the dataset field and leaves the table's column fields
        ' untouched; the binary deserialization path uses this.
        If initTable Then
            If Not Me.tablexUsers Is Nothing Then
                Me.tablexUsers.InitVars()
            End If
        End If
    End Sub

    Private Sub SchemaChanged( _
                    ByVal sender As Object, _
                    ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Add and Refresh actions are ignored. After a Remove, InitVars sets tablexUsers to
        ' Nothing if xUsers was the table removed.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Builds a new instance only to obtain its schema, adds that schema to xs, and returns a
    ''' complex type whose sequence holds one wildcard element in the dataset's namespace.
    ''' </summary>
    Public Shared Function GetTypedDataSetSchema( _
                    ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As sLogonDataSet = New sLogonDataSet()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function

    ''' <summary>
    ''' Handler signature shared by the four typed row events of xUsersDataTable.
    ''' </summary>
    Public Delegate Sub xUsersRowChangeEventHandler( _
                    ByVal sender As Object, _
                    ByVal e As xUsersRowChangeEvent)

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The False argument stops the base from building the schema itself; this constructor does
        ' that on each path below.
        MyBase.New(info, context, False)
        ' Binary payloads have already restored tables, relations and rows in the base
        ' constructor, so only the typed field and the handlers are set up before returning early.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML path stores the schema as text under the key "XmlSchema", and the rows
        ' separately for GetSerializationData below.
        Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(System.String)))
        ' Mirrors ReadXmlSerializable, except that only the schema is read here. The rows are
        ' loaded afterwards by GetSerializationData.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As System.Data.DataSet = New System.Data.DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If Not ds.Tables("xUsers") Is Nothing Then
                Me.Tables.Add(New xUsersDataTable(ds.Tables("xUsers")))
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
            ' With the schema excluded, the stored schema text is read straight into this
            ' instance.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the serialized rows into the schema built above, so it must come after both
        ' branches.
        Me.GetSerializationData(info, context)
        ' The handlers are attached only after the schema has been rebuilt.
        Dim schemaChangedHandler As New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.SchemaChanged)
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    Private Sub InitClass()

        ' The name, namespace and table must exist before the extended properties are added.
        InitClassBase()

        ' ExtendedProperties.Add throws on a duplicate key, so this block can run only once per
        ' instance.
        ExtendedProperties.Add("DataAdapterName", "sLogonDataAdapter")
        ExtendedProperties.Add("BigImage", " ")
        ExtendedProperties.Add("SmallImage", " ")
        ExtendedProperties.Add("Image", " ")
        ExtendedProperties.Add("Deklarit.PermissionBaseId", "2036")
        ExtendedProperties.Add("DataSetName", "sLogonDataSet")
        ExtendedProperties.Add("DataAdapterInterfaceName", "IsLogonDataAdapter")
        ExtendedProperties.Add("ObjectName", "sLogon")
        ExtendedProperties.Add("ObjectDescription", "sLogon")
        ExtendedProperties.Add("ObjectType", "DataProvider")
        ExtendedProperties.Add("ObjectPath", "\DataProviders")
        ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
        ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
        ExtendedProperties.Add("CachePriority", "Medium")
        ExtendedProperties.Add("DefaultBusinessComponent", "xUsers")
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
        Me.DataSetName = "sLogonDataSet"
        Me.Namespace = "http://www.tempuri.org/sLogon"
        Me.tablexUsers = New xUsersDataTable()
        ' Tables.Add throws if a table with the same name is already in the collection, so
        ' InitClassBase must not run twice on one instance.
        Me.Tables.Add(Me.tablexUsers)
    End Sub


    ''' <summary>
    ''' Typed table over the xUsers columns. It creates every row through NewRowFromBuilder as an
    ''' xUsersRow, and it re-raises the four row notifications as typed events.
    ''' </summary>
    <Serializable()> _
    Public Class xUsersDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        Private columnUserID As DataColumn

        Private columnPrivilegeLevel As DataColumn

        Private columnPrivilegeDescription As DataColumn

        Private columnUserIsActive As DataColumn

        Public Sub New()
            ' TableName is set before InitClass, so the table already has its name when the
            ' columns are added.
            Me.TableName = "xUsers"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from a table that must belong to a DataSet, because it
        ''' reads table.DataSet. Case sensitivity, locale and namespace are copied only where they
        ''' differ from the owning dataset, so otherwise the new table follows the dataset it joins.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table.TableName)
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their string names. For example, a table and a dataset both
            ' named "en-US" count as equal and the locale is not copied.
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

        <System.ComponentModel.BrowsableAttribute(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Public Default ReadOnly Property Item( _
                        ByVal index As Integer) As xUsersRow
            Get
                ' Throws if index is outside 0 to Count - 1; the cast holds because this table
                ' builds every row as an xUsersRow.
                Return CType(Me.Rows(index), xUsersRow)
            End Get
        End Property

        Public Overloads Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' Returns the rows enumerator, so each item can be cast to xUsersRow.
            Return Me.Rows.GetEnumerator
        End Function

        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As xUsersDataTable = CType(MyBase.Clone(), xUsersDataTable)
            ' Rebinds the column fields to the columns of the copy.
            cln.InitVars()
            Return cln
        End Function

        Public Overloads Sub AddxUsersRow( _
                        ByVal row As xUsersRow)
            ' The row must have come from this table's NewxUsersRow and must not have been added
            ' yet.
            Me.Rows.Add(row)
        End Sub

        Public Function NewxUsersRow() As xUsersRow
            ' Every column defaults to DBNull, so each field of the new detached row reads as null
            ' until it is set.
            Dim rowxUsersRow As xUsersRow = CType(Me.NewRow, xUsersRow)
            Return rowxUsersRow
        End Function

        Protected Overrides Function NewRowFromBuilder( _
                        ByVal builder As DataRowBuilder) As DataRow
            Return New xUsersRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xUsersRow)
        End Function

        Public Sub RemovexUsersRow( _
                        ByVal row As xUsersRow)
            ' Rows.Remove deletes the row and accepts the change at once, so no Deleted row is
            ' left for a later update to see.
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Returns a complex type for a single table: an optional, repeatable lax wildcard in the
        ''' XML Schema namespace for an inline schema, then one lax wildcard in the diffgram
        ''' namespace. Fixed attributes record the dataset namespace and the table type name.
        ''' </summary>
        Public Shared Function GetTypedTableSchema( _
                        ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
            Dim ds As sLogonDataSet = New sLogonDataSet()
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            ' MinOccurs 0 and MaxOccurs Decimal.MaxValue make the schema wildcard optional and
            ' unbounded.
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' Exactly one diffgram element is required, because MaxOccurs keeps its default of 1.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As System.Xml.Schema.XmlSchemaAttribute = New System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "xUsersDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base restores the columns from the serialized data; InitVars then binds the
            ' typed column fields to them.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property UserIDColumn() As DataColumn
            Get
                Return Me.columnUserID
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

        Public ReadOnly Property UserIsActiveColumn() As DataColumn
            Get
                Return Me.columnUserIsActive
            End Get
        End Property

        Protected Overrides Sub OnRowChanged( _
                        ByVal e As System.Data.DataRowChangeEventArgs)
            ' The base handlers run first, then the typed event carries the same row, cast to
            ' xUsersRow, together with the same action.
            MyBase.OnRowChanged(e)
            RaiseEvent xUsersRowChanged(Me, New xUsersRowChangeEvent(CType(e.Row, xUsersRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging( _
                        ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent xUsersRowChanging(Me, New xUsersRowChangeEvent(CType(e.Row, xUsersRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted( _
                        ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent xUsersRowDeleted(Me, New xUsersRowChangeEvent(CType(e.Row, xUsersRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting( _
                        ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent xUsersRowDeleting(Me, New xUsersRowChangeEvent(CType(e.Row, xUsersRow), e.Action))
        End Sub

        Public Event xUsersRowChanged As xUsersRowChangeEventHandler

        Public Event xUsersRowChanging As xUsersRowChangeEventHandler

        Public Event xUsersRowDeleted As xUsersRowChangeEventHandler

        Public Event xUsersRowDeleting As xUsersRowChangeEventHandler

        ''' <summary>
        ''' Fills the row by position through ItemArray, so the argument order must match the order
        ''' in which InitClass adds columns. For example, AddxUsersRow(7, 3, "Admin", True) stores
        ''' UserID 7, PrivilegeLevel 3, PrivilegeDescription "Admin" and UserIsActive True.
        ''' </summary>
        Public Overloads Function AddxUsersRow( _
                        ByVal userID As Long, _
                        ByVal privilegeLevel As Integer, _
                        ByVal privilegeDescription As String, _
                        ByVal userIsActive As Boolean) As xUsersRow
            Dim rowxUsersRow As xUsersRow = CType(Me.NewRow, xUsersRow)
            Dim columnValuesArray() As Object = New Object() {userID, privilegeLevel, privilegeDescription, userIsActive}
            rowxUsersRow.ItemArray = columnValuesArray
            ' The row joins the table here, which raises the RowChanging and RowChanged events and
            ' their typed counterparts.
            Me.Rows.Add(rowxUsersRow)
            Return rowxUsersRow
        End Function

        Friend Sub InitVars()
            ' Each lookup is by column name and yields Nothing when that column is absent. The
            ' matching row property then fails when it is used.
            Me.columnUserID = MyBase.Columns("UserID")
            Me.columnPrivilegeLevel = MyBase.Columns("PrivilegeLevel")
            Me.columnPrivilegeDescription = MyBase.Columns("PrivilegeDescription")
            Me.columnUserIsActive = MyBase.Columns("UserIsActive")
        End Sub

        ''' <summary>
        ''' Adds the four columns in the order AddxUsersRow relies on. A second call on the same
        ''' table fails, because Columns.Add rejects a duplicate column name.
        ''' </summary>
        Public Sub InitClass()
            Me.columnUserID = New DataColumn("UserID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnUserID.Caption = "User ID"

            ' DBNull as default makes new rows start with this column null rather than 0.
            Me.columnUserID.DefaultValue = System.Convert.DBNull
            columnUserID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            columnUserID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            columnUserID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            columnUserID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            columnUserID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            columnUserID.ExtendedProperties.Add("Deklarit.RelevantData", "false")

            columnUserID.ExtendedProperties.Add("AutoNumber", "true")
            columnUserID.ExtendedProperties.Add("IsKey", "false")
            columnUserID.ExtendedProperties.Add("ReadOnly", "true")
            columnUserID.ExtendedProperties.Add("DeklaritType", "int")
            columnUserID.ExtendedProperties.Add("Description", "User ID")
            columnUserID.ExtendedProperties.Add("Length", "12")
            columnUserID.ExtendedProperties.Add("Decimals", "0")

            columnUserID.ExtendedProperties.Add("IsDomainAttribute", "true")
            columnUserID.ExtendedProperties.Add("DomainType", "AutoNumberType")

            ' The entries added here are metadata only. DataColumn.AllowDBNull and
            ' DataColumn.ReadOnly are not set, so the table itself still accepts nulls and edits
            ' in this column.
            columnUserID.ExtendedProperties.Add("AllowDBNulls", "false")
            columnUserID.ExtendedProperties.Add("IsInReader", "true")
            columnUserID.ExtendedProperties.Add("Deklarit.Casing", "default")
            columnUserID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            columnUserID.ExtendedProperties.Add("Deklarit.InternalName", "UserID")
            Me.Columns.Add(Me.columnUserID)
            Me.columnPrivilegeLevel = New DataColumn("PrivilegeLevel", GetType(System.Int32), "", System.Data.MappingType.Element)
            Me.columnPrivilegeLevel.Caption = "Privilege Level"

            Me.columnPrivilegeLevel.DefaultValue = System.Convert.DBNull
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.RelevantData", "false")

            columnPrivilegeLevel.ExtendedProperties.Add("IsKey", "false")
            columnPrivilegeLevel.ExtendedProperties.Add("ReadOnly", "true")
            columnPrivilegeLevel.ExtendedProperties.Add("DeklaritType", "int")
            columnPrivilegeLevel.ExtendedProperties.Add("Description", "Privilege Level")
            columnPrivilegeLevel.ExtendedProperties.Add("Length", "5")
            columnPrivilegeLevel.ExtendedProperties.Add("Decimals", "0")


            columnPrivilegeLevel.ExtendedProperties.Add("AllowDBNulls", "true")
            columnPrivilegeLevel.ExtendedProperties.Add("IsInReader", "true")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.Casing", "default")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            columnPrivilegeLevel.ExtendedProperties.Add("Deklarit.InternalName", "PrivilegeLevel")
            Me.Columns.Add(Me.columnPrivilegeLevel)
            Me.columnPrivilegeDescription = New DataColumn("PrivilegeDescription", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnPrivilegeDescription.Caption = "Privilege Description"
            ' MaxLength is enforced when a value is stored. For example, a 51-character
            ' description is rejected with an ArgumentException, while 50 characters are accepted.
            Me.columnPrivilegeDescription.MaxLength = 50

            Me.columnPrivilegeDescription.DefaultValue = System.Convert.DBNull
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.RelevantData", "false")

            columnPrivilegeDescription.ExtendedProperties.Add("IsKey", "false")
            columnPrivilegeDescription.ExtendedProperties.Add("ReadOnly", "true")
            columnPrivilegeDescription.ExtendedProperties.Add("DeklaritType", "svchar")
            columnPrivilegeDescription.ExtendedProperties.Add("Description", "Privilege Description")
            columnPrivilegeDescription.ExtendedProperties.Add("Length", "50")
            columnPrivilegeDescription.ExtendedProperties.Add("Decimals", "0")


            columnPrivilegeDescription.ExtendedProperties.Add("AllowDBNulls", "true")
            columnPrivilegeDescription.ExtendedProperties.Add("IsInReader", "true")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.Casing", "default")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            columnPrivilegeDescription.ExtendedProperties.Add("Deklarit.InternalName", "PrivilegeDescription")
            Me.Columns.Add(Me.columnPrivilegeDescription)
            Me.columnUserIsActive = New DataColumn("UserIsActive", GetType(System.Boolean), "", System.Data.MappingType.Element)
            Me.columnUserIsActive.Caption = "User Is Active"

            Me.columnUserIsActive.DefaultValue = System.Convert.DBNull
            columnUserIsActive.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.RelevantData", "false")

            columnUserIsActive.ExtendedProperties.Add("IsKey", "false")
            columnUserIsActive.ExtendedProperties.Add("ReadOnly", "true")
            columnUserIsActive.ExtendedProperties.Add("DeklaritType", "boolean")
            columnUserIsActive.ExtendedProperties.Add("Description", "User Is Active")
            columnUserIsActive.ExtendedProperties.Add("Length", "1")
            columnUserIsActive.ExtendedProperties.Add("Decimals", "0")


            columnUserIsActive.ExtendedProperties.Add("AllowDBNulls", "false")
            columnUserIsActive.ExtendedProperties.Add("IsInReader", "true")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.Casing", "default")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            columnUserIsActive.ExtendedProperties.Add("Deklarit.InternalName", "UserIsActive")
            Me.Columns.Add(Me.columnUserIsActive)
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "sLogon")
            Me.ExtendedProperties.Add("Description", "xUsers")
            Me.ExtendedProperties.Add("HasOrder", "false")
            Me.ExtendedProperties.Add("OrderAttributes", "")
            ' Table-level metadata entries. Like the column entries, they do not change how the
            ' table behaves.
            Me.ExtendedProperties.Add("Deklarit.NumberOfRows", "0")
        End Sub

    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the column fields of its owning
    ''' xUsersDataTable.
    ''' </summary>
    Public Class xUsersRow
        Inherits DataRow

        Private tablexUsers As xUsersDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' Caches the owning table once. The accessors then rely on that table's column fields
            ' having been bound by InitClass or InitVars.
            Me.tablexUsers = CType(Me.Table, xUsersDataTable)
        End Sub

        Public Property UserID() As Long
            Get
                Try
                    ' A DBNull value cannot be converted to Long. The resulting
                    ' InvalidCastException is rethrown as StrongTypingException, so callers should
                    ' test IsUserIDNull before reading.
                    Return CType(Me(Me.tablexUsers.UserIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.tablexUsers.UserIDColumn) = value
            End Set
        End Property

        Public Function IsUserIDNull() As Boolean
            Return Me.IsNull(Me.tablexUsers.UserIDColumn)
        End Function

        Public Sub SetUserIDNull()
            Me(Me.tablexUsers.UserIDColumn) = System.Convert.DBNull
        End Sub

        Public Property PrivilegeLevel() As Integer
            Get
                Try
                    ' Same null rule as UserID: a null privilege level surfaces as
                    ' StrongTypingException, and IsPrivilegeLevelNull avoids it.
                    Return CType(Me(Me.tablexUsers.PrivilegeLevelColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PrivilegeLevel because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tablexUsers.PrivilegeLevelColumn) = value
            End Set
        End Property

        Public Function IsPrivilegeLevelNull() As Boolean
            Return Me.IsNull(Me.tablexUsers.PrivilegeLevelColumn)
        End Function

        Public Sub SetPrivilegeLevelNull()
            Me(Me.tablexUsers.PrivilegeLevelColumn) = System.Convert.DBNull
        End Sub

        Public Property PrivilegeDescription() As String
            Get
                Try
                    ' The conversion from DBNull fails with InvalidCastException, so a null
                    ' description also becomes a StrongTypingException rather than Nothing.
                    Return CType(Me(Me.tablexUsers.PrivilegeDescriptionColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value PrivilegeDescription because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' The column's MaxLength of 50 applies to this assignment.
                Me(Me.tablexUsers.PrivilegeDescriptionColumn) = value
            End Set
        End Property

        Public Function IsPrivilegeDescriptionNull() As Boolean
            Return Me.IsNull(Me.tablexUsers.PrivilegeDescriptionColumn)
        End Function

        Public Sub SetPrivilegeDescriptionNull()
            Me(Me.tablexUsers.PrivilegeDescriptionColumn) = System.Convert.DBNull
        End Sub

        Public Property UserIsActive() As Boolean
            Get
                Try
                    ' A null active flag surfaces as StrongTypingException, not as False.
                    Return CType(Me(Me.tablexUsers.UserIsActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value UserIsActive because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tablexUsers.UserIsActiveColumn) = value
            End Set
        End Property

        Public Function IsUserIsActiveNull() As Boolean
            Return Me.IsNull(Me.tablexUsers.UserIsActiveColumn)
        End Function

        Public Sub SetUserIsActiveNull()
            Me(Me.tablexUsers.UserIsActiveColumn) = System.Convert.DBNull
        End Sub

    End Class
    ''' <summary>
    ''' Event data pairing the affected typed row with the DataRowAction reported by the base table
    ''' event.
    ''' </summary>
    Public Class xUsersRowChangeEvent
        Inherits EventArgs

        Private eventRow As xUsersRow

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As xUsersRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As xUsersRow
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
