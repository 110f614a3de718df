' Loads the import/export configuration rows for one document ID from the database when
' constructed, and keeps them as DataTables, two of them with sorted DataViews. LoadConversions
' turns those rows into the log's document, subdocument, table and column translations, and then
' adds fixed web order table aliases. GetColumn and GetTableDescription answer single lookups from
' the same cached rows. The constructor must run first, since every other method reads only the
' tables it fills.
Imports MarketplaceWebService.Model

Namespace ACCTivateApp.ACCTivate.DataExchange

    Public Class ShoppingCartDocument
        'Any document object will need to import configuration items to know the shape of the incoming document
        Public DocumentID As String
        Public ImpExpDocumentType As DataTable
        Public ImpExpSubdocument As DataTable
        Public ImpExpDocumentTable As DataTable
        Public ImpExpDocumentColumn As DataTable
        ''' <summary>
        ''' Sorted by SubdocumentID, Table, InternalName, so FindRows keys must list their values in
        ''' exactly that order.
        ''' </summary>
        Public ImpExpDocumentColumnBySubdocumentIDTableInternalName As DataView

        Public ImportDocumentOptions As DataTable
        ''' <summary>
        ''' Sorted by FileType, OptionGroup, Option, so any Find or FindRows key on this view must
        ''' follow that order.
        ''' </summary>
        Public ImportDocumentOptionsByFiletypeOptionGroupOption As DataView

        Sub New(ByVal Session As Session, ByVal DocumentID As String)
            Me.DocumentID = DocumentID
            ' Each query is filtered on DocumentID, passed through PrepLIKEString before it is
            ' quoted into the SQL text.
            ImpExpDocumentType = Session.Connections.ReturnDataTable("SELECT * FROM tbImpExpDocumentType WHERE DocumentID = '" & PrepLIKEString(DocumentID) & "'", "tbImpExpDocumentType", False)
            ImpExpSubdocument = Session.Connections.ReturnDataTable("SELECT * FROM tbImpExpSubdocument WHERE DocumentID = '" & PrepLIKEString(DocumentID) & "'", "tbImpExpSubdocument", False)
            ImpExpDocumentTable = Session.Connections.ReturnDataTable("SELECT * FROM tbImpExpDocumentTable WHERE DocumentID = '" & PrepLIKEString(DocumentID) & "'", "tbImpExpDocumentTable", False)
            ImpExpDocumentColumn = Session.Connections.ReturnDataTable("SELECT * FROM ImpExpDocumentColumn WHERE DocumentID = '" & PrepLIKEString(DocumentID) & "'", "tbImpExpDocumentColumn", False)
            ' An empty row filter keeps every row, and CurrentRows leaves out deleted rows.
            ImpExpDocumentColumnBySubdocumentIDTableInternalName = New DataView(ImpExpDocumentColumn, "", "SubdocumentID, Table, InternalName", DataViewRowState.CurrentRows)

            ImportDocumentOptions = Session.Connections.ReturnDataTable("SELECT * FROM tbImportDocumentOptions WHERE DocumentID = '" & PrepLIKEString(DocumentID) & "'", "tbImportDocumentOptions", False)
            ImportDocumentOptionsByFiletypeOptionGroupOption = New DataView(ImportDocumentOptions, "", "FileType, OptionGroup, Option", DataViewRowState.CurrentRows)
        End Sub

        Sub LoadConversions(
            ByVal Log As Log)
            ' Clearing first means a second call replaces the translations instead of adding
            ' duplicates.
            Log.Translations.Clear()
            For Each ImpExpDocumentTypeRow As DataRow In ImpExpDocumentType.Rows()
                ' Appending "" turns a DBNull field into an empty string, so missing descriptions
                ' do not throw.
                Log.Translations.AddDocumentTranslation(ImpExpDocumentTypeRow.Item("DocumentID") & "", ImpExpDocumentTypeRow.Item("Description") & "")
            Next

            For Each ImpExpSubdocumentRow As DataRow In ImpExpSubdocument.Rows()
                Log.Translations.AddSubdocumentTranslation(ImpExpSubdocumentRow.Item("DocumentID") & "", ImpExpSubdocumentRow.Item("SubdocumentID") & "", ImpExpSubdocumentRow.Item("Description") & "")
            Next
            For Each ImpExpTableRow As DataRow In ImpExpDocumentTable.Rows()
                Log.Translations.AddTableTranslation(ImpExpTableRow.Item("DocumentID") & "", ImpExpTableRow.Item("SubdocumentID") & "", ImpExpTableRow.Item("Table") & "", ImpExpTableRow.Item("TableDescription") & "")
            Next
            For Each ImpExpColumnRow As DataRow In ImpExpDocumentColumn.Rows()
                Log.Translations.AddColumnTranslation(ImpExpColumnRow.Item("DocumentID") & "", ImpExpColumnRow.Item("SubdocumentID") & "", ImpExpColumnRow.Item("Table") & "", ImpExpColumnRow.Item("InternalName") & "", ImpExpColumnRow.Item("ExternalName") & "")
            Next

            'Translations for web
            Log.Translations.AddTableAlias("web", "order", "SalesOrderXML", "tbOrders")
            ' Both the XML and plain sales order names map to tbOrders, so either external name
            ' resolves to the same internal table.
            Log.Translations.AddTableAlias("web", "order", "SalesOrder", "tbOrders")
            Log.Translations.AddTableAlias("web", "order", "SalesOrderDetail", "tbOrderDetail")
            Log.Translations.AddTableAlias("web", "order", "SalesOrderDetailXML", "tbOrderDetail")
            Log.Translations.AddTableAlias("web", "order", "Customer", "tbCustomer")
            Log.Translations.AddTableAlias("web", "order", "CustomerContact", "tbCustomerContact")
            Log.Translations.AddTableAlias("web", "order", "CustomerShipTo", "tbCustomerShip")

        End Sub

        Public Function GetColumn(
            ByVal SubdocumentID As String,
            ByVal Table As String,
            ByVal Column As String) As DataRow

            Dim DocumentImportColumn() As DataRowView
            ' The key array matches the view's sort order, so {"S1", "tbOrders", "OrderNumber"}
            ' finds rows with SubdocumentID S1, Table tbOrders and InternalName OrderNumber.
            DocumentImportColumn = ImpExpDocumentColumnBySubdocumentIDTableInternalName.FindRows({SubdocumentID, Table, Column})
            If Not DocumentImportColumn Is Nothing AndAlso DocumentImportColumn.Length > 0 Then
                ' If several rows share the key, only the first in sort order is returned.
                Return DocumentImportColumn(0).Row
            End If

            ' No match yields Nothing, so callers must check before reading fields.
            Return Nothing
        End Function

        Public Function GetTableDescription(ByVal Subdocument As String, ByVal Table As String) As String
            ' Selects the row for this subdocument and table by filter expression and converts its
            ' TableDescription with CStr2.
            Return CStr2(ImpExpDocumentTable.FindItem("SubdocumentID = '" & PrepLIKEString(Subdocument) & "' AND Table = '" & PrepLIKEString(Table) & "'").Value("TableDescription"))
        End Function
    End Class

End Namespace
