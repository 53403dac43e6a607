Option Strict Off
Option Explicit On

<System.Serializable()> _
Public Class xAttachmentDataSet
    Inherits DataSet

    Private tablexAttachment As xAttachmentDataTable

    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property xAttachment() As xAttachmentDataTable
        Get
            Return Me.tablexAttachment
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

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

    <System.ComponentModel.DefaultValue(True)> _
    Public Overloads Property EnforceConstraints() As Boolean
        Get
            Return MyBase.EnforceConstraints
        End Get
        Set(ByVal value As Boolean)
            MyBase.EnforceConstraints = value
        End Set
    End Property

    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    Public Overrides Function Clone() As DataSet
        Dim cln As xAttachmentDataSet = CType(MyBase.Clone, xAttachmentDataSet)
        cln.InitVars()
        Return cln
    End Function

    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    Private Function ShouldSerializexAttachment() As Boolean
        Return False
    End Function

    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As New DataSet
            ds.ReadXml(reader)
            If (Not (ds.Tables("xAttachment")) Is Nothing) Then
                Me.Tables.Add(New xAttachmentDataTable(ds.Tables("xAttachment")))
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
            Me.ReadXml(reader)
            Me.InitVars()
        End If

    End Sub

    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tablexAttachment = CType(Me.Tables("xAttachment"), xAttachmentDataTable)
        If (initTable = True) Then
            If (Not (Me.tablexAttachment) Is Nothing) Then
                Me.tablexAttachment.InitVars()
            End If
        End If
    End Sub

    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As New xAttachmentDataSet
        Dim type As New System.Xml.Schema.XmlSchemaComplexType
        Dim sequence As New System.Xml.Schema.XmlSchemaSequence
        xs.Add(ds.GetSchemaSerializable)
        Dim any1 As New System.Xml.Schema.XmlSchemaAny
        any1.Namespace = ds.Namespace
        sequence.Items.Add(any1)
        type.Particle = sequence
        Return type
    End Function

    Public Delegate Sub xAttachmentRowChangeEventHandler(ByVal sender As Object, ByVal e As xAttachmentRowChangeEvent)

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As New DataSet
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("xAttachment")) Is Nothing) Then
                Me.Tables.Add(New xAttachmentDataTable(ds.Tables("xAttachment")))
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
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub


    Private Sub InitClass()
        Me.InitClassBase()
        Me.ExtendedProperties.Add("DataAdapterName", "xAttachmentDataAdapter")
        Me.ExtendedProperties.Add("BigImage", " ")
        Me.ExtendedProperties.Add("SmallImage", " ")
        Me.ExtendedProperties.Add("Image", " ")
        Me.ExtendedProperties.Add("Deklarit.PermissionBaseId", "2045")
        Me.ExtendedProperties.Add("DataSetName", "xAttachmentDataSet")
        Me.ExtendedProperties.Add("DataAdapterInterfaceName", "IxAttachmentDataAdapter")
        Me.ExtendedProperties.Add("ObjectName", "xAttachment")
        Me.ExtendedProperties.Add("ObjectDescription", "xAttachment")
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
        Me.DataSetName = "xAttachmentDataSet"
        Me.Namespace = "http://www.tempuri.org/xAttachment"
        Me.tablexAttachment = New xAttachmentDataTable
        Me.Tables.Add(Me.tablexAttachment)
    End Sub


#Region "Child classes definitions"

    <System.Serializable()> _
    Public Class xAttachmentDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        Private columnAttachmentID As DataColumn

        Private columnForeignID As DataColumn

        Private columnAttachmentFileName As DataColumn

        Private columnAttachmentTypeID As DataColumn

        Public Sub New()
            MyBase.New()
            Me.TableName = "xAttachment"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        Friend Sub New(ByVal table As DataTable)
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

        <System.ComponentModel.Browsable(False)> _
        Public Overloads ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        Public Default ReadOnly Property Item(ByVal index As Integer) As xAttachmentRow
            Get
                Return CType(Me.Rows(index), xAttachmentRow)
            End Get
        End Property

        Public Shadows Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator()
        End Function

        Public Overrides Function Clone() As DataTable
            Dim cln As xAttachmentDataTable = CType(MyBase.Clone, xAttachmentDataTable)
            cln.InitVars()
            Return cln
        End Function

        Public Sub AddxAttachmentRow(ByVal row As xAttachmentRow)
            Me.Rows.Add(row)
        End Sub

        Public Function NewxAttachmentRow() As xAttachmentRow
            Dim rowxAttachmentRow As xAttachmentRow = CType(Me.NewRow, xAttachmentRow)
            Return rowxAttachmentRow
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New xAttachmentRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(xAttachmentRow)
        End Function

        Public Sub RemovexAttachmentRow(ByVal row As xAttachmentRow)
            Me.Rows.Remove(row)
        End Sub


        Public Shared Function GetTypedTableSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim type As New System.Xml.Schema.XmlSchemaComplexType
            Dim sequence As New System.Xml.Schema.XmlSchemaSequence
            Dim ds As New xAttachmentDataSet
            xs.Add(ds.GetSchemaSerializable)
            Dim any1 As New System.Xml.Schema.XmlSchemaAny
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As New System.Xml.Schema.XmlSchemaAny
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As New System.Xml.Schema.XmlSchemaAttribute
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As New System.Xml.Schema.XmlSchemaAttribute
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "xAttachmentDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Return type
        End Function

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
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

        Public ReadOnly Property AttachmentFileNameColumn() As DataColumn
            Get
                Return Me.columnAttachmentFileName
            End Get
        End Property

        Public ReadOnly Property AttachmentTypeIDColumn() As DataColumn
            Get
                Return Me.columnAttachmentTypeID
            End Get
        End Property

        Public Event xAttachmentRowChanged As xAttachmentRowChangeEventHandler

        Public Event xAttachmentRowChanging As xAttachmentRowChangeEventHandler

        Public Event xAttachmentRowDeleted As xAttachmentRowChangeEventHandler

        Public Event xAttachmentRowDeleting As xAttachmentRowChangeEventHandler

        Public Function AddxAttachmentRow(ByVal foreignID As Short, ByVal attachmentFileName As String, ByVal attachmentTypeID As Long) As xAttachmentRow
            Dim rowxAttachmentRow As xAttachmentRow = CType(Me.NewRow, xAttachmentRow)
            rowxAttachmentRow.Item("ForeignID") = foreignID
            rowxAttachmentRow.Item("AttachmentFileName") = attachmentFileName
            rowxAttachmentRow.Item("AttachmentTypeID") = attachmentTypeID
            Me.Rows.Add(rowxAttachmentRow)
            Return rowxAttachmentRow
        End Function

        Public Function FindByAttachmentID(ByVal attachmentID As Long) As xAttachmentRow
            Return CType(Me.Rows.Find(New Object() {attachmentID}), xAttachmentRow)
        End Function

        Friend Sub InitVars()
            Me.columnAttachmentID = MyBase.Columns("AttachmentID")
            Me.columnForeignID = MyBase.Columns("ForeignID")
            Me.columnAttachmentFileName = MyBase.Columns("AttachmentFileName")
            Me.columnAttachmentTypeID = MyBase.Columns("AttachmentTypeID")
        End Sub

        Public Sub InitClass()
            Me.columnAttachmentID = New DataColumn("AttachmentID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnAttachmentID.AllowDBNull = False
            Me.columnAttachmentID.Caption = ""
            Me.columnAttachmentID.Unique = True
            Me.columnAttachmentID.AutoIncrement = True
            Me.columnAttachmentID.AutoIncrementSeed = -1
            Me.columnAttachmentID.AutoIncrementStep = -1
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnAttachmentID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnAttachmentID.ExtendedProperties.Add("AutoNumber", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("IsKey", "true")
            Me.columnAttachmentID.ExtendedProperties.Add("ReadOnly", "false")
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
            Me.Columns.Add(Me.columnAttachmentID)
            Me.columnForeignID = New DataColumn("ForeignID", GetType(System.Int16), "", System.Data.MappingType.Element)
            Me.columnForeignID.AllowDBNull = False
            Me.columnForeignID.Caption = ""
            Me.columnForeignID.DefaultValue = System.Convert.DBNull
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnForeignID.ExtendedProperties.Add("IsKey", "false")
            Me.columnForeignID.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnForeignID.ExtendedProperties.Add("DeklaritType", "int")
            Me.columnForeignID.ExtendedProperties.Add("Description", "")
            Me.columnForeignID.ExtendedProperties.Add("Length", "4")
            Me.columnForeignID.ExtendedProperties.Add("Decimals", "0")
            Me.columnForeignID.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnForeignID.ExtendedProperties.Add("IsInReader", "true")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnForeignID.ExtendedProperties.Add("Deklarit.InternalName", "ForeignID")
            Me.Columns.Add(Me.columnForeignID)
            Me.columnAttachmentFileName = New DataColumn("AttachmentFileName", GetType(System.String), "", System.Data.MappingType.Element)
            Me.columnAttachmentFileName.AllowDBNull = False
            Me.columnAttachmentFileName.Caption = "Attachment File Name"
            Me.columnAttachmentFileName.MaxLength = 250
            Me.columnAttachmentFileName.DefaultValue = System.Convert.DBNull
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnAttachmentFileName.ExtendedProperties.Add("IsKey", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("ReadOnly", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("DeklaritType", "svchar")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Description", "Attachment File Name")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Length", "250")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Decimals", "0")
            Me.columnAttachmentFileName.ExtendedProperties.Add("AllowDBNulls", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("IsInReader", "true")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.Casing", "default")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.IsPassword", "false")
            Me.columnAttachmentFileName.ExtendedProperties.Add("Deklarit.InternalName", "AttachmentFileName")
            Me.Columns.Add(Me.columnAttachmentFileName)
            Me.columnAttachmentTypeID = New DataColumn("AttachmentTypeID", GetType(System.Int64), "", System.Data.MappingType.Element)
            Me.columnAttachmentTypeID.AllowDBNull = False
            Me.columnAttachmentTypeID.Caption = "Attachment Type ID"
            Me.columnAttachmentTypeID.DefaultValue = System.Convert.DBNull
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsDescription", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnForm", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.IsVisibleOnWorkWith", "true")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.WinGridFormat", "")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("Deklarit.WinInputMask", "")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("IsKey", "false")
            Me.columnAttachmentTypeID.ExtendedProperties.Add("ReadOnly", "false")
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
            Me.Columns.Add(Me.columnAttachmentTypeID)
            Me.PrimaryKey = New DataColumn() {Me.columnAttachmentID}
            Me.ExtendedProperties.Add("ParentLvl", "")
            Me.ExtendedProperties.Add("LevelName", "xAttachment")
            Me.ExtendedProperties.Add("Description", "xAttachment")
            Me.ExtendedProperties.Add("msprop:AllowInsert", "true")
            Me.ExtendedProperties.Add("msprop:AllowUpdate", "true")
            Me.ExtendedProperties.Add("msprop:AllowDelete", "true")
            Me.ExtendedProperties.Add("Deklarit.DefaultSortString", "")
            Me.ExtendedProperties.Add("Deklarit.EditInDataGrid", "True")
        End Sub


        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent xAttachmentRowChanged(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent xAttachmentRowChanging(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent xAttachmentRowDeleted(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent xAttachmentRowDeleting(Me, New xAttachmentRowChangeEvent(CType(e.Row, xAttachmentRow), e.Action))
        End Sub

    End Class

    Public Class xAttachmentRow
        Inherits DataRow

        Private tablexAttachment As xAttachmentDataTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.tablexAttachment = CType(Me.Table, xAttachmentDataTable)
        End Sub

        Public Property AttachmentID() As Long
            Get
                Return CType(Me(Me.tablexAttachment.AttachmentIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.tablexAttachment.AttachmentIDColumn) = value
            End Set
        End Property

        Public Function IsAttachmentIDNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.AttachmentIDColumn)
        End Function

        Public Property ForeignID() As Short
            Get
                Try
                    Return CType(Me(Me.tablexAttachment.ForeignIDColumn), Short)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value ForeignID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(Me.tablexAttachment.ForeignIDColumn) = value
            End Set
        End Property

        Public Function IsForeignIDNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.ForeignIDColumn)
        End Function

        Public Sub SetForeignIDNull()
            Me(Me.tablexAttachment.ForeignIDColumn) = System.Convert.DBNull
        End Sub

        Public Property AttachmentFileName() As String
            Get
                Try
                    Return CType(Me(Me.tablexAttachment.AttachmentFileNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value AttachmentFileName because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tablexAttachment.AttachmentFileNameColumn) = value
            End Set
        End Property

        Public Function IsAttachmentFileNameNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.AttachmentFileNameColumn)
        End Function

        Public Sub SetAttachmentFileNameNull()
            Me(Me.tablexAttachment.AttachmentFileNameColumn) = System.Convert.DBNull
        End Sub

        Public Property AttachmentTypeID() As Long
            Get
                Try
                    Return CType(Me(Me.tablexAttachment.AttachmentTypeIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("Cannot get value AttachmentTypeID because it is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.tablexAttachment.AttachmentTypeIDColumn) = value
            End Set
        End Property

        Public Function IsAttachmentTypeIDNull() As Boolean
            Return Me.IsNull(Me.tablexAttachment.AttachmentTypeIDColumn)
        End Function

        Public Sub SetAttachmentTypeIDNull()
            Me(Me.tablexAttachment.AttachmentTypeIDColumn) = System.Convert.DBNull
        End Sub
    End Class

    Public Class xAttachmentRowChangeEvent
        Inherits EventArgs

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
#End Region
End Class
