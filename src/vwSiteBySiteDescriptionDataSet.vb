Imports System.Collections

''' <summary>
''' Typed DataSet of the vwSiteBySiteDescription search over the ptSite table, in the form of the generated ones (vwCompaniesDataSet.vb).
''' </summary>
<Serializable()> _
Public Class vwSiteBySiteDescriptionDataSet
	Inherits DataSet

	''' <summary>
	''' Holds the instance placed in Tables. This ptSiteDataTable is nested in this DataSet, so it
	''' is a different type from the ptSiteDataTable of vwSiteDataSet.
	''' </summary>
	Private tableptSite As ptSiteDataTable

	Public Sub New()
		MyBase.New
		DataSetName = "vwSiteBySiteDescriptionDataSet"
		tableptSite = New ptSiteDataTable()
		Tables.Add(tableptSite)
	End Sub

	Public ReadOnly Property ptSite() As ptSiteDataTable
		Get
			Return tableptSite
		End Get
	End Property

	<Serializable()> _
	Public Class ptSiteDataTable
		Inherits DataTable
		Implements IEnumerable

		Public Sub New()
			MyBase.New("ptSite")
			Dim column As DataColumn
			' SiteID is the only column declared, so the typed row exposes only SiteID even though
			' the search is by description.
			column = New DataColumn("SiteID", GetType(System.Int64), "", MappingType.Element)
			column.Caption = "Site ID"
			Columns.Add(column)
		End Sub

		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		Public Default ReadOnly Property Item(ByVal index As Integer) As ptSiteRow
			Get
				' The index must lie between 0 and Count - 1, or Rows throws
				' IndexOutOfRangeException.
				Return DirectCast(Rows(index), ptSiteRow)
			End Get
		End Property

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Rows.GetEnumerator
		End Function

		Public Sub AddptSiteRow(ByVal row As ptSiteRow)
			Rows.Add(row)
		End Sub

		Public Function NewptSiteRow() As ptSiteRow
			' The cast holds because the base NewRow calls NewRowFromBuilder. The row is detached
			' until AddptSiteRow adds it.
			Return DirectCast(NewRow, ptSiteRow)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			' Every row this table creates passes through here, which keeps each one a ptSiteRow.
			Return New ptSiteRow(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(ptSiteRow)
		End Function
	End Class

	Public Class ptSiteRow
		Inherits DataRow

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
		End Sub

		Public Property SiteID() As Long
			Get
				' Throws InvalidCastException when SiteID is DBNull.
				Return DirectCast(Me("SiteID"), Long)
			End Get
			Set(ByVal value As Long)
				Me("SiteID") = value
			End Set
		End Property
	End Class

End Class
