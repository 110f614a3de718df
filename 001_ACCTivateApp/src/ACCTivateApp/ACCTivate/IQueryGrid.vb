' Contract for a query grid that binds data, rebuilds columns, reads and writes its XML layout,
' and builds dataset SQL.
Imports System
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports DevExpress.Data

Namespace ACCTivateApp.ACCTivate
	Public Interface IQueryGrid
		Sub SetDataSource(Value As Object, Refresh As Boolean)
		Sub ResetGrid()
		Sub PopulateColumns()
		Sub LoadLayout(Layout As XPathNavigator)
		Sub WriteDefinition(Writer As XmlTextWriter)
		Function GetDatasetSql(FromClause As String, RowCount As Integer, Schema As DataTable) As String
	End Interface
End Namespace
