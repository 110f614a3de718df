' Serves as the base view model for detail screens and exposes change notification for data
' binding. Setting ID calls the derived class's IDChanged hook and then announces the change.
' Errors raised during notification or passed in by derived classes go to ProviderException, which
' feeds the Exception, IsFaulted and ErrorMessage properties. Shared helpers turn amounts, prices,
' dates and data rows into display text, colors and icon names. The user's company settings decide
' currency formatting, and the user's options hold the timeline type selections under a key built
' from DetailType.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Public MustInherit Class DetailViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Declared WithEvents so derived classes can attach Handles clauses to the task wrapper's
    ''' events; Results hands out this same instance.
    ''' </summary>
    Protected WithEvents _Results As NotifyTaskCompletion(Of DataSet)
    Protected _ID As Object

    ''' <summary>
    ''' Besides describing the screen, this value forms part of the option key used by
    ''' RestoreTimelineTypeSelections and SaveTimelineTypeSelections.
    ''' </summary>
    Public ReadOnly DetailType As DataPresentationTypes
    Protected _User As User
    Protected _Caption As String

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub New(User As IUser, DetailType As DataPresentationTypes)
        _User = User
        Me.DetailType = DetailType
    End Sub
    ''' <summary>
    ''' The setter has no equality check, so assigning the same ID again still runs IDChanged.
    ''' IDChanged runs before PropertyChanged fires, so the derived class starts its reload before
    ''' bound controls see the new ID.
    ''' </summary>
    Public Property ID As Object
        Get
            Return _ID
        End Get
        Set(value As Object)
            _ID = value
            IDChanged()
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ID"))
        End Set
    End Property
    Public ReadOnly Property Results As NotifyTaskCompletion(Of DataSet)
        Get
            Return _Results
        End Get
    End Property
    Public ReadOnly Property Caption As String
        Get
            Return _Caption
        End Get
    End Property
    ''' <summary>
    ''' Only ProviderException assigns the backing field, and calling it with Nothing clears the
    ''' fault.
    ''' </summary>
    Public ReadOnly Property Exception As Exception
        Get
            Return _exception
        End Get
    End Property
    Public ReadOnly Property IsFaulted As Boolean
        Get
            Return Exception IsNot Nothing
        End Get
    End Property
    Public ReadOnly Property ErrorMessage As String
        Get
            Return Exception?.Message
        End Get
    End Property
    ''' <summary>
    ''' A Results or Timeline of Nothing counts as still loading, so the spinner is shown before the
    ''' task exists. Timeline view models also keep the spinner up while their timeline loads.
    ''' </summary>
    Public Overridable ReadOnly Property ShowSpinner As Boolean
        Get
            If TypeOf Me Is ITimelineViewModel Then
                Return (If(Results?.IsNotCompleted, True) OrElse If(DirectCast(Me, ITimelineViewModel).Timeline?.IsLoading, True))
            Else
                Return If(Results?.IsNotCompleted, True)
            End If
        End Get
    End Property
    Public ReadOnly Property IsMultiCurrency As Boolean
        Get
            Return _User.Company.IsMulticurrencyEnabled
        End Get
    End Property
    Public ReadOnly Property HomeCurrencyCode As String
        Get
            Return _User.Company.HomeCurrencyCode
        End Get
    End Property
    ''' <summary>
    ''' With multicurrency on, "Total" and "USD" give "Total [USD]"; otherwise the heading is
    ''' returned unchanged.
    ''' </summary>
    Protected Function AddCurrencyCode(Heading As String, CurrencyCode As String) As String
        If IsMultiCurrency Then
            Return $"{Heading} [{CurrencyCode}]"
        Else
            Return Heading
        End If
    End Function
    ''' <summary>
    ''' Amounts use the culture's currency decimal count. FormatPrice below keeps up to seven
    ''' decimals.
    ''' </summary>
    Public Function FormatAmount(Amount As Decimal?) As String
        Return FormatCurrencyString(IsMultiCurrency, Amount, True)
    End Function
    Public Function FormatPrice(Amount As Decimal?) As String
        Return FormatCurrencyString(IsMultiCurrency, Amount, False)
    End Function
    ''' <summary>
    ''' This shared overload lets the shared FormatInfo format prices without an instance, passing
    ''' the multicurrency flag in directly.
    ''' </summary>
    Private Shared Function FormatPrice(IsMultiCurrency As Boolean, Amount As Decimal?) As String
        Return FormatCurrencyString(IsMultiCurrency, Amount, False)
    End Function
    ''' <summary>
    ''' Null gives an empty string. In multicurrency mode no currency symbol is written and
    ''' negatives are shown in parentheses: with 2 currency digits, -1234.5 becomes "(1,234.50)" and
    ''' a price of 1.2345 becomes "1.2345". In single-currency mode amounts use the culture's "c"
    ''' format and prices go through DecimalToCurrencyString.
    ''' </summary>
    Private Shared Function FormatCurrencyString(IsMultiCurrency As Boolean, Amount As Decimal?, UseLocaleDecimals As Boolean) As String
        If Amount Is Nothing Then
            Return ""
        ElseIf IsMultiCurrency Then
            Dim FormatString As String
            If UseLocaleDecimals Then
                FormatString = "#,0." + New String("0"c, Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits)
            Else
                FormatString = "#,0.00#####"
            End If
            If Amount < 0 Then
                Return (-Amount).Value.ToString("(" + FormatString + ")")
            Else
                Return Amount.Value.ToString(FormatString)
            End If
        ElseIf UseLocaleDecimals Then
            Return Amount.Value.ToString("c")
        Else
            Return DecimalToCurrencyString(Amount)
        End If
    End Function
    ''' <summary>
    ''' Exceptions thrown by handlers are routed into the fault properties instead of reaching the
    ''' code that set the property. ProviderException raises its events directly, so a handler that
    ''' throws there is not caught again here.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        Try
            RaiseEvent PropertyChanged(Me, e)
        Catch ex As Exception
            ProviderException(ex)
        End Try
    End Sub
    Private _exception As Exception
    ''' <summary>
    ''' An AggregateException with exactly one inner exception, the usual shape of a failed task, is
    ''' unwrapped so ErrorMessage shows the real cause. Aggregates with several inner exceptions are
    ''' kept whole. The three notifications refresh any bound error display.
    ''' </summary>
    Protected Sub ProviderException(ex As Exception)
        If TypeOf ex Is AggregateException AndAlso DirectCast(ex, AggregateException).InnerExceptions.Count = 1 Then
            _exception = ex.InnerException
        Else
            _exception = ex
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ErrorMessage"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Exception"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsFaulted"))
    End Sub
    ''' <summary>
    ''' The check passes only when the inner exception is a SqlException whose own inner exception
    ''' is a Win32Exception with native code 258. Each TypeOf test returns False on Nothing, so a
    ''' missing link in the chain simply yields False.
    ''' </summary>
    Protected Shared Function IsExecutionTimedOut(Ex As AggregateException) As Boolean
        Return TypeOf Ex.InnerException Is SqlClient.SqlException AndAlso
            TypeOf Ex.InnerException.InnerException Is ComponentModel.Win32Exception AndAlso
            DirectCast(Ex.InnerException.InnerException, ComponentModel.Win32Exception).NativeErrorCode = 258
    End Function

    ''' <summary>
    ''' Called by the ID setter after the new value is stored; derived classes load their data here.
    ''' </summary>
    Protected MustOverride Sub IDChanged()

    ''' <summary>
    ''' An entry with a Nothing ID acts as a select-all entry: checking it selects every entry that
    ''' has an ID. Checking a specific type selects the first list entry too, but only once no entry
    ''' with an ID remains unselected.
    ''' </summary>
    Friend Sub TimelineTypeChecked(TypeList As TimelineTypeList,
                                   TimelineType As TimelineType)
        Dim NeedRefresh As Boolean
        If TimelineType.ID Is Nothing Then
            For Each t In TypeList
                If t.ID IsNot Nothing Then
                    t.IsSelected = True
                End If
            Next
            NeedRefresh = True
        ElseIf Not TypeList.Where(Function(t) Not t.IsSelected And t.ID IsNot Nothing).Any() Then
            TypeList(0).IsSelected = True
            NeedRefresh = True
        End If
        If NeedRefresh Then
        End If
    End Sub
    ''' <summary>
    ''' Unchecking the Nothing-ID entry clears every entry that has an ID. Unchecking any other
    ''' entry clears only the first list entry.
    ''' </summary>
    Friend Sub TimelineTypeUnchecked(TypeList As TimelineTypeList,
                                     TimelineType As TimelineType)
        Dim NeedRefresh As Boolean
        If TimelineType.ID Is Nothing Then
            For Each t In TypeList
                If t.ID IsNot Nothing Then
                    t.IsSelected = False
                End If
            Next
            NeedRefresh = True
        ElseIf TypeList(0).IsSelected Then
            TypeList(0).IsSelected = False
        End If
        If NeedRefresh Then
        End If
    End Sub

    ''' <summary>
    ''' For example, quantity 12, price 3.5, unit "ea" and a date give "12 at $3.50/ea on " plus the
    ''' short date under a single-currency en-US culture. The unit follows the price after "/", or
    ''' follows the quantity after a space when there is no price.
    ''' </summary>
    Protected Shared Function FormatInfo(Quantity As Decimal?, Price As Decimal?, Unit As String, TransDate As Date?, IsMultiCurrency As Boolean) As String
        Dim sb As New Text.StringBuilder
        ' Saying on 1/31/2014 rather then "on 31-Jan-2014" b/c hope for an English major to translate "31-Jan-2014" to other languages isn't likely.
        If Quantity IsNot Nothing Then
            sb.Append(Quantity.Value.ToString("#,0.###"))
        End If
        If Price IsNot Nothing Then
            sb.AppendFormat("{0}{1}", If(sb.Length > 0, " at ", ""), FormatPrice(IsMultiCurrency, Price))
        End If
        If Not String.IsNullOrWhiteSpace(Unit) Then
            sb.AppendFormat("{0}{1}", If(Price Is Nothing, " ", "/"), Unit)
        End If
        If TransDate IsNot Nothing Then
            sb.AppendFormat("{0}on {1:d}", If(sb.Length > 0, " ", ""), TransDate.Value)
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns the label and brush for an order's most urgent date. Completed ("C") or cancelled
    ''' ("X") orders with a status date show that date in black. Otherwise passed dates come first
    ''' in red, then a future Not Before or a date within a week in orange, then any remaining date
    ''' in green, and the entry date is the fallback. A requested date counts only when no promised
    ''' date exists. For example, with promised in two days and requested five days ago, the result
    ''' is "Promised" in orange. When no date applies, the text is Nothing and the brush is black.
    ''' </summary>
    Protected Friend Shared Function GetPriorityDate(OrderStatus As String, EntryDate As Date?, StatusDate As Date?, RequestedShipDate As Date?, ShipmentPromisedDate As Date?, DontShipBefore As Date?, DontShipAfter As Date?) As Tuple(Of String, Media.SolidColorBrush)
        Dim PriorityDateText As String = Nothing
        Dim ColorCode = Colors.Black
        ' Captured once so every comparison below uses the same day.
        Dim Today = Date.Today
        Select Case OrderStatus
            Case "C" : If StatusDate IsNot Nothing Then PriorityDateText = $"Completed {StatusDate:d}"
            Case "X" : If StatusDate IsNot Nothing Then PriorityDateText = $"Cancelled {StatusDate:d}"
        End Select
        If PriorityDateText Is Nothing Then
            If DontShipAfter IsNot Nothing AndAlso DontShipAfter < Today Then
                PriorityDateText = $"Not After {DontShipAfter:d}"
                ColorCode = Colors.Red
            ElseIf ShipmentPromisedDate IsNot Nothing AndAlso ShipmentPromisedDate < Today Then
                PriorityDateText = $"Promised {ShipmentPromisedDate:d}"
                ColorCode = Colors.Red
            ElseIf RequestedShipDate IsNot Nothing AndAlso RequestedShipDate < Today AndAlso ShipmentPromisedDate Is Nothing Then
                PriorityDateText = $"Requested {RequestedShipDate:d}"
                ColorCode = Colors.Red
            ElseIf DontShipBefore IsNot Nothing AndAlso DontShipBefore > Today Then
                PriorityDateText = $"Not Before {DontShipBefore:d}"
                ColorCode = Colors.Orange
            ElseIf DontShipAfter IsNot Nothing AndAlso IsSoon(DontShipAfter.Value) Then
                PriorityDateText = $"Not After {DontShipAfter:d}"
                ColorCode = Colors.Orange
            ElseIf ShipmentPromisedDate IsNot Nothing AndAlso IsSoon(ShipmentPromisedDate.Value) Then
                PriorityDateText = $"Promised {ShipmentPromisedDate:d}"
                ColorCode = Colors.Orange
            ElseIf RequestedShipDate IsNot Nothing AndAlso IsSoon(RequestedShipDate.Value) AndAlso ShipmentPromisedDate Is Nothing Then
                PriorityDateText = $"Requested {RequestedShipDate:d}"
                ColorCode = Colors.Orange
            ElseIf ShipmentPromisedDate IsNot Nothing Then
                PriorityDateText = $"Promised {ShipmentPromisedDate:d}"
                ColorCode = Colors.Green
            ElseIf RequestedShipDate IsNot Nothing Then
                PriorityDateText = $"Requested {RequestedShipDate:d}"
                ColorCode = Colors.Green
            ElseIf DontShipAfter IsNot Nothing Then
                PriorityDateText = $"Not After {DontShipAfter:d}"
                ColorCode = Colors.Green
            ElseIf DontShipBefore IsNot Nothing AndAlso DontShipBefore < Today Then
                PriorityDateText = $"Not Before {DontShipBefore:d}"
                ColorCode = Colors.Green
            End If
        End If
        If PriorityDateText Is Nothing AndAlso EntryDate IsNot Nothing Then
            PriorityDateText = $"Entered {EntryDate:d}"
        End If
        ' A new brush is created on each call, so callers never share a brush instance.
        Return Tuple.Create(PriorityDateText, New Media.SolidColorBrush(ColorCode))
    End Function
    ''' <summary>
    ''' TimeSpan.Days counts whole days, so today (0) through six days ahead counts as soon, while
    ''' past dates give a negative count and do not.
    ''' </summary>
    Protected Shared Function IsSoon(theDate As Date) As Boolean
        Dim ts = theDate - Date.Today
        Return ts.Days >= 0 AndAlso ts.Days < 7
    End Function
    ''' <summary>
    ''' When a reminder date exists, NoteCompleted must hold a value, because Field(Of Boolean)
    ''' throws on DBNull.
    ''' </summary>
    Protected Friend Shared Function GetNoteIconName(Row As DataRow) As String
        If IsDBNull(Row("ReminderDate")) Then
            Return "sticky_note_text"
        ElseIf Row.Field(Of Boolean)("NoteCompleted") Then
            Return "clipboard_checks"
        Else
            Return "clipboard"
        End If
    End Function
    Protected Friend Shared Function GetEmailIconName(Row As DataRow) As String
        If Row.Field(Of Boolean)("HasAttachment") Then
            Return "mail_attachment"
        Else
            Return "mail"
        End If
    End Function
    ''' <summary>
    ''' An empty table returns Nothing rather than an empty list, so callers must check for it. Rows
    ''' are ordered by Sequence.
    ''' </summary>
    Friend Shared Function GetCustomFieldInfo(CustomFieldTable As DataTable) As List(Of CustomFieldInfo)
        If CustomFieldTable.Rows.Count = 0 Then
            Return Nothing
        Else
            Return (From row In CustomFieldTable.Rows.Cast(Of DataRow)()
                    Order By row.Field(Of Integer)("Sequence")
                    Select New CustomFieldInfo With {.Label = row.Field(Of String)("Label"), .Value = row("Value"), .FieldType = row.Field(Of String)("FieldType")}).ToList()
        End If
    End Function
    ''' <summary>
    ''' Each definition names a column that appears in rowData with a leading underscore;
    ''' definitions whose column is absent are skipped. Checkbox fields are always kept, while other
    ''' types are dropped when their text is blank, and DBNull counts as blank. The result follows
    ''' the order of the definition rows and is never Nothing.
    ''' </summary>
    Protected Function GetCustomDetailFields(rowData As DataRow, Definitions As DataTable) As List(Of CustomFieldInfo)
        Dim Result = New List(Of CustomFieldInfo)
        For Each row As DataRow In Definitions.Rows
            Dim Type = row.Field(Of String)("FieldType")
            Dim FieldName = "_" & row.Field(Of String)("FieldName")
            If rowData.Table.Columns.Contains(FieldName) Then
                Dim Value = rowData(FieldName)
                If Type = "checkbox" OrElse Value.ToString().Trim <> "" Then
                    Result.Add(New CustomFieldInfo With {.FieldType = Type, .Label = row.Field(Of String)("Label"), .Value = Value})
                End If
            End If
        Next
        Return Result
    End Function
    ''' <summary>
    ''' When no option has been saved, the list's current selections stand. The returned IDs may
    ''' include Nothing when the entry without an ID is selected.
    ''' </summary>
    Protected Function RestoreTimelineTypeSelections(TimelineTypes As TimelineTypeList) As List(Of String)
        Dim SelectionInfo = _User.GetOptionStr("TimelineTypes_" & DetailType.ToString)
        If SelectionInfo IsNot Nothing Then
            TimelineTypes.LoadSelections(SelectionInfo)
        End If
        Return TimelineTypes.Where(Function(t) t.IsSelected).Select(Function(t) t.ID).ToList
    End Function
    Protected Sub SaveTimelineTypeSelections(SelectedTypes As List(Of String))
        ' Nothing IDs are filtered out before the comma join, so the entry without an ID is never
        ' written to the saved option.
        _User.SetOption("TimelineTypes_" & DetailType.ToString, String.Join(",", SelectedTypes.Where(Function(t) t IsNot Nothing)))
    End Sub
    ''' <summary>
    ''' Shows as many decimals as the value needs, between two and seven. For 1.2345, "f7" gives
    ''' "1.2345000"; trimming removes 3 zeros, so 7-3=4 decimals give "$1.2345". For 5, trimming
    ''' removes all 7 zeros and the Math.Max floor keeps 2, giving "$5.00". Null, DBNull and
    ''' non-numeric input return Nothing.
    ''' </summary>
    Friend Shared Function DecimalToCurrencyString(value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return Nothing
        Dim ProposedValue = CDec(value).ToString("f7")
        Dim Trimmed = ProposedValue.TrimEnd("0"c)
        Dim RetainDecimals = Math.Max(2, 7 - (ProposedValue.Length - Trimmed.Length))
        Return CDec(value).ToString("c" & RetainDecimals)
    End Function
End Class
