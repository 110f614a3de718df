' Queues bulk edits to sales orders, with optional picklist creation, onto the inherited
' background task queue. QueueOrderChanges copies the order GUIDs and a two-column property/value
' table into a Task and passes it to QueueTask, which starts the worker thread. The worker later
' calls Task.Run. Run loads each order, applies every property change, saves orders whose log
' stayed empty, and collects the orders that should get picklists. It then creates those picklists
' in one call and adds a single notification result that summarizes the counts.
Namespace ACCTivateApp.ACCTivate
Partial Public Class BackgroundOrderChanges
    Inherits BackgroundProcess
    Implements ACCTivateAppInterfaces.IBackgroundOrderChanges

    Public Sub New(User As User)
        MyBase.New(User)
    End Sub

    ''' <summary>
    ''' Holds its inputs as public fields, which QueueOrderChanges sets before queuing and Run reads
    ''' on the worker thread.
    ''' </summary>
    Public Class Task
        Inherits BackgroundTask

        Public GUIDOrders As String()
        ''' <summary>
        ''' Each row is one change: column 0 holds the property name and column 1 holds its value as
        ''' text.
        ''' </summary>
        Public PropertyChanges As String(,)
        Public CreatePicklists As Boolean
        Public GroupPicklists As Boolean

        Public Overrides Sub Run(Process As BackgroundProcess)

            Dim Log As New DataExchange.Log
            Dim Modified As Integer
            Dim ModifyErrors As Integer
            Dim ModifyFirstError As String = ""
            Dim CreatedPicklists As Integer
            Dim Picklists As List(Of Documents.Picklist)
            Dim GUIDOrdersForPicklists As New List(Of Guid)
            Dim ServersideStatuses As String

            Using Session As Session = Process.User.OpenSession

                ' Modify any inputed properties on sales orders.
                ServersideStatuses = ""
                For Each GUIDOrder In GUIDOrders

                    ' Each order starts from the requested flag. A workflow status change can turn
                    ' it on, and a logged problem turns it off.
                    Dim bCreatePicklist As Boolean = CreatePicklists

                    ' Orders are loaded and edited only when the table has a row and its first
                    ' property name is non-empty. For example, PropertyChanges(0, 0) = "" skips
                    ' loading, and only CreatePicklists then decides whether a picklist is made.
                    If UBound(PropertyChanges) >= 0 AndAlso PropertyChanges(0, 0) <> "" Then

                        ' If the order does not load, it counts neither as modified nor as an
                        ' error, but it is still queued for a picklist when CreatePicklists is
                        ' set.
                        Dim SalesOrder As Documents.SalesOrder = Documents.SalesOrder.LoadOrder(Session, GUIDOrder, serverSide:=True)
                        If SalesOrder IsNot Nothing Then

                            ' Set each property.
                            Log.Clear()
                            ' One Log object is reused for every order and cleared first, so its
                            ' count reflects only this order's SetProperty problems.
                            SalesOrder.Log = Log
                            For Row As Integer = 0 To UBound(PropertyChanges)
                                Dim Property_ As String = PropertyChanges(Row, 0)
                                Dim Value As String = PropertyChanges(Row, 1)
                                SalesOrder.SetProperty(Property_, Value, Common.DefaultConverter)

                                ' Determine if we should create a picklist then.
                                If LCase(Property_) = LCase("GUIDOrderWorkFlowStatus") Then
                                    ' This check runs after SetProperty, so it tests the order's
                                    ' new workflow status.
                                    If Documents.Picklist.StatusIsInList(SalesOrder.GUIDOrderWorkFlowStatus,
                                                                         ServersideStatuses) Then
                                        bCreatePicklist = True
                                    End If
                                End If

                            Next Row

                            ' If problem, stop.
                            If Log.Count > 0 Then
                                ' Any log entry, whatever its type, fails the whole order and
                                ' skips the save. Only the first message across all orders is kept
                                ' for the summary.
                                ModifyErrors += 1
                                If ModifyFirstError = "" Then ModifyFirstError = CStr2(Log(0)!Message)
                                bCreatePicklist = False
                            Else

                                ' Update but do not complete.  
                                SalesOrder.Update(serverSide:=False)
                                ' Counts only orders that were saved.
                                Modified += 1
                            End If
                        End If
                    End If

                    ' Determine if we should create a picklist.
                    If bCreatePicklist Then GUIDOrdersForPicklists.Add(ToGuid(GUIDOrder))

                Next GUIDOrder

                ' Perform picklist creation code
                Picklists = New List(Of Documents.Picklist)
                ' Picklists are made only when the company has advanced picking enabled. Otherwise
                ' the list stays empty and the count stays zero.
                If Process.User.Company.IsAdvancedPickingEnabled AndAlso GUIDOrdersForPicklists.Count > 0 Then
                    Picklists = Documents.Picklist.CreateAndUpdatePicklists(Session, GUIDOrdersForPicklists, Description:="", GroupPicklists:=GroupPicklists)
                    ' A Nothing result adds nothing to the created count.
                    If Picklists IsNot Nothing Then CreatedPicklists += Picklists.Count
                End If
            End Using

            ' Send email notification with results.
            Dim GUIDs = (From Document As Documents.Picklist In Picklists Select Document.GUIDPicklist).ToArray
            Dim Message As String = ""
            ' Example: 3 saved and 1 failed with message X gives "3 orders changed, 1 order could
            ' not be modified.", then two new lines and "Reasons include: X".
            If Modified > 0 OrElse ModifyErrors > 0 Then
                Message = CStr(Modified) & " order" & If(Modified = 1, "", "s") & " changed"
                If ModifyErrors > 0 Then
                    Message &=
                        ", " & CStr(ModifyErrors) & " order" & If(ModifyErrors = 1, "", "s") & " could not be modified." & _
                        If(ModifyFirstError <> "", ControlChars.NewLine & ControlChars.NewLine & "Reasons include: " & ModifyFirstError, "")
                Else
                    Message &= "."
                End If
            End If
            ' The picklist sentence appears whenever creation was requested, even as "0 picklists
            ' created.". It is separated from an earlier sentence by two spaces.
            If CreatedPicklists > 0 OrElse CreatePicklists Then
                Message &=
                    If(Message <> "", "  ", "") & _
                    CStr(CreatedPicklists) & " picklist" & If(CreatedPicklists = 1, "", "s") & " created."
            End If
            ' A result is always added, with the picklist GUIDs, even when Message is empty.
            Process.AddResult(New BackgroundResultDocumentNotification(Me, True, "PL", GUIDs, Message))

            ' Base functionality.
            MyBase.Run(Process)
        End Sub

    End Class

    ''' <summary>
    ''' Returns the same Task object that was queued, so the caller can poll its Running and
    ''' Completed flags. QueueTask throws if a stop was already requested.
    ''' </summary>
    Public Function QueueOrderChanges(GUIDOrders As String(),
                                     PropertyChanges As String(,),
                                     CreatePicklists As Boolean,
                                     GroupPicklists As Boolean) As Task

        Dim T As New Task With {
            .GUIDOrders = GUIDOrders,
            .PropertyChanges = PropertyChanges,
            .CreatePicklists = CreatePicklists,
            .GroupPicklists = GroupPicklists}

        Return CType(QueueTask(T), Task)
    End Function

    Private Function IBackgroundOrderChanges_QueueOrderChanges(ByRef GUIDOrders As String(),
                                     ByRef PropertyChanges As String(,),
                                     CreatePicklists As Boolean,
                                     GroupPicklists As Boolean) As ACCTivateAppInterfaces.IBackgroundTask Implements ACCTivateAppInterfaces.IBackgroundOrderChanges.QueueOrderChanges
        ' The ByRef arrays are only read and passed on, so the caller's references never change.
        Return QueueOrderChanges(GUIDOrders, PropertyChanges, CreatePicklists, GroupPicklists)
    End Function
End Class
End Namespace
