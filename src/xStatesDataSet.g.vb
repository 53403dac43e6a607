Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Data
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema


<Serializable()> _
Public Class xStatesDataSet
	Inherits DataSet

	Private tablexStates As xStatesDataTable
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xStates() As xStatesDataTable
        Get
            Return tablexStates
        End Get
    End Property

	Public Sub New()
		MyBase.New
		BeginInit
		InitClass
		AddHandler Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
		AddHandler Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
		EndInit
	End Sub

    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            _schemaSerializationMode = value
        End Set
    End Property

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
    ''' Effectively controls the ability to trap errors. 
    ''' By setting this property to false, key constraint errors will not produce an error at runtime.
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

	Protected Overrides Sub InitializeDerivedDataSet()
		BeginInit
		InitClass
		EndInit
	End Sub

	Public Overrides Function Clone() As DataSet
		Dim e As xStatesDataSet = DirectCast(MyBase.Clone, xStatesDataSet)
		e.InitVars
		Return e
	End Function

	Protected Overrides Function ShouldSerializeTables() As Boolean
		Return False
	End Function

	Protected Overrides Function ShouldSerializeRelations() As Boolean
		Return False
	End Function

	Private Function ShouldSerializexStates() As Boolean
		Return false
	End Function

	Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
		If (DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
			Reset
			Dim e as DataSet = New DataSet()
			e.ReadXml(reader)
			If (Not (e.Tables("xStates")) Is Nothing) Then
				Tables.Add(New xStatesDataTable(e.Tables("xStates")))
			End If
			DataSetName = e.DataSetName
			Prefix = e.Prefix
			Me.Namespace = e.Namespace
			Locale = e.Locale
			CaseSensitive = e.CaseSensitive
			EnforceConstraints = e.EnforceConstraints
			Merge(e, False, System.Data.MissingSchemaAction.Add)
			InitVars
		Else
			ReadXml(reader)
			InitVars
		End If
	End Sub

	Protected Overrides Function GetSchemaSerializable() As XmlSchema
		Dim stream As MemoryStream = New MemoryStream
		WriteXmlSchema(New XmlTextWriter(stream, Nothing))
		stream.Position = 0
		Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
	End Function

	Friend Overloads Sub InitVars()
		InitVars(True)
	End Sub

	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		tablexStates = DirectCast(Tables("xStates"), xStatesDataTable)
		If (initTable = True) Then
			If (Not (tablexStates) Is Nothing) Then
				tablexStates.InitVars
			End If
		End If
	End Sub

	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
			InitVars
		End If
	End Sub

	Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
		Dim ds As xStatesDataSet = New xStatesDataSet()
		Dim type As xmlSchemaComplexType = New xmlSchemaComplexType()
		Dim sequence As xmlSchemaSequence = New xmlSchemaSequence()
		xs.Add(ds.GetSchemaSerializable)
		Dim any1 as xmlSchemaAny = New xmlSchemaAny()
		any1.Namespace = ds.Namespace
		sequence.Items.Add(any1)
		type.Particle = sequence
		Return type
	End Function

	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		MyBase.New(info, context, False)
		If (Me.IsBinarySerialized(info, context) = True) Then
			InitVars(False)
			AddHandler Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
			AddHandler Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
			Return
		End If
		Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
		Dim schemaReader As XmlTextReader = New XmlTextReader(New System.IO.StringReader(strSchema))
		schemaReader.XmlResolver = Nothing
		If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
			Dim ds As DataSet = New DataSet()
			ds.ReadXmlSchema(schemaReader)
			If (Not (ds.Tables("xStates")) Is Nothing) Then
				Tables.Add(New xStatesDataTable(ds.Tables("xStates")))
			End If
			DataSetName = ds.DataSetName
			Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Locale = ds.Locale
			CaseSensitive = ds.CaseSensitive
			EnforceConstraints = ds.EnforceConstraints
			Merge(ds, False, System.Data.MissingSchemaAction.Add)
			InitVars
		Else
			ReadXmlSchema(schemaReader)
		End If
		GetSerializationData(info, context)
		AddHandler Tables.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
		AddHandler Relations.CollectionChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf SchemaChanged)
	End Sub

	Private Sub InitClass()
		InitClassBase
		ExtendedProperties.Add("DataAdapterName", "xStatesDataAdapter")
		ExtendedProperties.Add("BigImage", " ")
		ExtendedProperties.Add("SmallImage", " ")
		ExtendedProperties.Add("Image", " ")
		ExtendedProperties.Add("Deklarit.PermissionBaseId", "2012")
		ExtendedProperties.Add("DataSetName", "xStatesDataSet")
		ExtendedProperties.Add("DataAdapterInterfaceName", "IxStatesDataAdapter")
		ExtendedProperties.Add("ObjectName", "xStates")
		ExtendedProperties.Add("ObjectDescription", "xStates")
		ExtendedProperties.Add("ObjectType", "BusinessComponent")
		ExtendedProperties.Add("ObjectPath", "\BusinessComponents")
		ExtendedProperties.Add("NameSpace", "DeKlaritPatientTracking")
		ExtendedProperties.Add("DataChangeFrequency", "PrettyOften")
		ExtendedProperties.Add("CachePriority", "Medium")
		ExtendedProperties.Add("Deklarit.ShowGroupBy", "False")
		ExtendedProperties.Add("Deklarit.AddNewOptionToLowCardinality", "True")
		ExtendedProperties.Add("Deklarit.DescriptionAttribute", "")
		ExtendedProperties.Add("Deklarit.LowCardinality", "False")
	End Sub

	Private Sub InitClassBase()
		DataSetName = "xStatesDataSet"
		Me.Namespace = "http://www.tempuri.org/xStates"
		tablexStates = New xStatesDataTable()
		Tables.Add(tablexStates)
	End Sub

    <Serializable()> _
    Public Class xStatesDataTable
		Inherits DataTable
		Implements IEnumerable

        Private columnStateID As DataColumn
        Private columnStateName As DataColumn

		Public Sub New()
			MyBase.New
			TableName = "xStates"
			BeginInit
			InitClass
			EndInit
		End Sub

		Friend Sub New(ByVal table As DataTable)
			MyBase.New(table.TableName)
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Prefix = table.Prefix
			MinimumCapacity = table.MinimumCapacity
			DisplayExpression = table.DisplayExpression
		End Sub

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Public Default ReadOnly Property Item(ByVal index As Integer) As xStatesRow
			Get
				Return DirectCast(Rows(index),xStatesRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Overrides Function Clone() As DataTable
			Dim t As xStatesDataTable = DirectCast(MyBase.Clone,xStatesDataTable)
			t.InitVars
			Return t
		End Function

		Public Overloads Sub AddxStatesRow(ByVal row As xStatesRow)
			Rows.Add(row)
        End Sub

        Public Function NewxStatesRow() As xStatesRow
            Dim r As xStatesRow = DirectCast(NewRow, xStatesRow)
            Return r
        End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New xStatesRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(xStatesRow)
		End Function

        Public Sub RemovexStatesRow(ByVal row As xStatesRow)
            Rows.Remove(row)

        End Sub

		Public Shared Function GetTypedTableSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
			Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
			Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
			Dim ds As xStatesDataSet = New xStatesDataSet()
			xs.Add(ds.GetSchemaSerializable)
			Dim any1, any2 As XmlSchemaAny
			any1 = New xmlSchemaAny()
			any1.Namespace = XmlSchema.Namespace
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
			any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any1)
			any2 = New xmlSchemaAny()
			any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
			any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any2)
			Dim attribute1 As XmlSchemaAttribute = New XmlSchemaAttribute()
			attribute1.Name = "namespace"
			attribute1.FixedValue = ds.Namespace
			type.Attributes.Add(attribute1)
			Dim attribute2 As XmlSchemaAttribute = New XmlSchemaAttribute()
			attribute2.Name = "tableTypeName"
			attribute2.FixedValue = "xStatesDataTable"
			type.Attributes.Add(attribute2)
			type.Particle = sequence
			Return type
		End Function

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
			InitVars
		End Sub

        Public ReadOnly Property StateIDColumn() As DataColumn
            Get
                Return columnStateID
            End Get
        End Property

        Public ReadOnly Property StateNameColumn() As DataColumn
            Get
                Return columnStateName
            End Get
        End Property

        Public Event xStatesRowChanged As xStatesRowChangeEventHandler

		Public Event xStatesRowChanging As xStatesRowChangeEventHandler

        Public Event xStatesRowDeleted As xStatesRowChangeEventHandler

        Public Event xStatesRowDeleting As xStatesRowChangeEventHandler

        Public Overloads Function AddxStatesRow(ByVal stateName As String) As xStatesRow
			Dim row1 As xStatesRow = DirectCast(NewRow, xStatesRow)
            row1("StateName") = stateName
            Rows.Add(row1)
			Return row1
		End Function

        Public Function FindByStateID(ByVal stateID As Long) As xStatesRow
            Return CType(Rows.Find(New Object() {stateID}), xStatesRow)
        End Function

		Friend Overloads Sub InitVars()
			columnStateID = MyBase.Columns("StateID")
			columnStateName = MyBase.Columns("StateName")
        End Sub

		Public Overloads Sub InitClass()
            columnStateID = New DataColumn("StateID", GetType(System.Int64), "", System.Data.MappingType.Element)
            columnStateID.AllowDBNull = False
            columnStateID.Caption = "State ID"
            columnStateID.Unique = True
            columnStateID.AutoIncrement = True
            columnStateID.AutoIncrementSeed = -1
            columnStateID.AutoIncrementStep = -1
            columnStateID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            columnStateID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            columnStateID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            columnStateID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            columnStateID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            columnStateID.ExtendedProperties.Add("AutoNumber", "true")
            columnStateID.ExtendedProperties.Add("IsKey", "true")
            columnStateID.ExtendedProperties.Add("ReadOnly", "false")
            columnStateID.ExtendedProperties.Add("DeklaritType", "int")
            columnStateID.ExtendedProperties.Add("Description", "State ID")
            columnStateID.ExtendedProperties.Add("Length", "12")
            columnStateID.ExtendedProperties.Add("Decimals", "0")
            columnStateID.ExtendedProperties.Add("IsDomainAttribute", "true")
            columnStateID.ExtendedProperties.Add("DomainType", "AutoNumberType")
            columnStateID.ExtendedProperties.Add("AllowDBNulls", "false")
            columnStateID.ExtendedProperties.Add("IsInReader", "true")
            columnStateID.ExtendedProperties.Add("Deklarit.Casing", "default")
            columnStateID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            columnStateID.ExtendedProperties.Add("Deklarit.InternalName", "StateID")
            MyBase.Columns.Add(columnStateID)
            columnStateName = New DataColumn("StateName", GetType(System.String), "", System.Data.MappingType.Element)
            columnStateName.AllowDBNull = False
            columnStateName.Caption = "State Name"
            columnStateName.MaxLength = 50
            columnStateName.DefaultValue = System.Convert.DBNull
            columnStateName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            columnStateName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            columnStateName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            columnStateName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            columnStateName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            columnStateName.ExtendedProperties.Add("IsKey", "false")
            columnStateName.ExtendedProperties.Add("ReadOnly", "false")
            columnStateName.ExtendedProperties.Add("DeklaritType", "svchar")
            columnStateName.ExtendedProperties.Add("Description", "State Name")
            columnStateName.ExtendedProperties.Add("Length", "50")
            columnStateName.ExtendedProperties.Add("Decimals", "0")
            columnStateName.ExtendedProperties.Add("AllowDBNulls", "false")
            columnStateName.ExtendedProperties.Add("IsInReader", "true")
            columnStateName.ExtendedProperties.Add("Deklarit.Casing", "default")
            columnStateName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            columnStateName.ExtendedProperties.Add("Deklarit.InternalName", "StateName")
            MyBase.Columns.Add(columnStateName)
            Me.PrimaryKey = New DataColumn() {columnStateID}
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "xStates")
            Me.ExtendedProperties.Add("Description", "xStates")
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")
        End Sub

		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			RaiseEvent xStatesRowChanged(Me, New xStatesRowChangeEvent(CType(e.Row,xStatesRow), e.Action))
		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			RaiseEvent xStatesRowChanging(Me, New xStatesRowChangeEvent(CType(e.Row,xStatesRow), e.Action))
		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
            RaiseEvent xStatesRowDeleted(Me, New xStatesRowChangeEvent(CType(e.Row, xStatesRow), e.Action))
        End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
            RaiseEvent xStatesRowDeleting(Me, New xStatesRowChangeEvent(CType(e.Row, xStatesRow), e.Action))
        End Sub

    End Class

    Public Class xStatesRow
        Inherits DataRow

        Private tablexStates As xStatesDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tablexStates = DirectCast(Me.Table, xStatesDataTable)
        End Sub

		Public Property StateID() As Long
			Get
				Return CLng(Me(Me.tablexStates.StateIDColumn))
			End Get
			Set
				Me(Me.tablexStates.StateIDColumn) = value
			End Set
		End Property

        Public Function IsStateIDNull() As Boolean
            Return Me.IsNull(Me.tablexStates.StateIDColumn)
        End Function

        Public Property StateName() As String
            Get
                Try
                    Return CStr(Me(Me.tablexStates.StateNameColumn))
                Catch e As InvalidCastException
                    Throw (New StrongTypingException("Cannot get value StateName because it is DBNull.", e))
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tablexStates.StateNameColumn) = value
            End Set
        End Property

        Public Function IsStateNameNull() As Boolean
            Return Me.IsNull(Me.tablexStates.StateNameColumn)
        End Function

        Public Sub SetStateNameNull()
            Me(Me.tablexStates.StateNameColumn) = System.Convert.DBNull
        End Sub

    End Class

    Public Class xStatesRowChangeEvent
        Inherits EventArgs

        Private eventRow As xStatesRow

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As xStatesRow, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As xStatesRow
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

    Public Delegate Sub xStatesRowChangeEventHandler(ByVal sender As Object, ByVal e As xStatesRowChangeEvent)

End Class
