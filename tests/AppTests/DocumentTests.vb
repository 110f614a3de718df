Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.Documents

' Business-document jobs through ComInterop, against the SQL Server stand-in (stubs/SqlServer,
' which .ci/run starts). The setup is the start chain of StartTests.
<TestFixture>
Public Class DocumentTests

    ''' <summary>
    ''' The logon doubles as the row the paged lookup test expects to find in tbAccess after
    ''' AddUser, so renaming it changes what that test looks up.
    ''' </summary>
    Private Const CompanyID As String = "TEST"
    Private Const Logon As String = "TST"
    Private Const Password As String = "pw1"
    ''' <summary>
    ''' Opened once for the whole fixture and shared by every test, so rows a test inserts stay for
    ''' the others; tests that insert build their IDs from a fresh GUID so they cannot collide with
    ''' each other or with earlier runs.
    ''' </summary>
    Private Interop As ComInterop
    Private App As Application
    Private User As User
    Private Session As Session

    <OneTimeSetUp>
    Public Sub OpenSession()
        ' The user is added before it is opened, and the session is cast to the concrete Session
        ' type because the tests reach into its Connections and Company members.
        Dim Folder = MakeInstallationFolder("DocumentTests", CompanyID)
        Interop = New ComInterop
        App = OpenApplication(Interop, Folder)
        AddUser(App, CompanyID, Logon, Password)
        User = OpenUser(App, CompanyID, Logon, Password)
        Session = CType(User.OpenSession(), Session)
    End Sub

    <OneTimeTearDown>
    Public Sub CloseApplication()
        ' Session, user and application are handed over in the reverse of the order they were
        ' opened in.
        CloseAll(Session, User, App)
    End Sub

    <Test>
    Public Sub FreeTextAddressIsParsedIntoItsFields()
        ' Parse splits the free text by line: the first line becomes the street, and the second is
        ' split at the comma into the city and then at the space into state and zip.
        Dim Address = CType(Interop.NewAddressBase(User), AddressBase)
        Address.Parse("1 Main St" & vbCrLf & "Springfield, IL 62701")
        Assert.AreEqual("1 Main St", Address.Address1)
        Assert.AreEqual("Springfield", Address.City)
        Assert.AreEqual("IL", Address.State)
        Assert.AreEqual("62701", Address.Zip)
    End Sub

    <Test>
    Public Sub LineTaxIsComputedFromTheCategoryRates()
        Dim Category = Guid.NewGuid(), TaxID = Guid.NewGuid()
        ' A tax ID at rate 8 is linked to a new category, so the category's combined rate is 8: a
        ' subtotal of 100 yields 100 × 8 / 100 = 8.
        Session.Connections.ExecuteADODotNetCommand("INSERT INTO tbTaxID (GUIDTaxID, TaxID, TaxRate, Active) VALUES ('" & TaxID.ToString & "', 'DT8', 8, 1); INSERT INTO tbTaxCatDefinition (GUIDTaxCategory, GUIDTaxID) VALUES ('" & Category.ToString & "', '" & TaxID.ToString & "')")
        ' The insert stores the plain GUID text, while the category is looked up by the braced "B"
        ' form of the same GUID.
        Dim Data As New Tax.CategoryData(Session, Category.ToString("B"))
        Assert.AreEqual(8D, Data.CalculateTax(False, 100D, Tax.AmountTypeEnum.Subtotal))
    End Sub

    <Test>
    Public Sub ExpressionIsEvaluatedAndALeftoverTokenReported()
        Dim Message As String = Nothing
        ' Multiplication binds first, giving 2 + 12 = 14, and on success the message comes back as
        ' an empty string rather than Nothing.
        Assert.AreEqual(14D, Interop.NewCommon().EvaluateExpression("2+3*4", Message))
        Assert.AreEqual("", Message)
        ' After "1", a space and then a second number at position 3 (counting from 1) is left
        ' over, and that leftover token is what gets reported.
        Interop.NewCommon().EvaluateExpression("1 2", Message)
        Assert.AreEqual("Unexpected number at character 3", Message)
    End Sub

    ' A recordset filter in ors of ands keeps its <= and >= operators whole and the group after a double "not";
    ' an empty filter stays empty.
    <Test>
    Public Sub RecordsetFilterKeepsTwoCharacterComparisonsAndADoublyNegatedGroup()
        ' The "and" distributes over the bracketed "or", A and (B or C) becoming (A and B) or (A
        ' and C), while "<=" and ">=" each stay one token.
        Assert.AreEqual("((Qty >= 5 and Price <= 10) or (Qty >= 5 and Price > 20))", Interop.NewCommon().RecordsetFilterParser_ToOrsOfAnds("Qty >= 5 and (Price <= 10 or Price > 20)"))
        ' Two "not"s cancel, so the group comes back unchanged in its outer brackets.
        Assert.AreEqual("(Qty = 1 or Qty = 2)", Interop.NewCommon().RecordsetFilterParser_ToOrsOfAnds("not not (Qty = 1 or Qty = 2)"))
        Assert.AreEqual("", Interop.NewCommon().RecordsetFilterParser_ToOrsOfAnds(""))
    End Sub

    ' A paged lookup with its row count and no sort order still gives its rows.
    <Test>
    Public Sub PagedLookupWithoutASortGivesItsRows()
        ' The empty fourth argument is the missing sort order; the SQL that comes back is run as
        ' is, and its first row must be the logon's own access row.
        Dim Sql = Interop.NewCommon().Lookup_GetDataSql("SELECT ID FROM tbAccess", "ID", "ID='" & Logon & "'", "", 0, 10, True)
        Assert.AreEqual(Logon, Session.Connections.ReturnDataTable(Sql, "Lookup").Rows(0)("ID"))
    End Sub

    <Test>
    Public Sub PercentagesAreSubtractedAndANegatedOneTakesOff()
        Dim Message As String = Nothing
        ' A percentage on its own is a fraction, so this is 0.10 − 0.05 = 0.05.
        Assert.AreEqual(0.05D, Interop.NewCommon().EvaluateExpression("10%-5%", Message))
        ' A percentage added to a number applies to that number, so −10% of 100 is −10 and the
        ' result is 100 − 10 = 90.
        Assert.AreEqual(90D, Interop.NewCommon().EvaluateExpression("100+-10%", Message))
        Assert.AreEqual("", Message)
    End Sub

    ' The message goes to an SMTP listener of the test's own on this machine, which answers every
    ' command and keeps the lines it is sent.
    <Test>
    Public Sub EmailWithTwoRecipientsAndAnAttachmentIsSentBySMTP()
        ' Port 0 lets the system pick a free port; the real port is read back from LocalEndpoint
        ' before the client connects.
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        Dim Received As New List(Of String)
        ' The listener runs on its own task: it greets with 220, answers each command with 250,
        ' answers DATA with 354 and then takes the message lines up to the lone ".", and ends with
        ' 221 on QUIT or when the stream closes. Received is filled on that task and read only
        ' after Server.Wait returns.
        Dim Server = Threading.Tasks.Task.Run(
            Sub()
                ' AutoFlush sends each reply at once, so the client never waits on buffered text,
                ' and SMTP needs CRLF line ends.
                Using Client = Listener.AcceptTcpClient(), Reader As New IO.StreamReader(Client.GetStream()), Writer As New IO.StreamWriter(Client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Writer.WriteLine("220 ready")
                    Dim Line = Reader.ReadLine()
                    ' ReadLine returns Nothing once the client closes the connection, which ends
                    ' the loop even when no QUIT arrives.
                    Do While Line IsNot Nothing AndAlso Line <> "QUIT"
                        Received.Add(Line)
                        If Line = "DATA" Then
                            Writer.WriteLine("354 go on")
                            Do
                                Line = Reader.ReadLine()
                                Received.Add(Line)
                            Loop Until Line = "." OrElse Line Is Nothing
                        End If
                        Writer.WriteLine("250 ok")
                        Line = Reader.ReadLine()
                    Loop
                    Writer.WriteLine("221 bye")
                End Using
            End Sub)
        ' A temporary file gives the attachment a unique name, which is then looked for among the
        ' lines the listener received.
        Dim Attached = IO.Path.GetTempFileName()
        IO.File.WriteAllText(Attached, "attached text")
        Dim Message = CType(Interop.NewEmailMessage(), EmailMessage)
        Message.FromAddress = "sender@example.com"
        Message.MessageSubject = "Your order"
        Message.MessageText = "Attached."
        Message.AddRecipient("buyer@example.com", "Buyer", MessageRecipientType.eRecipientTypeTo)
        Message.AddRecipient("clerk@example.com", "Clerk", MessageRecipientType.eRecipientTypeCC)
        Message.AddAttachment(Attached)
        Dim Endpoint = CType(Listener.LocalEndpoint, Net.IPEndPoint)
        Dim Smtp = Interop.NewSMTP(Endpoint.Address.ToString(), Endpoint.Port, "", "", False)
        Smtp.Send(Message)
        Smtp.Close()
        ' Waiting for the listener both bounds the test at ten seconds and makes sure Received is
        ' complete before it is read.
        Assert.IsTrue(Server.Wait(10000))
        Listener.Stop()
        ' Each recipient, the To and the CC alike, gets its own RCPT TO command, in the order the
        ' recipients were added.
        Assert.AreEqual({"RCPT TO:<buyer@example.com>", "RCPT TO:<clerk@example.com>"}, Received.Where(Function(L) L.StartsWith("RCPT TO:")).ToArray())
        Assert.IsTrue(Received.Any(Function(L) L.Contains(IO.Path.GetFileName(Attached))))
    End Sub

    <Test>
    Public Sub CustomerWithEmptyIDIsNotFound()
        ' An empty ID throws rather than returning an empty customer.
        Assert.Throws(Of ACCTivateException)(Sub() Customer.LoadByCustomerID(Session, ""))
    End Sub

    ' A child ID that customers under two parents share finds neither of them; a parent's own ID is found.
    <Test>
    Public Sub ChildIDSharedUnderTwoParentsFindsNoCustomer()
        ' A random eight-character suffix keeps the ID unique in the shared database.
        Dim ID = "DS" & Guid.NewGuid().ToString("N").Substring(0, 8)
        For Each Parent In {"P1", "P2"}
            ' Each pass inserts a parent with the GUID in @p0 and the ID "P1…" or "P2…", then a
            ' child whose CustId is the bare ID with GUIDParent set to @p0; after both passes the
            ' bare ID is used twice.
            Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCustomer (GUIDCustomer, CustId) VALUES (@p0, @p1); INSERT INTO tbCustomer (GUIDCustomer, CustId, GUIDParent) VALUES (NEWID(), @p2, @p0)", Guid.NewGuid(), Parent & ID, ID)
        Next
        ' The shared child ID matches two customers, so the lookup gives Nothing instead of
        ' picking one.
        Assert.IsNull(Customer.GetGUIDCustomerFromCustomerID(Session, ID))
        Assert.IsNotNull(Customer.GetGUIDCustomerFromCustomerID(Session, "P1" & ID))
    End Sub

    ' A customer referred by another name (ReferredByType O) reads the name back when loaded.
    <Test>
    Public Sub CustomerReferredByAnotherNameReadsItBack()
        Dim ID = "DR" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The name must exist in tbOtherName before the customer refers to it.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbOtherName (GUIDOtherName, Name) VALUES (NEWID(), @p0)", "Trade show " & ID)
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = ID
        Customer.ReferredByType = "O"
        Customer.ReferredBy = "Trade show " & ID
        Customer.Update()
        Assert.AreEqual("Trade show " & ID, Customer.LoadByCustomerID(Session, ID).ReferredBy)
    End Sub

    ' A customer referred by a vendor reads back the vendor's ID, and saving that value keeps the referrer.
    <Test>
    Public Sub CustomerReferredByAVendorKeepsItWhenSavedAgain()
        Dim ID = "DV" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbVendor (GUIDVendor, VendorID, Name, Active) VALUES (NEWID(), @p0, @p1, 1)", "K" & ID, "Kiln Pottery " & ID)
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = ID
        Customer.ReferredByType = "V"
        Customer.ReferredBy = "K" & ID
        Customer.Update()
        Dim Loaded = Customer.LoadByCustomerID(Session, ID)
        ' Writing the loaded value back unchanged checks that the value ReferredBy reads, the
        ' vendor's ID, is also a value it accepts on write.
        Loaded.ReferredBy = Loaded.ReferredBy
        Loaded.Update()
        Assert.AreEqual("K" & ID, Customer.LoadByCustomerID(Session, ID).ReferredBy)
    End Sub

    ' A customer given a currency code by the Currency property keeps that currency.
    <Test>
    Public Sub CustomerCurrencySetByCodeIsSaved()
        ' The currency code is three random hex characters in upper case, and it is inserted
        ' inactive (IsActive 0).
        Dim ID = "DC" & Guid.NewGuid().ToString("N").Substring(0, 8), Code = Guid.NewGuid().ToString("N").Substring(0, 3).ToUpper()
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbCurrency (GUIDCurrency, CurrencyCode, IsActive) VALUES (NEWID(), @p0, 0)", Code)
        ' Company data is reread after the insert and before the customer is given the code.
        Session.Company.RefreshInPlace()
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = ID
        Customer.Currency = Code
        Customer.Update()
        Assert.AreEqual(Code, Customer.LoadByCustomerID(Session, ID).Currency)
    End Sub

    ' A terms code of the user's with the columns given, as the company's list (Company.TermsCode) hands it to Terms.CalculateTerms.
    Private Function NewTerms(ByVal Columns As String, ByVal ParamArray Values() As Object) As DataRow
        Dim Code = "DT" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The first parameter is the code and the rest follow as @p1 onwards; with two values the
        ' text becomes ", @p1, @p2", and the code is put ahead of the values so the indices line
        ' up.
        Exec(Session.Connections.ConnectionADODotNet, "INSERT INTO tbTermsCode (GUIDTerms, Status, TermsCode, " & Columns & ") VALUES (NEWID(), 1, @p0" & String.Concat(Enumerable.Range(1, Values.Length).Select(Function(i) ", @p" & i)) & ")", {CObj(Code)}.Concat(Values).ToArray())
        Session.Company.RefreshInPlace()
        ' Single fails the test unless exactly one row of the refreshed list has the new code.
        Return Session.Company.TermsCode.Select("TermsCode = '" & Code & "'").Single()
    End Function

    ' From the 31st into a shorter month: end of month, end of next month, and day 31 of next month.
    <Test>
    Public Sub EndOfMonthTermsFromThe31stFallInTheirMonth()
        ' From 31 January 2024: end of month gives the same day; end of next month gives 29
        ' February, since 2024 is a leap year; and day 31 of next month is cut back to 29
        ' February, February's last day.
        Assert.AreEqual(#2024-01-31#, Terms.CalculateTerms(NewTerms("DueDays, TypeOfDueDays", 0, Terms.ENTermsType.ttLastDayOfMonth), #2024-01-31#).DueDate)
        Assert.AreEqual(#2024-02-29#, Terms.CalculateTerms(NewTerms("DueDays, TypeOfDueDays", 0, Terms.ENTermsType.ttLastDayOfNextMonth), #2024-01-31#).DueDate)
        Assert.AreEqual(#2024-02-29#, Terms.CalculateTerms(NewTerms("DueDays, TypeOfDueDays", 31, Terms.ENTermsType.ttDayOfNextMonth), #2024-01-31#).DueDate)
    End Sub

    ' 2% in 10 days, net 30, stored as the Intacct sync stores it (no type of discount days); and
    ' the 15th, or the 15th of next month when that is within 10 days, 1% by the 25th.
    <Test>
    Public Sub DiscountAndNextDateTermsGiveTheirDueAndDiscountDates()
        ' The values match the columns in order: 30 days, by number of days; 10 discount days; 2
        ' percent. From 10 January that gives due 9 February, discount by 20 January, and 2% of
        ' 250 = 5.
        Dim Net30 = Terms.CalculateTerms(NewTerms("DueDays, TypeOfDueDays, DiscountDays, DiscountPct", 30, Terms.ENTermsType.ttNumberOfDays, 10, 2), #2024-01-10#, 250D)
        Assert.AreEqual(#2024-02-09#, Net30.DueDate)
        Assert.AreEqual(#2024-01-20#, Net30.DiscountDate)
        Assert.AreEqual(5D, Net30.DiscountAvailable)
        ' Due on the 15th: 15 January is only 5 days after 10 January, within the 10-day limit, so
        ' the due date moves to 15 February. The discount date is the 25th: 25 January is 15 days
        ' away, so it stays in January.
        Dim NextDate = Terms.CalculateTerms(NewTerms("DueDays, TypeOfDueDays, DueNextMonthDays, DiscountDays, TypeOfDiscountDays, DiscountPct", 15, Terms.ENTermsType.ttNextDate, 10, 25, Terms.ENTermsType.ttNextDate, 1), #2024-01-10#)
        Assert.AreEqual(#2024-02-15#, NextDate.DueDate)
        Assert.AreEqual(#2024-01-25#, NextDate.DiscountDate)
    End Sub

    <Test>
    Public Sub CustomerIsSavedAndLoadedBackWithAShipToAndAContact()
        Dim ID = "DT" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = ID
        Customer.Name = "Document Tests"
        ' The ship-to and the contact are created through the customer and saved with it by the
        ' single Update.
        Dim ShipTo = Customer.CreateCustomerShipTo()
        ShipTo.LocationID = "Dock"
        ShipTo.City = "Springfield"
        Customer.CreateCustomerContact().Name = "Pat Buyer"
        Customer.Update()
        Dim Loaded = Customer.LoadByCustomerID(Session, ID)
        Assert.AreEqual("Document Tests", Loaded.Name)
        Assert.AreEqual("Springfield", Loaded.FindShipTo("Dock").City)
        Assert.AreEqual("Pat Buyer", Loaded.CustomerContacts.Single().Name)
    End Sub

    ' Deleting a customer deletes its contact with it.
    <Test>
    Public Sub CustomerIsDeletedWithItsContact()
        Dim ID = "DD" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Customer = CType(Interop.NewCustomer(Session), Customer)
        Customer.CustId = ID
        Customer.CreateCustomerContact().Name = "Pat Buyer"
        Customer.Update()
        Dim Loaded = Customer.LoadByCustomerID(Session, ID)
        ' Delete only marks the customer; nothing is written until Update.
        Loaded.Delete()
        Loaded.Update()
        ' The contact count is taken straight from the database, using the customer's GUID parsed
        ' from its string form.
        Assert.AreEqual(0, CInt(Scalar(Session.Connections.ConnectionADODotNet, "SELECT COUNT(*) FROM tbCustomerContact WHERE GUIDCustomer = @p0", Guid.Parse(Customer.GUIDCustomer))))
    End Sub

    ' A row deleted in the source table is deleted in the copy too, beside a changed one.
    <Test>
    Public Sub CopyChangesDeletesTheRowDeletedInTheSource()
        ' Both tables are filled alike and accepted, so every row starts Unchanged; the source
        ' then gets one deleted row and one modified row, matched to the copy by ID.
        Dim FromTable As New DataTable, ToTable As New DataTable
        For Each Table In {FromTable, ToTable}
            Table.Columns.Add("ID", GetType(Integer))
            Table.Columns.Add("Note", GetType(String))
            Table.Rows.Add(1, "a")
            Table.Rows.Add(2, "b")
            Table.AcceptChanges()
        Next
        FromTable.Rows(0).Delete()
        FromTable.Rows(1)("Note") = "c"
        Common.CopyChanges(FromTable, ToTable, "ID")
        ' DataTable.Select() with no arguments returns only current rows, so a row that is merely
        ' marked deleted in the copy is already left out.
        Assert.AreEqual({"c"}, ToTable.Select().Select(Function(R) R("Note")).ToArray())
    End Sub

    <Test>
    Public Sub OriginalValueOfADeletedRowIsRead()
        Dim Table As New DataTable
        Table.Columns.Add("Note", GetType(String))
        Table.Rows.Add("a")
        Table.AcceptChanges()
        ' ADO.NET throws on a deleted row's current version, so the value read must come from the
        ' row's original version.
        Table.Rows(0).Delete()
        Assert.AreEqual("a", Interop.NewCommon().GetValue(Table.Rows(0), "Note", True))
    End Sub

    ' A number is read as an OLE Automation date, as a date held in a Double is.
    <Test>
    Public Sub NumberIsReadAsADate()
        ' OLE Automation dates count days from 30 December 1899, so day 2 is 1 January 1900, and
        ' the half day adds 12 hours.
        Assert.AreEqual(New Date(1900, 1, 1), Common.ToNullableDate(2))
        Assert.AreEqual(New Date(1900, 1, 1, 12, 0, 0), Common.ToNullableDate(2.5D))
    End Sub

End Class
