Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
    ''' <summary>
    ''' The mapping of an import template: the document's columns, the template's source-field
    ''' mappings (tbImportMap) and value conversions (tbImportConversion). Setting DocumentID loads
    ''' the columns; setting TemplateID loads the template's mappings, conversions and document.
    ''' </summary>
    Public Class ImportMapping
        Implements IImportMapping

        ''' <summary>
        ''' One conversion of a column's value: FromValue, matched without regard to case, becomes
        ''' ToValue.
        ''' </summary>
        Public Class FieldConversion
            Public FromValue As String
            Public ToValue As String
        End Class

        Private m_Session As Session
        Private m_TemplateID As String = ""
        Private m_DocumentID As String = ""
        Private m_UpdateWithBlanks As Boolean
        Private m_Columns As ImpExpColumns
        Private m_ColumnMappings As ADODB.Recordset
        Private m_Options As ADODB.Recordset
        Private m_MappedColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private m_Conversions As New Dictionary(Of String, List(Of FieldConversion))(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Log As New Log

        Public Sub New(ByVal Session As ISession)
            m_Session = DirectCast(Session, Session)
            m_Columns = New ImpExpColumns(m_Session)
        End Sub

        Public Property DocumentID As String
            Get
                Return m_DocumentID
            End Get
            Set(ByVal Value As String)
                m_DocumentID = Value
                m_Columns.LoadDocumentType(Value)
            End Set
        End Property

        Public Property TemplateID As String
            Get
                Return m_TemplateID
            End Get
            Set(ByVal Value As String)
                m_TemplateID = Value
                Dim Template As DataTable = m_Session.Connections.ReturnDataTable(DataExchange.ProcessShipmentsFromXML.NewCommand("SELECT DocumentID, UpdateWithBlanks FROM tbImport WHERE TemplateID = @TemplateID", "@TemplateID", Value), "tbImport")
                If Template.Rows.Count > 0 Then
                    m_UpdateWithBlanks = FalseIfNull(Template.Rows(0)("UpdateWithBlanks"))
                    DocumentID = CStr2(Template.Rows(0)("DocumentID"))
                End If
                m_ColumnMappings = OpenTemplateTable("tbImportMap")
                m_Options = OpenTemplateTable("tbImportTemplateOptions")
                m_MappedColumns.Clear()
                For Each Row As DataRow In m_Session.Connections.ReturnDataTable(DataExchange.ProcessShipmentsFromXML.NewCommand("SELECT Destination FROM tbImportMap WHERE TemplateID = @TemplateID AND COALESCE(SubdocumentID, '') = '' AND Source = 0", "@TemplateID", Value), "tbImportMap").Rows
                    m_MappedColumns.Add(CStr2(Row("Destination")))
                Next
                m_Conversions.Clear()
                For Each Row As DataRow In m_Session.Connections.ReturnDataTable(DataExchange.ProcessShipmentsFromXML.NewCommand("SELECT * FROM tbImportConversion WHERE TemplateID = @TemplateID", "@TemplateID", Value), "tbImportConversion").Rows
                    Dim Key As String = CStr2(Row("SubdocumentID")) & "|" & CStr2(Row("Destination"))
                    If Not m_Conversions.ContainsKey(Key) Then m_Conversions.Add(Key, New List(Of FieldConversion))
                    m_Conversions(Key).Add(New FieldConversion With {.FromValue = CStr2(Row("FromValue")), .ToValue = CStr2(Row("ToValue"))})
                Next
            End Set
        End Property

        Public ReadOnly Property Columns As ImpExpColumns
            Get
                Return m_Columns
            End Get
        End Property

        Public Function GetImpExpColumns() As ImpExpColumns
            Return m_Columns
        End Function

        ''' <summary>
        ''' The template's tbImportMap rows: SubdocumentID, Source, SourceField and Destination.
        ''' </summary>
        <CLSCompliant(False)>
        Public Function GetColumnMappings() As ADODB.Recordset
            Return m_ColumnMappings
        End Function

        ''' <summary>
        ''' The template's tbImportTemplateOptions rows: OptionGroup, Option and Value.
        ''' </summary>
        <CLSCompliant(False)>
        Public Function GetOptions() As ADODB.Recordset
            Return m_Options
        End Function

        <CLSCompliant(False)>
        Protected Function OpenTemplateTable(ByVal Table As String) As ADODB.Recordset
            Dim Command As New ADODB.Command
            Command.CommandText = "SELECT * FROM " & Table & " WHERE TemplateID = ?"
            Command.Parameters.Append(Command.CreateParameter(, ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 15, m_TemplateID))
            Return m_Session.Connections.ReturnRS(Command, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
        End Function

        ''' <summary>
        ''' The conversions of a column ("Table|Column"), or Nothing when it has none.
        ''' </summary>
        Public Function GetConversionList(ByVal SubdocumentID As String, ByVal InternalName As String) As List(Of FieldConversion)
            Dim Key As String = SubdocumentID & "|" & InternalName
            Return If(m_Conversions.ContainsKey(Key), m_Conversions(Key), Nothing)
        End Function

        ''' <summary>
        ''' A column's value is supplied when the row holds a non-empty value for it, or, when the
        ''' template updates with blanks, when the template maps the column at all. Record is the record
        ''' or records the value goes to.
        ''' </summary>
        Public Function ValueSupplied(ByVal ColumnID As String, ByVal Row As Hashtable, ByVal Record As Object) As Boolean
            Return Row.ContainsKey(ColumnID) AndAlso (CStr2(Row(ColumnID)) <> "" OrElse (m_UpdateWithBlanks AndAlso m_MappedColumns.Contains(ColumnID)))
        End Function
    End Class
End Namespace
