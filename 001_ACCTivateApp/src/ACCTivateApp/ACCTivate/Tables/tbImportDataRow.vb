' Wraps one row of tbImport, keyed by GUIDTemplate, in typed properties over the inherited m__Row
' DataRow. A wrapper gets its row in one of three ways: from a fresh in-memory table, from a table
' the caller supplies, or from an existing DataRow such as one loaded by the Open helpers. Those
' helpers search by GUIDTemplate, by TemplateID, or, as a table only, by DocumentID. Text setters
' cut values to each column's length, except the Description setter. Boolean flags are read
' through NothingIfNull, and ScriptBlob holds a byte array. SQLModifyGenerator turns an edited row
' into a SqlCommand matched on GUIDTemplate.
Namespace ACCTivateApp.ACCTivate.Tables

    Public Class tbImportDataRow
        Inherits TableRow

        ''' <summary>
        ''' Lists every column NewTable defines except Description and ScriptBlob, so a query using
        ''' it leaves those two out.
        ''' </summary>
        Public Const SmallColumns As String = "[GUIDTemplate], [TemplateID], [TemplateName], [DocumentID], [Add], [Update], [UpdateWithBlanks], [Active], [LastPosition], [ScriptEnable], [ScriptCommand], [ScriptFilename]"

        Private Const TABLE_NAME As String = "tbImport"

        ''' <summary>
        ''' GUIDTemplate defaults to Guid.Empty, TemplateID to "", and the five Boolean flags to
        ''' False. TemplateName, Description, DocumentID, LastPosition, ScriptCommand,
        ''' ScriptFilename and ScriptBlob start as DBNull.
        ''' </summary>
        Public Shared Function NewTable() As DataTable

            NewTable = New DataTable(TABLE_NAME)

            NewTable.Columns.Add("GUIDTemplate", GetType(System.Guid))
            NewTable.Columns("GUIDTemplate").DefaultValue = System.Guid.Empty

            NewTable.Columns.Add("TemplateID", GetType(System.String))
            NewTable.Columns("TemplateID").DefaultValue = ""

            NewTable.Columns.Add("TemplateName", GetType(System.String))

            NewTable.Columns.Add("Description", GetType(System.String))

            NewTable.Columns.Add("DocumentID", GetType(System.String))

            NewTable.Columns.Add("Add", GetType(System.Boolean))
            NewTable.Columns("Add").DefaultValue = False

            NewTable.Columns.Add("Update", GetType(System.Boolean))
            NewTable.Columns("Update").DefaultValue = False

            NewTable.Columns.Add("UpdateWithBlanks", GetType(System.Boolean))
            NewTable.Columns("UpdateWithBlanks").DefaultValue = False

            NewTable.Columns.Add("Active", GetType(System.Boolean))
            NewTable.Columns("Active").DefaultValue = False

            NewTable.Columns.Add("LastPosition", GetType(System.Int32))

            NewTable.Columns.Add("ScriptEnable", GetType(System.Boolean))
            NewTable.Columns("ScriptEnable").DefaultValue = False

            NewTable.Columns.Add("ScriptCommand", GetType(System.String))

            NewTable.Columns.Add("ScriptFilename", GetType(System.String))

            ' Holds raw bytes; this is the only binary column in the schema.
            NewTable.Columns.Add("ScriptBlob", GetType(System.Byte()))
        End Function

        ''' <summary>
        ''' Takes the schema from the server; WHERE 1 = 0 ensures no rows come back.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable

            NewTable = Session.Connections.ReturnDataTable("SELECT * FROM [tbImport] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' The row goes into a new private table, so the wrapper works with no connection.
        ''' </summary>
        Public Sub New()
            Dim m__Table As DataTable = NewTable()
            m__Row = m__Table.NewRow
            m__Table.Rows.Add(m__Row)
        End Sub
        ''' <summary>
        ''' Appends to the caller's table, which must define the columns the properties read and
        ''' write.
        ''' </summary>
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Wraps the given row by reference, so writes go straight into it.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' Matches the update on GUIDTemplate, using SQLModifyGenerator.GetDataRowValue for the
        ''' row's key value and passing AcceptChanges through.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(DirectCast(Me, TableRow), TABLE_NAME, "[GUIDTemplate]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTemplate")), AcceptChanges)
        End Function
        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDTemplate]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDTemplate")), AcceptChanges)
        End Function
        ''' <summary>
        ''' Adds a command for each row of Table to Statements, skipping Nothing results; Statements
        ''' must not be Nothing.
        ''' </summary>
        Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, Optional ByVal AcceptChanges As Boolean = False)
            For Each m__Row As DataRow In Table.Rows
                Dim Cmd As System.Data.SqlClient.SqlCommand = GenerateUpdateStatementForRow(m__Row, AcceptChanges)
                If Cmd IsNot Nothing Then
                    Statements.Add(Cmd)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Wrappers in the collection share their rows with Table rather than holding separate
        ''' data.
        ''' </summary>
        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbImportDataRow)

            CollectionFromTable = New System.Collections.ObjectModel.ObservableCollection(Of tbImportDataRow)
            For Each Row As DataRow In Table.Rows
                CollectionFromTable.Add(New tbImportDataRow(Row))
            Next

        End Function

        ''' <summary>
        ''' A Nothing input returns Nothing, which is what the OpenBy functions pass back when the
        ''' row lookup finds nothing.
        ''' </summary>
        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbImportDataRow

            If Row Is Nothing Then Return Nothing
            Return New tbImportDataRow(Row)

        End Function


        ''' <summary>
        ''' Builds a standalone row through the parameterless constructor and then sets GUIDTemplate
        ''' through the property, so the string is converted by ToAdoDotNetGuid.
        ''' </summary>
        Public Sub New(ByVal Connections As Connections, ByVal GUIDTemplate As String)
            Me.New
            Me.GUIDTemplate = GUIDTemplate

        End Sub

        ''' <summary>
        ''' Selects "*", so the wrapper sees every column of the stored row.
        ''' </summary>
        Public Shared Function OpenByGUIDTemplate(ByVal Connections As Connections, ByVal GUIDTemplate As String) As tbImportDataRow
            Return tbImportDataRow.FromDataRow(tbImportDataRow.OpenDataRowByGUIDTemplate(Connections, "*", GUIDTemplate))
        End Function

        Public Shared Function OpenDataRowByGUIDTemplate(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTemplate As String) As DataRow
            OpenDataRowByGUIDTemplate = Connections.ReturnDataRow(tbImportDataRow.GetOpenByGUIDTemplateQuery(Connections, Columns, GUIDTemplate), TABLE_NAME)
        End Function
        Public Shared Function OpenDataTableByGUIDTemplate(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTemplate As String) As DataTable
            OpenDataTableByGUIDTemplate = Connections.ReturnDataTable(tbImportDataRow.GetOpenByGUIDTemplateQuery(Connections, Columns, GUIDTemplate), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Columns is inserted verbatim after Select; the condition is "[GUIDTemplate]" followed by
        ''' SQLIsEqualTo of the string.
        ''' </summary>
        Public Shared Function GetOpenByGUIDTemplateQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDTemplate As String) As String
            Return "Select " & Columns & " From [tbImport] Where [GUIDTemplate]" & tbImportDataRow.SQLIsEqualTo(GUIDTemplate) & ""
        End Function

        ''' <summary>
        ''' Looks up by TemplateID instead of the GUID key, with the same Nothing rule as
        ''' OpenByGUIDTemplate.
        ''' </summary>
        Public Shared Function OpenByTemplateID(ByVal Connections As Connections, ByVal TemplateID As String) As tbImportDataRow
            Return tbImportDataRow.FromDataRow(tbImportDataRow.OpenDataRowByTemplateID(Connections, "*", TemplateID))
        End Function

        Public Shared Function OpenDataRowByTemplateID(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String) As DataRow
            OpenDataRowByTemplateID = Connections.ReturnDataRow(tbImportDataRow.GetOpenByTemplateIDQuery(Connections, Columns, TemplateID), TABLE_NAME)
        End Function
        Public Shared Function OpenDataTableByTemplateID(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String) As DataTable
            OpenDataTableByTemplateID = Connections.ReturnDataTable(tbImportDataRow.GetOpenByTemplateIDQuery(Connections, Columns, TemplateID), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Same query shape as the GUID lookup, filtered on [TemplateID].
        ''' </summary>
        Public Shared Function GetOpenByTemplateIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal TemplateID As String) As String
            Return "Select " & Columns & " From [tbImport] Where [TemplateID]" & tbImportDataRow.SQLIsEqualTo(TemplateID) & ""
        End Function

        ''' <summary>
        ''' Has only a table form, so every row whose DocumentID matches is returned together.
        ''' </summary>
        Public Shared Function OpenDataTableByDocumentID(ByVal Connections As Connections, ByVal Columns As String, ByVal DocumentID As String) As DataTable
            OpenDataTableByDocumentID = Connections.ReturnDataTable(tbImportDataRow.GetOpenByDocumentIDQuery(Connections, Columns, DocumentID), TABLE_NAME, False)
        End Function
        ''' <summary>
        ''' Filters on [DocumentID], with Columns inserted as given.
        ''' </summary>
        Public Shared Function GetOpenByDocumentIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal DocumentID As String) As String
            Return "Select " & Columns & " From [tbImport] Where [DocumentID]" & tbImportDataRow.SQLIsEqualTo(DocumentID) & ""
        End Function

        ' GUIDTemplate
        Public Overridable Property GUIDTemplate() As String
            Get
                ' The "" & prefix keeps the result a String even if ToAdodbGuid yields Nothing.
                Return "" & ToAdodbGuid(m__Row("GUIDTemplate"))
            End Get
            Set(ByVal value As String)
                m__Row("GUIDTemplate") = ToAdoDotNetGuid(value)
            End Set
        End Property

        ' TemplateID
        Public Overridable Property TemplateID() As String
            Get
                Return "" & m__Row("TemplateID")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 15 characters, so a 20-character ID is stored as its first 15.
                m__Row("TemplateID") = Left(value, 15)
            End Set
        End Property

        ' TemplateName
        Public Overridable Property TemplateName() As String
            Get
                Return "" & m__Row("TemplateName")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 50 characters of the name.
                m__Row("TemplateName") = Left(value, 50)
            End Set
        End Property

        ' Description
        Public Overridable Property Description() As String
            Get
                Return "" & m__Row("Description")
            End Get
            Set(ByVal value As String)
                ' The value is stored whole, with no Left cut like the other text setters.
                m__Row("Description") = value
            End Set
        End Property

        ' DocumentID
        Public Overridable Property DocumentID() As String
            Get
                Return "" & m__Row("DocumentID")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 15 characters, the same limit as TemplateID.
                m__Row("DocumentID") = Left(value, 15)
            End Set
        End Property

        ' Add
        Public Overridable Property Add() As Boolean
            Get
                ' If NothingIfNull yields Nothing, the Boolean return converts it to False, which
                ' matches the column default.
                Return NothingIfNull(m__Row("Add"))
            End Get
            Set(ByVal value As Boolean)
                m__Row("Add") = value
            End Set
        End Property

        ' Update
        Public Overridable Property Update() As Boolean
            Get
                Return NothingIfNull(m__Row("Update"))
            End Get
            Set(ByVal value As Boolean)
                m__Row("Update") = value
            End Set
        End Property

        ' UpdateWithBlanks
        Public Overridable Property UpdateWithBlanks() As Boolean
            Get
                Return NothingIfNull(m__Row("UpdateWithBlanks"))
            End Get
            Set(ByVal value As Boolean)
                m__Row("UpdateWithBlanks") = value
            End Set
        End Property

        ' Active
        Public Overridable Property Active() As Boolean
            Get
                Return NothingIfNull(m__Row("Active"))
            End Get
            Set(ByVal value As Boolean)
                m__Row("Active") = value
            End Set
        End Property


        ' LastPosition
        Public Overridable Property LastPosition As Object
            Get
                ' The property is typed Object rather than Integer, so the getter hands back
                ' whatever NothingIfNull returns, with no conversion.
                Return NothingIfNull(m__Row("LastPosition"))
            End Get
            Set(ByVal value As Object)
                ' NumericOrEmpty receives the value along with the table and column names, and its
                ' result is what the column gets.
                m__Row("LastPosition") = NumericOrEmpty(value, TABLE_NAME, "LastPosition")
            End Set
        End Property

        ' ScriptEnable
        Public Overridable Property ScriptEnable() As Boolean
            Get
                ' As with the other flags, a Nothing from NothingIfNull becomes False through the
                ' Boolean return.
                Return NothingIfNull(m__Row("ScriptEnable"))
            End Get
            Set(ByVal value As Boolean)
                m__Row("ScriptEnable") = value
            End Set
        End Property

        ' ScriptCommand
        Public Overridable Property ScriptCommand() As String
            Get
                Return "" & m__Row("ScriptCommand")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 100 characters of the command text.
                m__Row("ScriptCommand") = Left(value, 100)
            End Set
        End Property

        ' ScriptFilename
        Public Overridable Property ScriptFilename() As String
            Get
                Return "" & m__Row("ScriptFilename")
            End Get
            Set(ByVal value As String)
                ' Keeps at most 255 characters of the file name.
                m__Row("ScriptFilename") = Left(value, 255)
            End Set
        End Property

        ' ScriptBlob
        Public Overridable Property ScriptBlob() As Byte()
            Get
                ' Unlike the other getters, there is no "" & prefix here, so whatever
                ' NothingIfNull returns reaches the caller as a Byte array or Nothing.
                Return NothingIfNull(m__Row("ScriptBlob"))
            End Get
            Set(ByVal value As Byte())
                ' The array is stored as given, with no length limit.
                m__Row("ScriptBlob") = value
            End Set
        End Property

    End Class

End Namespace
