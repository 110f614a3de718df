' Holds one lot/serial trace: a header row of filters plus its detail lines, which it loads,
' rebuilds, saves and deletes together. A trace is either started fresh or wrapped around an
' existing header row, whose detail lines are then read by the header's GUID in LineNumber order.
' Run queries the track-and-trace database function with the header's filters and replaces the
' detail lines with the result, carrying over notes typed on the old lines. Update gathers
' statements through GenerateUpdateStatements, which numbers a new trace first, and executes them
' together; Copy turns header and lines into an unsaved duplicate.
Option Explicit On

Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Documents

    Public Class InventoryLotSerialTrace

#Region "Member Variables"

        ''' <summary>
        ''' Supplies the connections for every query and save. It stays Nothing after the
        ''' parameterless constructor until the Session property is set, and Run, Delete, Update and
        ''' the ProductID and LotNumber accessors all need it.
        ''' </summary>
        Private m_Session As Session
        ''' <summary>
        ''' Header row behind every scalar property; its GUID links the detail lines to it.
        ''' </summary>
        Private m_Row As tbINVLotSerialTraceDataRow
        ''' <summary>
        ''' Detail lines, either loaded by the constructor or produced by Run; exposed as
        ''' DetailTable.
        ''' </summary>
        Private m_Details As DataTable

#End Region

        ''' <summary>
        ''' Starts an unsaved trace with a fresh GUID, both Trace and Track switched on, and an
        ''' empty detail table, so nothing is read from the database.
        ''' </summary>
        Public Sub New()
            Me.m_Row = New tbINVLotSerialTraceDataRow
            Me.m_Row.GUIDINVLotSerialTrace = Common.GetGUID()

            Me.m_Row.Trace = True
            Me.m_Row.Track = True

            Me.m_Details = INVLotSerialTraceDetailDataRow.NewTable()

            Me.MarkColumnsNotInDatabase()
        End Sub

        ''' <summary>
        ''' Wraps an existing header and reads its detail lines ordered by LineNumber, so the
        ''' sequence Run assigned is kept on reload.
        ''' </summary>
        Public Sub New(ByVal Session As Session, ByVal Row As tbINVLotSerialTraceDataRow)
            Me.m_Session = Session
            Me.m_Row = Row

            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = "SELECT * FROM INVLotSerialTraceDetail WHERE GUIDINVLotSerialTrace = @GUIDINVLotSerialTrace ORDER BY LineNumber"
            Command.Parameters.Add("@GUIDINVLotSerialTrace", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(Me.m_Row.GUIDINVLotSerialTrace)
            Me.m_Details = Session.Connections.ReturnDataTable(Command, "INVLotSerialTraceDetail", False)

            Me.MarkColumnsNotInDatabase()
        End Sub
        ''' <summary>
        ''' Flags the columns that Run copies in from the trace query (document, quantity,
        ''' warehouse, location, product and lot details) with MarkNotInDatabase. Both constructors
        ''' call it, so a new table and a loaded one carry the same flags.
        ''' </summary>
        Private Sub MarkColumnsNotInDatabase()
            With Me.m_Details
                .MarkNotInDatabase("LineType")
                .MarkNotInDatabase("DocType")
                .MarkNotInDatabase("DocID")
                .MarkNotInDatabase("DocDate")
                .MarkNotInDatabase("DocLineNumber")
                .MarkNotInDatabase("Qty")
                .MarkNotInDatabase("GUIDWarehouse")
                .MarkNotInDatabase("WarehouseID")
                .MarkNotInDatabase("GUIDWHLocation")
                .MarkNotInDatabase("Location")
                .MarkNotInDatabase("GUIDProduct")
                .MarkNotInDatabase("ProductID")
                .MarkNotInDatabase("GUIDINVLotSerial")
                .MarkNotInDatabase("LotNumber")
            End With
        End Sub

        Public ReadOnly Property DetailTable() As DataTable
            Get
                Return Me.m_Details
            End Get
        End Property

        Public ReadOnly Property InDatabase() As Boolean
            Get
                Return Me.m_Row.InDatabase
            End Get
        End Property

        Public Property Session() As Session
            Get
                Return m_Session
            End Get
            Set(ByVal value As Session)
                m_Session = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing for a trace not yet in the database. Otherwise a single command deletes the
        ''' detail rows before the header, both matched on the trace GUID.
        ''' </summary>
        Public Sub Delete()
            If Me.InDatabase Then
                Dim Command As New SqlClient.SqlCommand
                Command.CommandText = "DELETE FROM tbINVLotSerialTraceDetail WHERE GUIDINVLotSerialTrace = @GUIDINVLotSerialTrace " & _
                                      "DELETE FROM tbINVLotSerialTrace WHERE GUIDINVLotSerialTrace = @GUIDINVLotSerialTrace"
                Command.Parameters.Add("GUIDINVLotSerialTrace", SqlDbType.UniqueIdentifier).Value = Me.GUIDINVLotSerialTrace
                Me.Session.Connections.ExecuteADODotNetCommand(Command)
            End If
        End Sub

#Region "Copy and Addition Flags"

        ''' <summary>
        ''' AcceptChanges must come first because SetAdded only works on an Unchanged row. On the
        ''' detail table it also discards rows marked Deleted, so those are not copied. Blanking
        ''' TraceNumber makes GenerateUpdateStatements assign a new number. Always returns True.
        ''' </summary>
        Public Function Copy() As Boolean

            Me.m_Row.DataRow.AcceptChanges()
            Me.m_Row.DataRow.SetAdded()

            Me.m_Row.GUIDINVLotSerialTrace = Common.GetGUID()
            Me.TraceNumber = ""

            Me.m_Details.AcceptChanges()
            ' Each line gets its own new GUID and is re-pointed at the header GUID assigned just
            ' above.
            For Each DetailRow As DataRow In Me.m_Details.Rows
                DetailRow.SetAdded()
                DetailRow.Item("GUIDINVLotSerialTraceDetail") = Common.GetGUID()
                DetailRow.Item("GUIDINVLotSerialTrace") = Common.ToAdoDotNetGuid(Me.m_Row.GUIDINVLotSerialTrace)
            Next

            Return True

        End Function

#End Region

        ''' <summary>
        ''' Rebuilds the detail lines from the current filters; Session must be set first.
        ''' </summary>
        Public Sub Run()
            Dim SQL As String
            ' Each result row gets a new detail GUID and this trace's GUID. The ORDER BY fixes the
            ' sequence that LineNumber records below.
            SQL = " SELECT NEWID() AS GUIDINVLotSerialTraceDetail, @GUIDINVLotSerialTrace AS GUIDINVLotSerialTrace, t.*, info.* " & _
                  "FROM fnLotSerialTrackAndTrace(0, @GUIDINVLotSerial, @GUIDProduct, @GUIDWarehouse, @StartDate, @EndDate, @Trace, @Track) t " & _
                  "CROSS APPLY fnTraceRecordInfo(t.RecordType, t.GUIDRecord) info " & _
                  "ORDER BY t.Level, info.DocDate, info.DocID, info.DocLineNumber, info.ProductID, info.LotNumber"
            Dim Command As New SqlClient.SqlCommand
            Command.CommandText = SQL
            Command.Parameters.Add("@GUIDINVLotSerialTrace", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDINVLotSerialTrace)
            Command.Parameters.Add("@GUIDINVLotSerial", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDINVLotSerial)
            Command.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
            Command.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDWarehouse)
            ' Only the date part is sent, so any time of day on StartDate or EndDate is dropped;
            ' an unset date is sent as NULL.
            Command.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = If(StartDate.HasValue, StartDate.Value.Date, DBNull.Value)
            Command.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = If(EndDate.HasValue, EndDate.Value.Date, DBNull.Value)
            Command.Parameters.Add("@Trace", SqlDbType.Bit).Value = Trace
            Command.Parameters.Add("@Track", SqlDbType.Bit).Value = Track

            Dim DT As DataTable = Me.Session.Connections.ReturnDataTable(Command, "Trace", False)

            DT.Columns.Add("LineNumber", GetType(Integer))
            DT.Columns.Add("Note", GetType(String))

            ' Numbers the result rows in query order, e.g. three rows get 1, 2 and 3.
            Dim LineNumber As Integer = 1
            For Each Row As DataRow In DT.Rows
                Row("LineNumber") = LineNumber
                LineNumber = LineNumber + 1
            Next


            ' Keeps notes typed on the old lines, keyed by GUIDRecord, so they survive the
            ' rebuild. Concatenating with "" turns a null Note into an empty string. Only
            ' non-empty notes are kept and the first one wins: if two old lines share a GUIDRecord
            ' with notes "a" then "b", "a" is kept.
            Dim NoteLookup As New Dictionary(Of Guid, String)

            For Each DVRow As DataRowView In m_Details.DefaultView
                Dim Guidrecord As Guid = Common.ToGuid(DVRow.Item("GUIDRecord"))
                Dim Note As Object = DVRow.Item("Note") & ""
                If Note <> "" AndAlso NoteLookup.ContainsKey(Guidrecord) = False Then
                    NoteLookup.Add(Guidrecord, Note)
                End If
            Next


            ' Deleting through DefaultView removes Added rows outright and marks other rows
            ' Deleted. Either way they leave the view, so the loop ends once the view is empty,
            ' while rows already saved stay in the table in Deleted state.
            Do While m_Details.DefaultView.Count > 0
                m_Details.DefaultView(0).Delete()
            Loop


            ' Copies each result row into a new detail row by column name. Result columns the
            ' detail table lacks are skipped, and detail columns the result lacks keep their
            ' defaults. LineNumber is included because it was added to the result above.
            For Each Row As DataRow In DT.Rows

                Dim NewRow As DataRow = m_Details.NewRow()

                For Each InCol As DataColumn In DT.Columns
                    If m_Details.Columns.Contains(InCol.ColumnName) Then
                        NewRow(InCol.ColumnName) = Row(InCol)
                    End If
                Next
                m_Details.Rows.Add(NewRow)

            Next

            ' Puts each kept note back on every new line with the same GUIDRecord. Other lines
            ' keep an empty Note, since the Note column added to the result was never filled.
            For Each DVRow As DataRowView In m_Details.DefaultView
                Dim Guidrecord As Guid = Common.ToGuid(DVRow.Item("GUIDRecord"))
                If NoteLookup.ContainsKey(Guidrecord) Then
                    DVRow.Item("Note") = NoteLookup(Guidrecord)
                End If
            Next


        End Sub

        Public ReadOnly Property GUIDINVLotSerialTrace() As Guid
            Get
                Return Common.ToNullableGuid(Me.m_Row.GUIDINVLotSerialTrace).Value
            End Get
        End Property

        ''' <summary>
        ''' TraceNumber as last loaded or accepted. Only Modified and Unchanged rows hold an
        ''' Original version, and reading it from an Added or Detached row would throw, so "" is
        ''' returned instead.
        ''' </summary>
        Public ReadOnly Property OriginalTraceNumber() As String
            Get
                If Common.IsIn(Me.m_Row.DataRow.RowState, DataRowState.Modified, DataRowState.Unchanged) Then
                    Return Me.m_Row.DataRow("TraceNumber", DataRowVersion.Original)
                Else
                    Return ""
                End If
            End Get
        End Property

        Public Property TraceNumber() As String
            Get
                Return Me.m_Row.TraceNumber
            End Get
            Set(ByVal value As String)
                Me.m_Row.TraceNumber = value
            End Set
        End Property

        Public Property Trace() As Boolean
            Get
                Return Me.m_Row.Trace
            End Get
            Set(ByVal value As Boolean)
                Me.m_Row.Trace = value
            End Set
        End Property

        Public Property Track() As Boolean
            Get
                Return Me.m_Row.Track
            End Get
            Set(ByVal value As Boolean)
                Me.m_Row.Track = value
            End Set
        End Property

        ''' <summary>
        ''' Setting the product also clears the lot, because LotNumber's setter looks a lot up
        ''' within the current product.
        ''' </summary>
        Public Property GUIDProduct() As Guid?
            Get
                Return Common.ToNullableGuid(Me.m_Row.GUIDProduct)
            End Get
            Set(ByVal value As Guid?)
                Me.m_Row.GUIDProduct = Common.ToAdodbGuid(value) & ""
                Me.m_Row.GUIDINVLotSerial = Nothing
            End Set
        End Property

        Public Property GUIDINVLotSerial() As Guid?
            Get
                Return Common.ToNullableGuid(Me.m_Row.GUIDINVLotSerial)
            End Get
            Set(ByVal value As Guid?)
                Me.m_Row.GUIDINVLotSerial = Common.ToAdodbGuid(value) & ""
            End Set
        End Property

        ''' <summary>
        ''' Both directions convert between product ID and GUID through lookups on the current
        ''' Session.
        ''' </summary>
        Public Property ProductID As String
            Get
                Return Product.GetProductIDFromGUIDProduct(Session, GUIDProduct)
            End Get
            Set(value As String)
                Me.GUIDProduct = Product.GetGUIDProductFromProductID(Session, value)
            End Set
        End Property

        ''' <summary>
        ''' The getter returns "" when no lot is selected. The setter searches only the current
        ''' product for a lot with that number, and a missing or unmatched number clears the lot.
        ''' Set ProductID before LotNumber, because setting the product afterwards clears the lot.
        ''' </summary>
        Public Property LotNumber As String
            Get
                Return If(GUIDINVLotSerial.HasValue, Me.Session.Connections.ReturnValue("SELECT Number FROM tbINVLotSerial WHERE GUIDINVLotSerial = '" & Common.ToAdodbGuid(GUIDINVLotSerial) & "'"), "")
            End Get
            Set(value As String)
                Dim Command As New SqlClient.SqlCommand
                Command.CommandText = "SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = (SELECT GUIDProduct FROM tbProduct WHERE GUIDProduct = @GUIDProduct) AND Number = @Number"
                Command.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
                Command.Parameters.Add("@Number", SqlDbType.VarChar).Value = If(value, "")
                Dim LotTable As DataTable = Me.Session.Connections.ReturnDataTable(Command, "tbINVLotSerial", False)
                Me.GUIDINVLotSerial = Common.ToNullableGuid(If(LotTable.Rows.Count > 0, LotTable.Rows(0)("GUIDINVLotSerial"), Nothing))
            End Set
        End Property


        Public Property GUIDWarehouse() As Guid?
            Get
                Return Common.ToNullableGuid(Me.m_Row.GUIDWarehouse)
            End Get
            Set(ByVal value As Guid?)
                Me.m_Row.GUIDWarehouse = Common.ToAdodbGuid(value) & ""
            End Set
        End Property

        Public Property StartDate() As Date?
            Get
                Return Me.m_Row.StartDate
            End Get
            Set(ByVal value As Date?)
                Me.m_Row.StartDate = value
            End Set
        End Property

        Public Property EndDate() As Date?
            Get
                Return Me.m_Row.EndDate
            End Get
            Set(ByVal value As Date?)
                Me.m_Row.EndDate = value
            End Set
        End Property

        Public Property Reference() As String
            Get
                Return Me.m_Row.Reference
            End Get
            Set(ByVal Value As String)
                Me.m_Row.Reference = Value
            End Set
        End Property

        Public Property Document() As String
            Get
                Return Me.m_Row.Document
            End Get
            Set(ByVal Value As String)
                Me.m_Row.Document = Value
            End Set
        End Property

        Public Property Note() As String
            Get
                Return Me.m_Row.Note
            End Get
            Set(ByVal Value As String)
                Me.m_Row.Note = Value
            End Set
        End Property

#Region "Update"

        ''' <summary>
        ''' Appends statements to the caller's list without executing them; Update runs them.
        ''' </summary>
        Public Overridable Sub GenerateUpdateStatements(ByVal Statements As ArrayList)

            ' A trace has no number until its first save. The next "Trace" number is requested
            ' together with a duplicate-count command that excludes this trace's own GUID.
            If Me.TraceNumber = "" Then
                Dim DupCmd As New SqlCommand
                DupCmd.CommandText = "SELECT @rCount = COUNT(*) FROM tbINVLotSerialTrace WHERE TraceNumber = @Number " & _
                                     "AND GUIDINVLotSerialTrace <> @GUIDINVLotSerialTrace"
                DupCmd.Parameters.Add("rCount", SqlDbType.Int).Direction = ParameterDirection.Output
                DupCmd.Parameters.Add("Number", SqlDbType.VarChar)
                DupCmd.Parameters.Add("GUIDINVLotSerialTrace", SqlDbType.UniqueIdentifier).Value = Me.GUIDINVLotSerialTrace
                Me.TraceNumber = Common.GetNextNumber(Me.m_Session, "Trace", True, DupCmd)
            End If


            ' The header statement goes into the list before any detail statement.
            Statements.Add(Me.m_Row.GenerateUpdateStatement(False))

            ' Walks the detail table from the last index to the first, building one statement per
            ' row. This includes rows Run marked Deleted, because Rows still holds them.
            For RowIndex As Integer = Me.m_Details.Rows.Count - 1 To 0 Step -1
                Dim DetailRow As New tbINVLotSerialTraceDetailDataRow(Me.m_Details.Rows(RowIndex))
                Statements.Add(DetailRow.GenerateUpdateStatement(False))
            Next
        End Sub

        ''' <summary>
        ''' Builds the full statement list and executes it in a single call on the session's
        ''' connections.
        ''' </summary>
        Public Sub Update()
            Dim Statements As New ArrayList

            Me.GenerateUpdateStatements(Statements)

            Me.m_Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub


#End Region

    End Class

End Namespace
