Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces

' The screens the host shows, driven through their public members under the virtual display
' (.ci/run sets DISPLAY), against the SQL Server stand-in. The setup is the start chain of StartTests.
<TestFixture>
Public Class ScreenTests

    ''' <summary>
    ''' The test user's company, logon and password. AddUser creates this user once in OpenSession,
    ''' and several tests compare the logon with stored values such as AddedBy, AssignedTo and the
    ''' permission code.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "SCR"
    Private Const Password As String = "pw1"
    ''' <summary>
    ''' These fields are set once in OpenSession and shared by every test in the fixture. Tag is the
    ''' only one that changes, and NewTag sets it again before each test.
    ''' </summary>
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session
    Private Tag As String
    Private Folder As String

    <OneTimeSetUp>
    Public Sub OpenSession()
        ' Folder is kept because AddReport writes report files under it and the report test
        ' exports its PDF into it.
        Folder = MakeInstallationFolder("ScreenTests", CompanyID)
        Interop = New ComInterop
        App = OpenApplication(Interop, Folder)
        AddUser(App, CompanyID, Logon, Password)
        User = OpenUser(App, CompanyID, Logon, Password)
        ' The session is cast to the concrete Session type so the tests can reach Connections and
        ' run their own SQL for setup and checks.
        Session = CType(User.OpenSession(), Session)
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        ' The session, user and application are passed in the reverse of the order OpenSession
        ' opened them.
        CloseAll(Session, User, App)
    End Sub

    <SetUp>
    Public Sub NewTag()
        ' The tag is "S" followed by the first six hex digits of a new GUID, upper-cased. A GUID
        ' starting "3f9a0c" gives "S3F9A0C". Every row a test inserts carries this prefix, so
        ' filters like LIKE Tag% match only that test's rows in the shared database.
        Tag = "S" & Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        ' ToList takes a copy first, because closing a form removes it from OpenForms, and
        ' changing a collection while enumerating it throws.
        For Each Window In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
            Window.Close()
        Next
    End Sub

    ' Shows a screen in a window, as the host does, and runs the message loop while the test works.
    Private Function Shown(Of T As Windows.Forms.Control)(ByVal Screen As T) As T
        ' The window gets a fixed size so the docked screen lays out with real dimensions.
        Dim Window As New Windows.Forms.Form With {.Width = 1024, .Height = 700}
        Screen.Dock = Windows.Forms.DockStyle.Fill
        Window.Controls.Add(Screen)
        Window.Show()
        ' DoEvents lets the window's creation and load messages run before the caller starts
        ' calling members on the screen.
        Windows.Forms.Application.DoEvents()
        Return Screen
    End Function

    ' Runs the message loop until the screen's asynchronous work is done.
    Private Sub WaitFor(ByVal Done As Func(Of Boolean))
        ' The deadline is 30 seconds. Each pass pumps the message loop and then sleeps 20 ms, so
        ' work the screen posts back to the UI thread can finish.
        Dim Until = Now.AddSeconds(30)
        While Not Done() AndAlso Now < Until
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' Done is checked once more after the loop, so a condition that becomes true right at the
        ' deadline still passes; otherwise the test fails with "timed out".
        Assert.IsTrue(Done(), "timed out")
    End Sub

    Private Function Find(Of T As Windows.Forms.Control)(ByVal Screen As Windows.Forms.Control, ByVal Name As String) As T
        ' The search includes nested children. If no control has the name, indexing the empty
        ' result throws, and a control of another type makes the cast throw.
        Return CType(Screen.Controls.Find(Name, True)(0), T)
    End Function

    Private Sub AddCustomers(ParamArray Holds As Integer())
        For I As Integer = 0 To Holds.Length - 1
            ' Each customer's CustId is the tag followed by its index, and CreditHold takes the
            ' matching argument. AddCustomers(0, 1, 0) gives Tag0, Tag1 on credit hold, and Tag2.
            Session.Connections.ExecuteADODotNetCommand("INSERT INTO tbCustomer (GUIDCustomer, CustId, Name, CreditHold) VALUES (NEWID(), '" & Tag & I & "', 'Screen Tests', " & Holds(I) & ")")
        Next
    End Sub

#Region "Ad-hoc query"
    Private Function AdhocQuery() As AdhocQueryControl
        Dim Query = Shown(New AdhocQueryControl)
        ' Start is called after Shown, so the screen already sits in a visible window when it
        ' begins loading.
        Query.Start(User)
        Return Query
    End Function

    Private Sub WaitForData(ByVal Query As AdhocQueryControl, ByVal Action As Action)
        Dim Loaded As Boolean, Thrown As Exception = Nothing
        ' The handlers are attached before Action runs, so a DataLoaded or
        ' ExceptionThrownByEventHandler raised synchronously inside Action is still caught.
        Dim Handler As AdhocQueryControl.DataLoadedEventHandler = Sub(All) Loaded = True
        Dim Failed As AdhocQueryControl.ExceptionThrownByEventHandlerEventHandler = Sub(Ex) Thrown = CType(Ex, Exception)
        AddHandler Query.DataLoaded, Handler
        AddHandler Query.ExceptionThrownByEventHandler, Failed
        Action()
        WaitFor(Function() Loaded OrElse Thrown IsNot Nothing)
        ' The handlers are removed afterwards, so repeated calls on the same screen do not pile up
        ' handlers that set stale locals.
        RemoveHandler Query.DataLoaded, Handler
        RemoveHandler Query.ExceptionThrownByEventHandler, Failed
        ' A screen error is rethrown with the original as its inner exception, so the test fails
        ' with that cause instead of waiting out the timeout.
        If Thrown IsNot Nothing Then Throw New Exception("the screen failed", Thrown)
    End Sub

    <Test>
    Public Sub AdhocQueryShowsAViewAsAGridAndFiltersIt()
        AddCustomers(0, 1, 0)
        Dim Query = AdhocQuery()
        WaitForData(Query, Sub() Query.NewQuery("Grid", "CustomerCreditStatus"))
        ' Only Tag1 was inserted with CreditHold 1, so the filter leaves exactly one row, and that
        ' row's status reads 'Credit Hold'.
        WaitForData(Query, Sub() Query.ActiveFilterString = "StartsWith([CustId], '" & Tag & "') And [CreditStatus] = 'Credit Hold'")
        Assert.AreEqual(1, Query.RowCount)
        Assert.AreEqual(Tag & "1", CType(Query.DataSource, DataTable).Rows(0)("CustId"))
    End Sub

    <Test>
    Public Sub AdhocQueryFiltersWithAPattern()
        AddCustomers(0, 1, 0)
        Dim Query = AdhocQuery()
        WaitForData(Query, Sub() Query.NewQuery("Grid", "CustomerCreditStatus"))
        ' The pattern Tag2% matches only Tag2 among Tag0, Tag1 and Tag2.
        WaitForData(Query, Sub() Query.ActiveFilterString = "[CustId] Like '" & Tag & "2%'")
        Assert.AreEqual(1, Query.RowCount)
        Assert.AreEqual(Tag & "2", CType(Query.DataSource, DataTable).Rows(0)("CustId"))
    End Sub

    <Test>
    Public Sub AdhocQuerySummarisesAViewAsAPivot()
        AddCustomers(0, 1, 0)
        Dim Query = AdhocQuery()
        ' The pivot puts CreditStatus on rows, CustId on columns and the summed __RowCount in the
        ' data area. The asserts below read the resulting table's columns as "field,summary type"
        ' names.
        WaitForData(Query, Sub() Query.ReportDefinition = "<Query><View>Pivot</View><DataSet>CustomerCreditStatus</DataSet><Pivot>" &
            "<Field><FieldName>CreditStatus</FieldName><SummaryType>Custom</SummaryType><Width>100</Width><Area>RowArea</Area><AreaIndex>0</AreaIndex></Field>" &
            "<Field><FieldName>CustId</FieldName><SummaryType>Custom</SummaryType><Width>100</Width><Area>ColumnArea</Area><AreaIndex>0</AreaIndex></Field>" &
            "<Field><FieldName>__RowCount</FieldName><SummaryType>Sum</SummaryType><Width>100</Width><Area>DataArea</Area><AreaIndex>0</AreaIndex></Field>" &
            "<CriteriaString>StartsWith([field,CustId,Custom], '" & Tag & "')</CriteriaString></Pivot></Query>")
        ' grouped by status and customer, filtered to this test's customers
        Dim Counts = CType(Query.DataSource, DataTable).Rows.Cast(Of DataRow).GroupBy(Function(R) CStr(R("CreditStatus,Custom"))).ToDictionary(Function(G) G.Key, Function(G) G.Sum(Function(R) CInt(R("__RowCount,Sum"))))
        ' The dictionary is keyed by credit status, and customers not on hold carry an empty
        ' status. Tag0 and Tag2 therefore sum to 2 under "", and Tag1 gives 1 under "Credit Hold".
        ' A status that is missing makes the indexer throw.
        Assert.AreEqual(2, Counts(""))
        Assert.AreEqual(1, Counts("Credit Hold"))
    End Sub

    <Test>
    Public Sub AdhocQueryPivotLoadsTheFieldsOfAUserColumn()
        AddCustomers(0, 1, 0)
        Dim Query = AdhocQuery()
        ' a user column over the row count, which is not shown itself
        WaitForData(Query, Sub() Query.ReportDefinition = "<Query><View>Pivot</View><DataSet>CustomerCreditStatus</DataSet><Pivot>" &
            "<Field><FieldName>CreditStatus</FieldName><SummaryType>Custom</SummaryType><Width>100</Width><Area>RowArea</Area><AreaIndex>0</AreaIndex></Field>" &
            "<Field><FieldName>CustId</FieldName><SummaryType>Custom</SummaryType><Width>100</Width><Area>ColumnArea</Area><AreaIndex>0</AreaIndex></Field>" &
            "<Field><FieldName>Twice</FieldName><Name>Twice</Name><Caption>Twice</Caption><UnboundType>Decimal</UnboundType><UnboundExpression>[__RowCount,Sum] * 2</UnboundExpression><Width>100</Width><Area>DataArea</Area><AreaIndex>0</AreaIndex></Field>" &
            "<CriteriaString>StartsWith([field,CustId,Custom], '" & Tag & "')</CriteriaString></Pivot></Query>")
        ' The data area holds only the Twice column, but the table is still expected to carry
        ' __RowCount,Sum, the field Twice's expression uses.
        Dim Counts = CType(Query.DataSource, DataTable).Rows.Cast(Of DataRow).GroupBy(Function(R) CStr(R("CreditStatus,Custom"))).ToDictionary(Function(G) G.Key, Function(G) G.Sum(Function(R) CInt(R("__RowCount,Sum"))))
        Assert.AreEqual(2, Counts(""))
        Assert.AreEqual(1, Counts("Credit Hold"))
    End Sub

    <Test>
    Public Sub AdhocQueryIsSavedWithWhoMaySeeItAndLoadedBack()
        Dim Query = AdhocQuery()
        WaitForData(Query, Sub() Query.NewQuery("Grid", "CustomerCreditStatus"))
        ' The query ID is set to the tag, so LoadQuery(Tag) on a second screen finds this test's
        ' saved query.
        Find(Of Windows.Forms.TextBox)(Query, "QueryIDText").Text = Tag
        Find(Of Windows.Forms.TextBox)(Query, "DescriptionText").Text = "Credit status"
        Assert.IsTrue(Query.SaveQuery())
        ' A fresh screen is used so the asserted values come from what SaveQuery stored, not from
        ' the first screen's state.
        Dim Loaded = AdhocQuery()
        WaitForData(Loaded, Sub() Assert.IsTrue(Loaded.LoadQuery(Tag)))
        Assert.AreEqual("Credit status", Loaded.Query.Description)
        StringAssert.AreEqualIgnoringCase("CustomerCreditStatus", Loaded.QueryTable)
        ' The saving user's code is "M", the code the permission grid shows once Maintain is
        ' ticked. The ADM logon gets "N".
        Assert.AreEqual("M", Loaded.Query.GetPermission(Logon))
        Assert.AreEqual("N", Loaded.Query.GetPermission("ADM"))
    End Sub

    <Test>
    Public Sub DetailGridGivesTheCheckedRowsKeys()
        AddCustomers(0, 1, 0)
        Dim Grid = Shown(New DetailGrid With {.User = User})
        ' ORDER BY CustId puts the rows in the order Tag0, Tag1, Tag2, and the SQL value list
        ' below follows that order.
        Grid.SetDataSource(Session.Connections.ReturnDataTable("SELECT CustId, Name FROM tbCustomer WHERE CustId LIKE '" & Tag & "%' ORDER BY CustId", "tbCustomer"), False)
        Grid.PopulateColumns()
        Grid.PrimaryKey = "CustId"
        ' Tag0 and Tag2 are checked by their key strings. The list comes back quoted and joined by
        ' comma and space: 'Tag0', 'Tag2'.
        Grid.CheckByPrimaryKeyStrings({Tag & "0", Tag & "2"})
        Assert.AreEqual(2, Grid.GetCheckedCount())
        Assert.AreEqual("'" & Tag & "0', '" & Tag & "2'", Grid.GetCheckedSqlValueList())
    End Sub

    <Test>
    Public Sub DetailGridGivesTheHostTheCheckedRowsKeys()
        AddCustomers(0, 1, 0)
        Dim Grid = Shown(New DetailGrid With {.User = User})
        Grid.SetDataSource(Session.Connections.ReturnDataTable("SELECT CustId, Name FROM tbCustomer WHERE CustId LIKE '" & Tag & "%' ORDER BY CustId", "tbCustomer"), False)
        Grid.PopulateColumns()
        Grid.PrimaryKey = "CustId"
        Grid.CheckByPrimaryKeyStrings({Tag & "0", Tag & "2"})
        ' The keys are read through the IDetailGrid interface. AreEquivalent ignores their order.
        CollectionAssert.AreEquivalent({Tag & "0", Tag & "2"}, CType(Grid, IDetailGrid).GetCheckedPrimaryKeyValues())
    End Sub

    <Test>
    Public Sub PermissionGridGivesAUserMaintainWithView()
        ' The other logon is "Q" plus the tag's second and third characters, so "S3F9A0C" gives
        ' "Q3F".
        Dim Other = "Q" & Tag.Substring(1, 2)
        AddUser(App, CompanyID, Other, "pw")
        Dim Grid = Shown(New PermissionGridControl)
        Grid.Start(User)
        Grid.Query = New Documents.AdhocQuery(Session)
        Grid.Locked = False
        Dim Control As Object = Find(Of Windows.Forms.Control)(Grid, "PermissionGrid")
        ' Declaring these as Object makes MainView, RowCount and GetRowCellValue late-bound, so
        ' the grid's view type never has to be named.
        Dim View As Object = Control.MainView
        ' The row is found by the new user's name. First throws if that user is not listed.
        Dim Row = Enumerable.Range(0, View.RowCount).First(Function(I) View.GetRowCellValue(I, "Name") = Other)
        Assert.AreEqual("N", View.GetRowCellValue(Row, "Option"))
        ' Maintain ticked by a click (the content click a mouse click raises); the row's focus makes its boxes editable
        Dim Table = CType(Control, Windows.Forms.Control).Controls.OfType(Of Windows.Forms.DataGridView)().Single()
        Dim Cell = Table.Rows(Row).Cells("colCanMaintain")
        Table.CurrentCell = Cell
        ' The protected OnCellContentClick is called by reflection, raising CellContentClick for
        ' the current cell without a real mouse. The asserts then expect View to be ticked along
        ' with Maintain, and Option to become "M".
        GetType(Windows.Forms.DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Table, {New Windows.Forms.DataGridViewCellEventArgs(Cell.ColumnIndex, Row)})
        Assert.AreEqual(True, View.GetRowCellValue(Row, "CanView"))
        Assert.AreEqual("M", View.GetRowCellValue(Row, "Option"))
    End Sub

    <Test>
    Public Sub FriendlyFilterKeepsAnArithmeticOperator()
        Dim Table As New DataTable
        Table.Columns.Add("Qty", GetType(Decimal))
        Table.Columns.Add("Price", GetType(Decimal))
        ' The columns are declared Decimal so the expression refers to numeric fields. The result
        ' must still contain the multiplication sign.
        StringAssert.Contains("*", New FriendlyExpressionCreator(Table, "[Qty] * [Price] > 10").Result)
    End Sub
#End Region

#Region "Lookup list paging"
    <Test>
    Public Sub PagingDatasourceLoadsTheNextPageAndCountsTheRows()
        AddCustomers(0, 0, 0, 0, 0)
        Dim Paging = Shown(New AsyncPagingDatasource)
        Dim Loaded As Boolean
        AddHandler Paging.DataLoaded, Sub() Loaded = True
        AddHandler Paging.ExceptionThrown, Sub(Ex) Assert.Fail(Ex.ToString())
        ' The base query, column list, tag filter and sort are passed with 0 and 2. The asserts
        ' show this loads the first two rows, Tag0 and Tag1, and counts all 5.
        Paging.Run(User, False, "SELECT CustId, Name FROM tbCustomer", "CustId, Name", "CustId LIKE '" & Tag & "%'", "CustId", 0, 2)
        ' The wait is for Running to clear as well as DataLoaded, so no load is still under way
        ' when RecordCount is read.
        WaitFor(Function() Loaded AndAlso Not Paging.Running)
        Assert.AreEqual({Tag & "0", Tag & "1"}, CType(Paging.DataTable, DataTable).Rows.Cast(Of DataRow).Select(Function(R) R("CustId")).ToArray())
        Assert.AreEqual(5, Paging.RecordCount)
        ' The flag is reset first, so the next wait sees the second block's event and not the
        ' first one's.
        Loaded = False
        Assert.IsTrue(Paging.LoadRange(False, 2, 2))
        WaitFor(Function() Loaded AndAlso Not Paging.Running)
        ' GetRow is zero-based, so index 3 is Tag3, loaded by the range that starts at 2 and is 2
        ' long.
        Assert.AreEqual(Tag & "3", CType(Paging.GetRow(3, False), DataRow)("CustId"))
    End Sub

    ' Once the total is known, a range past the last record loads nothing and one reaching past it
    ' is cut at the last record.
    <Test>
    Public Sub PagingDatasourceLoadsNoRangePastTheLastRecord()
        AddCustomers(0, 0, 0, 0, 0)
        Dim Paging = Shown(New AsyncPagingDatasource)
        Paging.Run(User, False, "SELECT CustId, Name FROM tbCustomer", "CustId, Name", "CustId LIKE '" & Tag & "%'", "CustId", 0, 2)
        ' The wait is for CountComplete, because cutting ranges depends on knowing the total of 5.
        WaitFor(Function() Paging.CountComplete AndAlso Not Paging.Running)
        ' A range starting at 5 equals the count and loads nothing. A range starting at 4 asks for
        ' 2 but gets 1, since only Tag4 is left.
        Assert.IsFalse(Paging.LoadRange(False, 5, 2))
        Assert.IsTrue(Paging.LoadRange(False, 4, 2))
        Assert.AreEqual(1, Paging.RequestedCount)
        ' Waiting here keeps the range load from still running when TearDown closes the window.
        WaitFor(Function() Not Paging.Running)
    End Sub

    ' A count query of the caller's own is kept when another block is loaded.
    <Test>
    Public Sub PagingDatasourceKeepsItsCountQueryForTheNextBlock()
        AddCustomers(0, 0, 0, 0, 0)
        Dim Paging = Shown(New AsyncPagingDatasource)
        ' The last argument is the caller's own count query, and CountSql is captured straight
        ' after Run.
        Paging.Run(User, False, "SELECT CustId, Name FROM tbCustomer", "CustId, Name", "CustId LIKE '" & Tag & "%'", "CustId", 0, 2, "SELECT CustId FROM tbCustomer")
        Dim CountSql = Paging.CountSql
        Paging.Rerun(False, 2, 2)
        Assert.AreEqual(CountSql, Paging.CountSql)
        Paging.LoadRange(False, 4, 2)
        Assert.AreEqual(CountSql, Paging.CountSql)
        WaitFor(Function() Not Paging.Running)
    End Sub
#End Region

#Region "Notes and e-mails"
    <Test>
    Public Sub NoteGridSavesANewNoteOnADocument()
        Dim Link = Guid.NewGuid()
        Dim Notes = Shown(New NoteGrid)
        ' A new GUID as the link means the document starts with no notes.
        Notes.LoadGrid(User, "C", Link)
        Notes.Locked = False
        Dim Table = CType(Find(Of Windows.Forms.DataGridView)(Notes, "NoteGridView").DataSource, DataTable)
        Dim Row = Table.NewRow()
        Row("Note") = "Call back " & Tag
        Row("AssignedTo") = Logon
        ' The row is added straight to the grid's DataTable, as editing would. SaveGrid then
        ' writes it, and AddedBy is expected to be filled from the user.
        Table.Rows.Add(Row)
        Assert.IsTrue(Notes.SaveGrid(Session))
        ' A fresh grid reloads from the database, proving the note was stored.
        Notes = Shown(New NoteGrid)
        Notes.LoadGrid(User, "C", Link)
        Table = CType(Find(Of Windows.Forms.DataGridView)(Notes, "NoteGridView").DataSource, DataTable)
        Assert.AreEqual("Call back " & Tag, Table.Rows(0)("Note"))
        Assert.AreEqual(Logon, Table.Rows(0)("AddedBy"))
    End Sub

    <Test>
    Public Sub NoteGridListsANoteAddedByTheProgram()
        Dim Link = Guid.NewGuid()
        Note.AddNote(Session, Link, "O", Now, Logon, Today, "", "Ship by noon " & Tag)
        Dim Notes = Shown(New NoteGrid)
        Notes.LoadGrid(User, "O", Link)
        Assert.AreEqual("Ship by noon " & Tag, CType(Find(Of Windows.Forms.DataGridView)(Notes, "NoteGridView").DataSource, DataTable).Rows.Cast(Of DataRow).Single()("Note"))
    End Sub

    <Test>
    Public Sub FollowupDateEditorGivesAnEmptyDateBackUntilADateIsPicked()
        ' The editing control is given a DataGridView before any value is set.
        Dim Editor As New DataGridViewCalendarEditingControl With {.EditingControlDataGridView = New Windows.Forms.DataGridView}
        Editor.EditingControlFormattedValue = DBNull.Value
        ' A DBNull value is committed as an empty string. After a date is set, the commit gives
        ' that date in the current culture's short format ("d").
        Assert.AreEqual("", Editor.GetEditingControlFormattedValue(Windows.Forms.DataGridViewDataErrorContexts.Commit))
        Editor.Value = #3/14/2030#
        Assert.AreEqual(#3/14/2030#.ToString("d"), Editor.GetEditingControlFormattedValue(Windows.Forms.DataGridViewDataErrorContexts.Commit))
    End Sub

    Private Function AddNote(ByVal Link As Guid, ByVal DocType As String, ByVal Text As String, ByVal Subject As String, ByVal Completed As Integer) As DataRow
        Dim GUIDNotes = Guid.NewGuid()
        ' The note is inserted directly, with the given DocType, subject and Completed flag, and
        ' with the test logon as both AddedBy and AssignedTo.
        Session.Connections.ExecuteADODotNetCommand("INSERT INTO tbNotes (GUIDNotes, GUIDLink, NoteType, DocType, DateAdded, AddedBy, AssignedTo, Note, EmailSubject, EmailFrom, Completed) VALUES ('" &
            GUIDNotes.ToString() & "', '" & Link.ToString() & "', 'C', '" & DocType & "', GETDATE(), '" & Logon & "', '" & Logon & "', '" & Text & "', '" & Subject & "', 'buyer@example.com', " & Completed & ")")
        ' The stored row is read back, so callers get the columns the database fills, such as
        ' DateAdded.
        Return Session.Connections.ReturnDataTable("SELECT * FROM tbNotes WHERE GUIDNotes = '" & GUIDNotes.ToString() & "'", "tbNotes").Rows(0)
    End Function

    <Test>
    Public Sub EmailGridListsADocumentsEmailsWithThePreviewAndDeletesThem()
        Dim Link = Guid.NewGuid()
        Dim Email = AddNote(Link, "E", "Please confirm the date.", "Delivery " & Tag, 0)
        AddNote(Link, "E", "Thanks.", "Re: Delivery " & Tag, 1)
        ' The document row is linked to the first e-mail's GUIDNotes with LinkType 'N', making
        ' order.pdf that note's attachment.
        Session.Connections.ExecuteADODotNetCommand("INSERT INTO tbDocument (GUIDLink, LinkType, FileName, FileSize, DateAdded) VALUES ('" & Email("GUIDNotes").ToString() & "', 'N', 'order.pdf', 10, GETDATE())")
        Dim Emails = Shown(New EmailGridInterop)
        Emails.InstantiateGrid()
        Emails.Locked = False
        Emails.LoadGrid(User, "C", Link.ToString(), "E")
        ' The grid's current row, the subject preview and the attachment list inside the preview
        ' all show the first e-mail, "Delivery".
        Assert.AreEqual("Delivery " & Tag, Emails.GetRowValue("EmailSubject"))
        Assert.AreEqual("Delivery " & Tag, Find(Of Windows.Forms.Control)(Emails, "SubjectText").Text)
        Assert.AreEqual("order.pdf", Find(Of Windows.Forms.ListView)(Find(Of AttachmentListControl)(Emails, "AttachList"), "AttachList").Items(0).Text)
        Emails.DeleteAll()
        ' DeleteAll is expected to remove both e-mails from tbNotes. The grid then has no row, so
        ' GetRowValue gives DBNull.
        Assert.AreEqual(0, Session.Connections.ReturnDataTable("SELECT * FROM tbNotes WHERE GUIDLink = '" & Link.ToString() & "'", "tbNotes").Rows.Count)
        Assert.AreEqual(DBNull.Value, Emails.GetRowValue("EmailSubject"))
    End Sub

    <Test>
    Public Sub EmailGridStoresADroppedInternetMessage()
        Dim Link = Guid.NewGuid()
        Dim Emails = Shown(New EmailGridInterop)
        Emails.InstantiateGrid()
        Emails.Locked = False
        Emails.LoadGrid(User, "C", Link.ToString(), "E")
        ' what a mail program offers when one of its messages is dragged
        Dim Data As New Windows.Forms.DataObject("Internet Message (rfc822/rfc1522)", New IO.MemoryStream(Text.Encoding.ASCII.GetBytes(
            "From: buyer@example.com" & vbCrLf & "To: sales@example.com" & vbCrLf & "Subject: Order " & Tag & vbCrLf & vbCrLf & "Ten boxes, please." & vbCrLf)))
        Dim Grid = Emails.Controls.OfType(Of EmailGrid)().Single()
        ' The protected OnDragDrop of the inner EmailGrid is called by reflection with a Copy
        ' drop, standing in for a real drag.
        GetType(Windows.Forms.Control).GetMethod("OnDragDrop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Grid, {New Windows.Forms.DragEventArgs(Data, 0, 0, 0, Windows.Forms.DragDropEffects.Copy, Windows.Forms.DragDropEffects.Copy)})
        ' Single requires that exactly one note was stored for the link, holding the dropped
        ' message's subject.
        Assert.AreEqual("Order " & Tag, Session.Connections.ReturnDataTable("SELECT EmailSubject FROM tbNotes WHERE GUIDLink = '" & Link.ToString() & "'", "tbNotes").Rows.Cast(Of DataRow).Single()("EmailSubject"))
    End Sub

    <Test>
    Public Sub NoteControlPreviewsACompletedNote()
        Dim Note = AddNote(Guid.NewGuid(), "N", "Sent the price list " & Tag, "", 1)
        Dim Preview = Shown(New NoteControl)
        ' The note is completed (1). The asserts expect its body, its logon and a visible notice
        ' panel.
        Preview.LoadFromRow(Session, Note, Nothing)
        Assert.AreEqual("Sent the price list " & Tag, Find(Of Windows.Forms.Control)(Preview, "BodyText").Text)
        Assert.AreEqual(Logon, Find(Of Windows.Forms.Control)(Preview, "FollowupByText").Text)
        Assert.IsTrue(Find(Of Windows.Forms.Control)(Preview, "NoticePanel").Visible)
    End Sub

    <Test>
    Public Sub DroppedInternetMessageIsRead()
        Dim Path = IO.Path.GetTempFileName()
        ' A multipart/alternative message with boundary b1 is built, with one base64-encoded UTF-8
        ' text/plain part. MimeMessage must decode that part for Body.
        IO.File.WriteAllText(Path, "From: buyer@example.com" & vbCrLf & "To: sales@example.com" & vbCrLf & "Subject: Order " & Tag & vbCrLf &
            "Content-Type: multipart/alternative; boundary=""b1""" & vbCrLf & vbCrLf & "--b1" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf &
            "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Ten boxes, please.")) & vbCrLf & "--b1--" & vbCrLf)
        Dim Message As New MimeMessage(Path)
        Assert.AreEqual("Order " & Tag, Message.Subject)
        Assert.AreEqual("buyer@example.com", Message.FromLine)
        Assert.AreEqual("Ten boxes, please.", Message.Body)
    End Sub

    ' A single-part base64 message, wrapped so that "ü" is split across two lines, marked high
    ' priority as mail programs write it.
    <Test>
    Public Sub SinglePartBase64MessageIsReadWithItsPriority()
        Dim Path = IO.Path.GetTempFileName()
        Dim Encoded = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Grüße, ten boxes."))
        IO.File.WriteAllText(Path, "From: buyer@example.com" & vbCrLf & "Subject: Order " & Tag & vbCrLf & "X-Priority: 1 (Highest)" & vbCrLf &
            "Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & Encoded.Substring(0, 4) & vbCrLf & Encoded.Substring(4) & vbCrLf)
        Dim Message As New MimeMessage(Path)
        Assert.AreEqual("Grüße, ten boxes.", Message.Body)
        ' An X-Priority of 1 is expected to read as Importance 2.
        Assert.AreEqual(2, Message.Importance)
    End Sub
#End Region

#Region "Attachments"
    <Test>
    Public Sub AttachmentsListNoServiceWithoutTheSmartVaultLicence()
        Dim Model = CType(Interop.NewAttachmentsModel(), AttachmentsModel)
        Model.SetAttachmentLocation(User, "Customer", Tag, Tag, "Screen Tests", Tag)
        ' SetAttachmentLocation works in the background, so Busy is polled before Services is
        ' read.
        WaitFor(Function() Not Model.Busy)
        ' The licence option is not granted in this installation, so no service is listed and the
        ' panel shows no attachments.
        Assert.IsFalse(App.IsAuthorized(LicenseOption.SmartVault))
        Assert.IsEmpty(Model.Services)
        Dim Panel = Shown(New Attachments)
        Panel.Model = Model
        Assert.AreEqual(0, Panel.AttachmentCount)
    End Sub

    <Test>
    Public Sub AttachmentListShowsANotesFilesWithTheirSizes()
        Dim Note = Guid.NewGuid()
        For Each File In {"prices.pdf,1536", "photo.jpg,1"}
            ' Each entry is split at the comma into a file name and a size, so "prices.pdf,1536"
            ' stores prices.pdf at 1536 bytes.
            Session.Connections.ExecuteADODotNetCommand("INSERT INTO tbDocument (GUIDLink, LinkType, FileName, FileSize, DateAdded, AddedBy) VALUES ('" & Note.ToString() & "', 'N', '" & File.Split(","c)(0) & "', " & File.Split(","c)(1) & ", GETDATE(), '" & Logon & "')")
        Next
        ' Sorting by FileSize descending puts prices.pdf first. The DataView keeps all current
        ' rows, sorted by GUIDLink.
        Dim Files = Session.Connections.ReturnDataTable("SELECT * FROM tbDocument WHERE GUIDLink = '" & Note.ToString() & "' ORDER BY FileSize DESC", "tbDocument")
        Dim List = Shown(New AttachmentListControl)
        List.LoadData(New DataView(Files, "", "GUIDLink", DataViewRowState.CurrentRows), Note)
        Dim Items = Find(Of Windows.Forms.ListView)(List, "AttachList").Items.Cast(Of Windows.Forms.ListViewItem).Select(Function(I) I.Text & " " & I.SubItems(1).Text)
        ' 1536 bytes show as 1536 / 1024 = "1.50 KB", and 1 byte as "1 byte", singular.
        Assert.AreEqual({"prices.pdf 1.50 KB", "photo.jpg 1 byte"}, Items.ToArray())
        Assert.Greater(List.GetHeight(), 0)
    End Sub
#End Region

#Region "Reports"
    ' A report definition with one criterion, and its report file in the company's report folder.
    Private Sub AddReport(ByVal PermissionGroup As String)
        ' An empty Tag.rpt is written under Folder\Reports. The definition row names it and
        ' carries the caller's permission group, and the parameter row ties "Customer" to
        ' tbCustomer.CustId.
        IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "Reports"))
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Reports", Tag & ".rpt"), "")
        Session.Connections.ExecuteADODotNetCommand("INSERT INTO tbReportDefinition (Module, ReportID, ReportFileName, Description, ReportType, PermissionGroup) VALUES ('Customers', '" & Tag & "', '" & Tag & ".rpt', 'Customer list', 'R', '" & PermissionGroup & "'); " &
            "INSERT INTO tbReportParameters (ReportID, Sequence, Name, DBField, Type) VALUES ('" & Tag & "', 1, 'Customer', 'tbCustomer.CustId', 'Customer ID')")
    End Sub

    <Test>
    Public Sub ReportIsViewedWithItsCriterionAndExported()
        AddReport("CustomerInfo")
        Dim Criteria = CType(Interop.NewRptCriteria(), RptCriteria)
        ' The exported text must then contain this criterion as a selection on the parameter's
        ' DBField: {tbCustomer.CustId}='C100'.
        Criteria.Add("Customer", "=", "C100")
        Dim Settings = CType(Interop.NewReportSettings(Session, Tag), ReportSettings)
        Assert.AreEqual("Customer list", Settings.ReportTitle)
        Assert.IsTrue(Settings.CheckLicense())
        Dim Viewer = Shown(New CrystalReportsControl)
        Viewer.Report = Interop.NewReport(Settings, Criteria)
        ' The report is prepared for preview before it is exported and printed.
        CType(Viewer.Report, Report).PrepareForPreview()
        Dim Pdf = IO.Path.Combine(Folder, Tag & ".pdf")
        Viewer.Export(Pdf)
        StringAssert.Contains("Selection: {tbCustomer.CustId}='C100'", IO.File.ReadAllText(Pdf))
        Viewer.PrintReport()
    End Sub

    <Test>
    Public Sub ReportOfAnUnlicensedGroupIsRefused()
        AddReport("JobMgmt")
        ' Of the two groups used here, CustomerInfo passes CheckLicense and JobMgmt is refused.
        Assert.IsFalse(CType(Interop.NewReportSettings(Session, Tag), ReportSettings).CheckLicense())
    End Sub
#End Region

End Class
