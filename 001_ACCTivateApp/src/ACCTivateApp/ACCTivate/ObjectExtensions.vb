Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Data.SqlClient
Imports System.IO
Imports System.Globalization

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Extensions to value and reference types
''' </summary>
''' <remarks></remarks>
<Extension()>
Public Module ObjectExtensions

    'new language item extensions
    'Map
    'Reduce
    'ForEach
    'IndexOfMax
    <Extension()>
    Public Function Map(Of T, T2)(ByVal This As T(), ByVal Func As Func(Of T, T2)) As T2()
        'returns an array of (whatever "Func" is) 
        'input to func 1 object (x), returns 1 object (T) (changing it's dimension to T2)
        Dim Ub As Integer = UBound(This)
        ' UBound of an empty array is -1, so Ret is an empty array and the loop does not run.
        Dim Ret(Ub) As T2

        For I As Integer = 0 To Ub
            Ret(I) = Func.Invoke(This(I))
        Next

        Return Ret
    End Function

    <Extension()>
    Public Function Map(Of T, T2)(ByVal This As List(Of T), ByVal Func As Func(Of T, T2)) As T2()
        'returns an array of (whatever "Func" is) 
        'input to func 1 object (x), returns 1 object (T) (changing it's dimension to T2)
        Dim Ub As Integer = This.Count - 1
        ' An empty list gives an upper bound of -1 and therefore an empty array.
        Dim Ret(Ub) As T2

        For I As Integer = 0 To Ub
            Ret(I) = Func.Invoke(This(I))
        Next

        Return Ret
    End Function

    <Extension()>
    Public Function Map(Of T, T2, T3)(ByVal This1 As T(), ByVal This2 As T2(), ByVal Func As Func(Of T, T2, T3)) As T3()
        'This function takes to enumerable objects
        'of different dimesions and maps them to a single (T3) dimension
        'returns an array of (whatever "Func" is) 
        'input to func 2 objects (x,y), returns 1 object (T) (changing their dimension to T2)
        Dim Ub As Integer = Math.Min(This1.Length, This2.Length)
        Dim Ret(Ub - 1) As T3

        For I As Integer = 0 To Ret.Length - 1
            Ret(I) = Func.Invoke(This1(I), This2(I))
        Next

        Return Ret
    End Function

    <Extension()>
    Public Function Reduce(Of T)(ByVal This As T(), ByVal Func As Func(Of T, T, T)) As T
        'returns an array of one object (whatever "Func" is)
        'whether they are two t's, or two t2 or one of each input
        'returns an array of (whatever "Func" is) 
        'input to func 2 objects (x,y), returns 1 object (T) (changing their dimension to T2)
        If UBound(This) < 0 Then Return Nothing
        ' At least one element is present here. An empty array returned Nothing above, which is
        ' the default of T (0 for Integer) and cannot be told apart from a real result.
        Dim Ret As T = This(0)
        For I As Integer = 1 To UBound(This)
            Ret = Func.Invoke(Ret, This(I))
        Next

        Return Ret
    End Function

    <Extension()>
    Public Function Reduce(Of T, T2)(ByVal This As IEnumerable(Of T), ByVal Initial As T2, ByVal Func As Func(Of T2, T, T2)) As T2
        'See Map above
        For Each Item As T In This
            ' An empty sequence returns Initial unchanged.
            Initial = Func.Invoke(Initial, Item)
        Next
        Return Initial
    End Function

    <Extension()>
    Public Function IndexOfMax(ByVal This As IEnumerable(Of Single)) As Integer
        Dim Ret As Integer = -1
        Dim I As Integer = 0

        For Each Item As Single In This
            ' ElementAtOrDefault reads the current best again through the sequence, so the
            ' sequence must give the same items on every pass. For a sequence that is not a list,
            ' this also re-enumerates it. Ties keep the first index, and an empty sequence returns
            ' -1.
            If Ret < 0 OrElse Item > This.ElementAtOrDefault(Ret) Then Ret = I
            I += 1
        Next

        Return Ret
    End Function

    <Extension()>
    Public Sub ForEach(Of T)(ByVal This As IEnumerable(Of T), ByVal Routine As Action(Of T))
        'input an enumerator list and do somehing (what's in "Routine") to every object in the list
        For Each Item As T In This
            Routine.Invoke(Item)
        Next
    End Sub

    <Extension()>
    Public Function RemoveIf(Of T)(ByVal This As IEnumerable(Of T), ByVal FilterFunc As Func(Of T, Boolean)) As T()
        'returns an array where each element has been checked against "Filterfunc"
        'for a filter specified.  Will remove the item from the list if needed.
        Dim Ret As New List(Of T)
        For Each Item As T In This
            If Not FilterFunc.Invoke(Item) Then Ret.Add(Item)
        Next

        Return Ret.ToArray
    End Function

    ''' <summary>
    ''' memoizes the output of the function based on the input argument
    ''' </summary>
    ''' <typeparam name="A"></typeparam>
    ''' <typeparam name="R"></typeparam>
    ''' <param name="This"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Memoize(Of A, R)(ByVal This As Func(Of A, R)) As Func(Of A, R)
        'save calculation from being called multiple times if data remains unchanged.
        Dim Values As New Concurrent.ConcurrentDictionary(Of A, R)
        ' The cache belongs to this returned function and is never cleared. Under concurrent calls
        ' GetOrAdd may run This more than once for the same argument, but only one result is kept.
        ' A Nothing argument raises ArgumentNullException from the dictionary.
        Return Function(Arg As A) Values.GetOrAdd(Arg, This)
    End Function


    ''' <summary>
    ''' Takes a sequence and returns a list.
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToArray(Of T)(ByVal Values As IEnumerable) As T()
        Dim Ret As New List(Of T)

        For Each Value As T In Values
            Ret.Add(Value)
        Next

        Return Ret.ToArray
    End Function

    <Extension()>
    Public Function ToIndex(Of T)(This As IEnumerable(Of T)) As Dictionary(Of T, Integer)
        Dim Ret As New Dictionary(Of T, Integer)
        Dim I As Integer
        If Not This Is Nothing Then
            I = 0

            For Each Item As T In This
                If Not Ret.ContainsKey(Item) Then Ret.Add(Item, I)
                I += 1
            Next
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Adds items in <paramref name="ToAdd" /> that do not already exist in <paramref name="This" />
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="This">Existing list</param>
    ''' <param name="ToAdd">enumerable list to add</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub AddUnique(Of T)(This As List(Of T), ToAdd As IEnumerable(Of T))
        ' Except also drops duplicates within ToAdd. ToList finishes reading before AddRange
        ' changes This, so the list is not modified while Except is reading it. [1,2] with [2,3,3]
        ' added gives [1,2,3].
        This.AddRange(ToAdd.Except(This).ToList)
    End Sub

    ''' <summary>
    ''' Places items from <paramref name="List" /> into a dictionary of lists with the key of each list specified by <paramref name="Accessor" />
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <typeparam name="T2"></typeparam>
    ''' <param name="List">enumerable list</param>
    ''' <param name="Accessor">a function to caluclate a key for each element in list</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToDictionaryOfLists(Of T, T2)(List As IEnumerable(Of T), Accessor As Func(Of T, T2)) As Dictionary(Of T2, List(Of T))
        Dim Ret As New Dictionary(Of T2, List(Of T))
        Dim Key As T2

        'add lists for unique values
        If Not List Is Nothing Then
            For Each Item As T In List
                Key = Accessor.Invoke(Item)
                ' Within each list, items keep their input order. A Nothing input gives an empty
                ' dictionary.
                If Not Ret.ContainsKey(Key) Then
                    Ret.Add(Key, New List(Of T))
                End If

                Ret.Item(Key).Add(Item)
            Next
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' finds unique values within a list
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <typeparam name="T2"></typeparam>
    ''' <param name="List"></param>
    ''' <param name="Accessor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UniqueValues(Of T, T2)(List As IEnumerable(Of T), Accessor As Func(Of T, T2)) As List(Of T2)
        Dim Ret As New List(Of T2)
        Dim Loc As New Dictionary(Of T2, Integer)
        Dim N As T2

        For Each Item As T In List
            N = Accessor.Invoke(Item)

            ' The dictionary gives constant-time lookups, and Ret keeps values in order of first
            ' appearance.
            If Not Loc.ContainsKey(N) Then
                Loc.Add(N, Ret.Count)
                Ret.Add(N)
            End If
        Next

        Return Ret
    End Function

    ''' <summary>
    ''' Returns the "B" formatted with uppercase hex digits from this guid
    ''' </summary>
    ''' <param name="This">this Guid object</param>
    ''' <returns>"B" formatted with uppercase hex digits</returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function AsString(This As Guid) As String
        ' "B" gives the braced form {8-4-4-4-12 hex digits}, upper-cased here.
        Return This.ToString("B").ToUpper
    End Function

    ''' <summary>
    ''' reverses the order of a StringBuilder object, iteratively. 
    ''' </summary>
    ''' <param name="This">the StringBuilder object</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub Reverse(This As StringBuilder)
        'reverses the order of a stringbuilder object, iteratively. 
        Dim C As Char
        ' Characters are swapped in pairs up to the middle, so for length 5 the middle character
        ' stays in place.
        For I As Integer = 0 To This.Length \ 2 - 1
            C = This(I)
            This(I) = This(This.Length - I - 1)
            This(This.Length - I - 1) = C
        Next
    End Sub

    ''' <summary>
    ''' converts a color into a hex string
    ''' </summary>
    ''' <param name="This">the color object</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsHexColor(This As System.Drawing.Color) As String
        'converts a color value into the string that represents a color on the web
        Return This.A.ToString("X2") & This.R.ToString("X2") & This.G.ToString("X2") & This.B.ToString("X2")
    End Function

    ''' <summary>
    ''' returns the html representation of a color
    ''' </summary>
    ''' <param name="This">the color</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsHTMLColor(This As System.Drawing.Color) As String
        Return "#" & This.R.ToString("X2") & This.G.ToString("X2") & This.B.ToString("X2")
    End Function

    ''' <summary>
    ''' Sets both visible and enabled properties for this object.  If it is visible it is also enabled and if it enabled it is visible. 
    ''' </summary>
    ''' <param name="This">the object</param>
    ''' <param name="Visible">visible flag</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SetVisibleEnabled(This As Control, Visible As Boolean)
        'if it is visible it is enabled and vice versa
        Try
            ' Visible is set before Enabled, and any error from either is swallowed, so a failure
            ' on Visible leaves Enabled unchanged.
            With This
                .Visible = Visible
                .Enabled = Visible
            End With
        Catch ex As Exception
            'debug if we cant set this
        End Try
    End Sub

    ''' <summary>
    ''' Fills the combobox with key value pairs and selects the <paramref name="SelectedValue" />
    ''' </summary>
    ''' <param name="This">the Combobox</param>
    ''' <param name="Pairs">key-value pair list</param>
    ''' <param name="SelectedValue">initial selected value</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub FillWithKeyValues(This As ComboBox, Pairs As String(), SelectedValue As String)
        'fills the combobox with key value pairs and selects the appropriate value
        With This
            ' FromKeyValues replaces the table it is given, so the new DataTable only gives the
            ' extension call a target.
            .DataSource = FromKeyValues(New DataTable, Pairs)
            .DisplayMember = "Key"
            .ValueMember = "Value"
            ' SelectedValue is set after DataSource so that it can match a loaded row.
            .SelectedValue = SelectedValue
        End With
    End Sub

    ''' <summary>
    ''' if flag is true, adds the page if it doesnt already exist.  If the flag is false, it removes the page if it already does exist
    ''' </summary>
    ''' <param name="This">the TabControl object</param>
    ''' <param name="Page">the page to add or remove</param>
    ''' <param name="Visible">flag</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SetVisible(This As TabControl, Page As TabPage, Visible As Boolean)
        Dim TabPages = This.TabPages   'current array position

        ' The index checks avoid adding a page twice and removing one that is absent. A page that
        ' is added again goes to the end of the tabs, not back to its old place.
        If Visible And TabPages.IndexOf(Page) < 0 Then
            TabPages.Add(Page)
        ElseIf Not Visible And TabPages.IndexOf(Page) >= 0 Then
            TabPages.Remove(Page)
        End If
    End Sub

    ''' <summary>
    ''' if sets READ-ONLY functionality from the page flag is false.  If the Flag is true, it enables the page.
    ''' </summary>
    ''' <param name="This">the TabControl object</param>
    ''' <param name="Page">the page to add or remove</param>
    ''' <param name="Enabled">flag</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SetEnabled(This As TabControl, Page As TabPage, Enabled As Boolean)
        Dim TabPages = This.TabPages   'current array position


        ' This acts only on a page that is not currently in the tab control, such as one hidden by
        ' SetVisible. For a page on show it changes nothing.
        If TabPages.IndexOf(Page) < 0 Then      'if cuent tab posistion does not contain page...
            ' Only direct children are changed, plus text boxes one level down inside group boxes.
            ' Text boxes and grids use ReadOnly so their contents can still be selected.
            For Each C As Control In Page.Controls  'enable, disable, read-only...
                If TypeOf (C) Is TextBox Then CType(C, TextBox).ReadOnly = Not Enabled
                If TypeOf (C) Is Button Then CType(C, Button).Enabled = Enabled
                If TypeOf (C) Is ComboBox Then CType(C, ComboBox).Enabled = Enabled
                If TypeOf (C) Is CheckBox Then CType(C, CheckBox).Enabled = Enabled
                If TypeOf (C) Is DataGridView Then CType(C, DataGridView).ReadOnly = Not Enabled

                If TypeOf (C) Is GroupBox Then      'checks if control class is GroupBox
                    Dim GB As GroupBox = C     'declare a Groupbox object

                    For Each G As Control In GB.Controls
                        If TypeOf (G) Is TextBox Then CType(G, TextBox).ReadOnly = Not Enabled
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' converts a byte array into a base 64 string
    ''' </summary>
    ''' <param name="This">the byte array object</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsBase64String(This As Byte()) As String
        Return Convert.ToBase64String(This)
    End Function

    ''' <summary>
    ''' These are the edit-control messages that set and read a TextBox's cue text.
    ''' </summary>
    Private Const EM_SETCUEBANNER As Integer = &H1501
    Private Const EM_GETCUEBANNER As Integer = &H1502
    Private Const S_OK As Integer = 0
    Private Const S_FALSE As Integer = 1
    Private Declare Unicode Function CLSIDFromString Lib "ole32.dll" (ByVal sz As String, ByRef clsid As Guid) As Integer
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, _
           <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) As IntPtr

    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, _
             <MarshalAs(UnmanagedType.LPWStr)> ByVal wParam As String, ByVal lParam As Integer) As IntPtr
#Region " Ghost Text "




    ''' <summary>
    ''' sets the ghost text for a textbox (non-suceesive default text.)
    ''' </summary>
    ''' <param name="This">the tetxbox object</param>
    ''' <param name="GhostText">the text string</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SetGhost(This As TextBox, GhostText As String)
        ' A wParam of 0 hides the cue text once the box has focus.
        SendMessage(This.Handle, EM_SETCUEBANNER, 0, GhostText)
    End Sub

    ''' <summary>
    ''' clears the ghost text from a textbox (non-suceesive default text.)
    ''' </summary>
    ''' <param name="This">the tetxbox object</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub ClearGhost(This As TextBox)
        SendMessage(This.Handle, EM_SETCUEBANNER, 0, String.Empty)
    End Sub

    ''' <summary>
    ''' Gets the ghost text from a textbox (non-suceesive default text.)
    ''' </summary>
    ''' <param name="This">the tetxbox object</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetGhost(This As TextBox) As String
        ' EM_GETCUEBANNER takes the buffer in wParam and its length in lParam. That is why this
        ' call uses the second overload, with the string first. The buffer allows 256 characters.
        Dim sText As New String(" "c, 256)
        Return If(SendMessage(This.Handle, EM_GETCUEBANNER, sText, sText.Length) <> IntPtr.Zero, sText.Split(ChrW(0))(0), String.Empty)
    End Function

#End Region

    ''' <summary>
    ''' determines if the value in <paramref name="This" /> is --
    ''' greater than or equal to <paramref name="LowerItem" /> &
    ''' less than <paramref name="UpperItem" />
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="This">the object to compare</param>
    ''' <param name="LowerItem">the bottom number</param>
    ''' <param name="UpperItem">the upper number</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsBetween(Of T As IComparable(Of T))(This As T, LowerItem As T, UpperItem As T) As Boolean
        Return This.CompareTo(LowerItem) >= 0 AndAlso This.CompareTo(UpperItem) < 0
    End Function

    ''' <summary>
    ''' determines if the value in <paramref name="This" /> is --
    ''' in the checklist
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="This">the object to compare</param>
    ''' <param name="CheckList">the list of objects to check against</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsIn(Of T)(This As T, ParamArray CheckList As T()) As Boolean
        ' Strings are compared without regard to case. Other types, and a Nothing string, use
        ' default equality.
        If TypeOf This Is String Then Return Array.Exists(CheckList, Function(Item) (String.Compare(CObj(This), CObj(Item), True) = 0))
        Return Array.Exists(CheckList, Function(Item) (EqualityComparer(Of T).Default.Equals(This, Item)))
    End Function

    ''' <summary>
    ''' Returns this datetime value as a sortable string version
    ''' </summary>
    ''' <param name="This">Date to turn into a string</param>
    ''' <returns>This.ToString("yyyyMMdd HHmmss")</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsSortableString(This As Date, Optional IncludeTime As Boolean = False, Optional IncludeSpace As Boolean = True) As String
        'Returns This.ToString("yyyyMMdd HHmmss")
        If IncludeTime Then
            ' HH is the 24-hour clock. Fixed width with the largest unit first makes the text sort
            ' in time order.
            Return This.ToString("yyyyMMdd" & If(IncludeSpace, " ", "") & "HHmmss")
        Else
            Return This.ToString("yyyyMMdd")
        End If
    End Function

    ''' <summary>
    ''' Determines if is a reasonable date for accounting purposes.
    ''' </summary>
    ''' <param name="This">date to check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsValidDate(This As Date) As Boolean
        'Determines if is a reasonable date for accounting purposes 
        Return This.IsBetween(Today.AddYears(-100), Today.AddYears(100))
    End Function

    ''' <summary>
    ''' Returns This.ToString("yyyy-MM-dd") for use in SQL Statements
    ''' </summary>
    ''' <param name="This">date to format</param>
    ''' <returns>This.ToString("yyyy-MM-dd")</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToSQLDate(This As Date) As String
        'Returns This.ToString("yyyy-MM-dd") for use in SQL Statements
        Return This.ToString("yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Returns This.ToString("yyyy-MM-ddTHH:mm:ss") for use in SQL Statements
    ''' </summary>
    ''' <param name="This">date to format</param>
    ''' <returns>This.ToString("yyyy-MM-ddTHH:mm:ss")</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToSQLDateTime(This As Date) As String
        'Returns This.ToString("yyyy-MM-ddTHH:mm:ss") for use in SQL Statements
        Return This.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' returns true if the value is false.  Used to eliminate double negatives
    ''' </summary>
    ''' <param name="This">The Flag to check</param>
    ''' <returns>the flag</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsFalse(This As Boolean) As Boolean
        Return Not This
    End Function

    ''' <summary>
    ''' Returns the object in <paramref name="This" /> as a <c>Boolean</c>
    ''' </summary>
    ''' <param name="This">the object to extend</param>
    ''' <param name="DefaultValue">the default value</param>
    ''' <param name="ThrowException">throws an exception if it is true and <paramref name="This" /> cannot be converted to a <c>Boolean</c></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function AsBoolean(This As String, Optional DefaultValue As Boolean = False, Optional ThrowException As Boolean = False) As Boolean
        'Returns what ever is inside the this string as a boolean.  Optional flag to throw exceptions and meanings for default values
        If This.IsIn("true", "1", "-1", "yes", "on", "t", "y", "checked", "selected") Then Return True
        If This.IsIn("false", "0", "no", "off", "f", "n", "unchecked", "unselected", "deselected") Then Return False
        ' Any other number counts by its value, so "2" gives True and "0.0" gives False. Nothing
        ' gives DefaultValue unless an exception was asked for.
        If IsNumeric(This) Then Return Val(This) <> 0

        If ThrowException Then  'what to do if there is an issue with converting the string to boolean...
            Throw New ACCTivateException("Not a valid boolean")
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' converts the string in <paramref name="This" /> to a guid object if possible.
    ''' </summary>
    ''' <param name="This">the string to convert</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function AsGUID(This As String) As Guid
        Dim Result As Guid
        ' Bad text throws instead of returning an empty Guid. Any format that Guid.TryParse
        ' accepts, such as with or without braces or hyphens, is allowed.
        If Not Guid.TryParse(This, Result) Then Throw New ArgumentException(This & " could not be converted to a Guid", "This")
        Return Result
    End Function

    ''' <summary>
    ''' addws "AndThis" onto "This"
    ''' </summary>
    ''' <param name="This">First string</param>
    ''' <param name="AndThis">Second string</param>
    ''' <returns>This & AndThis</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ConcatThis(This As String, AndThis As String) As String
        'adds "AndThis" onto "This"
        Return This & AndThis
    End Function

    ''' <summary>
    ''' Determines if the <paramref name="This" /> contains any of the <paramref name="Values"></paramref>
    ''' </summary>
    ''' <param name="This">the string to check against</param>
    ''' <param name="CompareMethod">the <c>StringComparison</c></param>
    ''' <param name="Values">the values to check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ContainsAny(This As String, CompareMethod As StringComparison, ParamArray Values() As String) As Boolean
        ' Empty or Nothing text gives False. An empty string in Values matches any non-empty text,
        ' because IndexOf("") is 0.
        If This.IsEmpty OrElse Values.Count = 0 Then Return False

        For Each Item As String In Values
            If (This.IndexOf(Item, CompareMethod) > -1) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Determines if the <paramref name="This" /> contains any of the <paramref name="Values" /> specified 
    ''' </summary>
    ''' <param name="This">the string to check against</param>
    ''' <param name="Values">The values to check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ContainsAny(This As String, ParamArray Values() As String) As Boolean
        ' Without a comparison given, matching is ordinal and ignores case.
        Return This.ContainsAny(StringComparison.OrdinalIgnoreCase, Values)
    End Function

    ''' <summary>
    ''' Determines if This string contains SearchString
    ''' </summary>
    ''' <param name="This">This String</param>
    ''' <param name="SearchString">The String To Search For.</param>
    ''' <param name="IgnoreCase">Flag to ignore case in search. </param>
    ''' <returns>True if string Contains Searchstring, else False.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ContainsThis(This As String, SearchString As String, Optional IgnoreCase As Boolean = True) As Boolean
        'Determines if This string contains SearchString
        If This.IsEmpty OrElse SearchString.IsEmpty Then Return False
        ' Empty or Nothing on either side gives False, not the True that String.IndexOf gives for
        ' an empty search.
        Dim CompareMethod As StringComparison = If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
        Return This.IndexOf(SearchString, CompareMethod) >= 0
    End Function

    ''' <summary>
    ''' Determines if this array (<paramref name="This" />) contains the <paramref name="SearchString" />
    ''' </summary>
    ''' <param name="This">this array to search</param>
    ''' <param name="SearchString">The value to look for.</param>
    ''' <param name="IgnoreCase">Flag to ignore case in this search. </param>
    ''' <returns>True if string cuntains searchstring, else returns false</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ContainsThis(This As String(), SearchString As String, Optional IgnoreCase As Boolean = True) As Boolean
        Return Array.Exists(This, Function(Item As String) String.Compare(SearchString, Item, IgnoreCase) = 0)
    End Function

    ''' <summary>
    ''' Returns the number of instances of string searchstring is in this string.
    ''' </summary>
    ''' <param name="This">The String to search in.</param>
    ''' <param name="SearchString">The string to search for.</param>
    ''' <param name="IgnoreCase">Flag to ignore case in the search. </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function CountOf(This As String, SearchString As String, Optional IgnoreCase As Boolean = True) As Integer
        'Returns the Number of instances of string searchstring is in this string.
        If This.IsEmpty OrElse SearchString.IsEmpty Then Return 0
        CountOf = 0
        Dim CompareMethod As StringComparison = If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)

        'count how many instances of SearchString appear in this string...
        Dim Loc As Integer = This.IndexOf(SearchString, 0, CompareMethod)
        While Loc >= 0
            CountOf += 1
            ' The search resumes after the whole match, so overlapping occurrences are not
            ' counted. Counting "aa" in "aaa" gives 1.
            Loc = This.IndexOf(SearchString, Loc + Len(SearchString), CompareMethod)
        End While

    End Function

    ''' <summary>
    ''' Returns This string with apostrophes on each side
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="DoubleApostrophes">determines if it couble apostrophes i.s. changes "'" to "''"</param>
    ''' <returns>a string</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DBQuote(This As String, Optional DoubleApostrophes As Boolean = False) As String
        'Returns This string with apostrophes on each side
        Return QuotedText(This, "'", DoubleApostrophes)
    End Function

    ''' <summary>
    ''' Outputs This string into the debug window
    ''' </summary>
    ''' <param name="This">the string to output</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub DebugPrint(This As String)
        'Outputs This string into the debug window
        Debug.Print(This)
    End Sub

    ''' <summary>
    ''' Returns True if this string matches a filemask.
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="FileMask">a wildcard string</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FitsMask(This As String, FileMask As String) As Boolean
        'Returns True if this string matches a filemask.
        Dim Exp As New Regex("^" & Regex.Escape(FileMask.IfEmpty("*").ToLower).Replace("\*", ".*").Replace("\?", ".") & "$")
        ' The pattern is anchored, so a mask must match the whole name: "*.txt" does not match
        ' "a.txt.bak". An empty mask fits every name. Both sides are lowered first, so the match
        ' ignores case.
        Return Exp.IsMatch(This.ToLower)
    End Function

    ''' <summary>
    ''' formats this text with the supplied <paramref name="args" />
    ''' </summary>
    ''' <param name="This">This string</param>
    ''' <param name="args">Values To substitute in this string.</param>
    ''' <returns>The formatted string</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FormatWith(This As String, ParamArray args As Object()) As String
        ' String.Format throws FormatException when a placeholder index has no matching argument.
        Return String.Format(This, args)
    End Function

    ''' <summary>
    ''' returns an default string if <paramref name="This" /> is null
    ''' </summary>
    ''' <param name="This">the string to check</param>
    ''' <returns>An empty string</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function MakeNotEmpty(This As String) As String
        'returns an empty string if this string is null
        Return If(This, "")
    End Function

    ''' <summary>
    ''' Translates from EDI date string to Date or default date.
    ''' </summary>
    ''' <param name="DateValue">date time </param>
    ''' <param name="TimeValue">Time for this date</param>
    ''' <param name="DefaultDate">Date to default to if We can't convert to date.</param>
    ''' <returns>A date created from the string</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function EDIDateToDate(DateValue As String, Optional TimeValue As String = "", Optional DefaultDate As Date = Nothing) As Date
        ' Text that VB can already read as a date is rewritten as eight digits (yyyyMMdd) so it
        ' passes the length check below. Any time part of that text is dropped here; only
        ' TimeValue supplies a time.
        If IsDate(DateValue) Then DateValue = CDate(DateValue).AsSortableString(False, True)
        ' The culture's time separator is removed, so with ":" as the separator "14:30:15" becomes
        ' "143015".
        TimeValue = TimeValue.Replace(CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator, "")
        ' Only an eight-character date goes on. Empty, Nothing, or any other length returns
        ' DefaultDate, which is Date.MinValue when not given.
        If DateValue.IsEmpty OrElse DateValue.Length <> 8 Then
            Return DefaultDate
        Else
            ' Time text under 4 characters is ignored. Text of 4 or 5 characters is cut to HHmm,
            ' and 6 or more is cut to HHmmss, so "1430159" becomes "143015".
            If TimeValue.IsEmpty OrElse TimeValue.Length < 4 Then    'might be empty, might be 4, might be 7...
                TimeValue = ""
            ElseIf TimeValue.Length < 6 Then
                TimeValue = TimeValue.Substring(0, 4)
            Else
                TimeValue = TimeValue.Substring(0, 6)
            End If

            DateValue = DateValue & TimeValue

            ' The format is cut to the combined length: 8 gives yyyyMMdd, 12 gives yyyyMMddHHmm,
            ' and 14 gives yyyyMMddHHmmss. Text of the right length that is not a valid date
            ' also returns DefaultDate.
            Dim Ret As Date
            If Not Date.TryParseExact(DateValue, "yyyyMMddHHmmss".Substring(0, DateValue.Length), Nothing, DateTimeStyles.None, Ret) Then Return DefaultDate
            ' A parsed date outside the range from 100 years before today to 100 years after it
            ' also falls back to DefaultDate.
            Return If(Ret.IsValidDate, Ret, DefaultDate)
        End If
    End Function

    ''' <summary>
    ''' Does this string end with That (if ignorecase flag is given look in lower case only). 
    ''' </summary>
    ''' <param name="This">this String</param>
    ''' <param name="That">That String</param>
    ''' <param name="IgnoreCase">if true, ignores case in the test</param>
    ''' <returns>True If the string, ends with "That" else False. </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function EndsWithThis(This As String, That As String, Optional IgnoreCase As Boolean = True) As Boolean
        'Return Does this string end with That (if ignorecase flag is given look in lower case only). 
        If (This.IsEmpty OrElse That.IsEmpty) Then Return False

        ' An empty value on either side gives False, unlike String.EndsWith, which gives True for
        ' an empty suffix.
        Return This.EndsWith(That, If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal))
    End Function

    ''' <summary>
    ''' Filters characters not in AllowedCharacters out of This (If ignorecase Then ignore case).
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="AllowedCharacters">characters to allow to be in this</param>
    ''' <param name="IgnoreCase">flag to ignore case of the allowed characters</param>
    ''' <returns>A string With only characters present  in AllowedCharcters.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FilterCharacters(This As String, AllowedCharacters As String, Optional IgnoreCase As Boolean = True) As String
        'Filters characters not in AllowedCharacters out of This (If ignorecase Then ignore case).
        If This.IsEmpty OrElse AllowedCharacters.IsEmpty Then Return This

        Dim Letter As String = Nothing
        Dim Ret As New StringBuilder()

        For I As Integer = 0 To This.Length - 1
            Letter = This.Substring(I, 1)
            ' Each character is checked on its own, so "A1-b2" filtered by "ab" gives "Ab". An
            ' empty allowed list returned the text unchanged above.
            If AllowedCharacters.ContainsThis(Letter, IgnoreCase) Then
                Ret.Append(Letter)
            End If

        Next

        Return Ret.ToString
    End Function

    ''' <summary>
    ''' Returns This, if this has a value; else Returns value.
    ''' </summary>
    ''' <param name="This">this object to return if not empty</param>
    ''' <param name="Value">The Value To return if this is empty.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IfEmpty(This As String, Value As String) As String
        ' Both Nothing and "" count as empty.
        Return If(This.IsEmpty, Value, This)
    End Function

    ''' <summary>
    ''' Returns true if this object is Nothing or string.IsNullOrEmpty
    ''' </summary>
    ''' <param name="This">this string object</param>
    ''' <returns>True If this is Empty</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsEmpty(This As String) As Boolean
        '	Returns true if this object Is Nothing Or string.IsNullorEmpty
        Return String.IsNullOrEmpty(This)
    End Function

    ''' <summary>
    ''' Returns If This equals CompareValue (if ignore case then ignore case).
    ''' </summary>
    ''' <param name="This">this String</param>
    ''' <param name="CompareValue">Value To compare against</param>
    ''' <param name="IgnoreCase">Flag to ignore case</param>
    ''' <returns>True If the string.Compare(This,CompareVAlue,ignorecase)=0, else returns false</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsEqual(This As String, CompareValue As String, Optional IgnoreCase As Boolean = True) As Boolean
        'Returns If This equals CompareValue (if ignore case then ignore case).
        Return String.Compare(This, CompareValue, IgnoreCase) = 0
    End Function

    ''' <summary>
    ''' Returns true if string value is a valid GUID in either string or hexadecimal format
    ''' </summary>
    ''' <param name="This">this object to check</param>
    ''' <returns>True if string is Guid</returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function IsGUID(This As String) As Boolean
        Return Common.IsGUID(This)
    End Function

    ''' <summary>
    ''' Returns false if This.IsEmpty
    ''' </summary>
    ''' <param name="This">this string to return an opposite of is empty</param>
    ''' <returns>Returns false if This.IsEmpty</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsNotEmpty(This As String) As Boolean
        Return Not This.IsEmpty
    End Function

    ''' <summary>
    ''' Returns If This Is Not equal CompareValue (if ignorecase Then ignore case)
    ''' </summary>
    ''' <param name="This">this String</param>
    ''' <param name="CompareValue">Value To compare against</param>
    ''' <param name="IgnoreCase">flag to ignore case</param>
    ''' <returns>If This Is Not equal CompareValue (if ignorecase Then ignore case)</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsNotEqual(This As String, CompareValue As String, Optional IgnoreCase As Boolean = True) As Boolean
        Return Not This.IsEqual(CompareValue, IgnoreCase)
    End Function

    ''' <summary>
    ''' Test if this string contains a valid a valid date. 
    ''' </summary>
    ''' <param name="This">the string</param>
    ''' <returns>True if this string contains a valid a valid date.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsValidDate(This As String) As Boolean
        'Test if this string contains a valid a valid date. 
        Return IsDate(This) AndAlso CDate(This).IsValidDate
    End Function

    ''' <summary>
    ''' Test if this string contains a valid a valid EDI date (of yyyyMMdd or yyyyMMddHHmmss
    ''' format) 
    ''' </summary>
    ''' <param name="This">string</param>
    ''' <returns>True if this string contains a valid a valid EDI date</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IsValidEDIDate(This As String) As Boolean
        'Test if this string contains a valid a valid EDI date (of yyyyMMdd or yyyyMMddHHmmss
        'format) 
        Return EDIDateToDate(This).IsValidDate
    End Function

    ''' <summary>
    ''' Item Returns This(Index) If it is within the array bounds, else returns an empty string
    ''' </summary>
    ''' <param name="This">this array</param>
    ''' <param name="Index">Index to test</param>
    ''' <returns>the array item If Index is within the array boundary else an empty string</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Item(This As String(), Index As Integer) As String
        'Item Returns This(Index) If it is within the array bounds, else returns an empty string
        If This Is Nothing OrElse Index > UBound(This) Then Return ""
        ' A Nothing array or an index past the end gives "".
        Return This(Index)
    End Function

    ''' <summary>
    ''' Joins the Array This as a string delimited by Separator.
    ''' </summary>
    ''' <param name="This">this array of strings</param>
    ''' <param name="Separator">Delimiter string to separate the array items.</param>
    ''' <returns>A string containing each array item separated by Separator.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function JoinWith(This As String(), Separator As String) As String
        'Joins the Array This as a string delimited by Separator.
        Return String.Join(Separator, This)
    End Function

    ''' <summary>
    ''' Returns This, padded with PadChar up to TotalCharacters, truncated to TotalCharacters 
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="TotalCharacters">number of characters for this output string</param>
    ''' <param name="PadChar">Default if blank, padding character to use to pad out the string</param>
    ''' <returns>A String with TotalCharacterslength, generally padded with PadChar </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function PadRightAndTrim(This As String, TotalCharacters As Integer, Optional PadChar As Char = " "c) As String
        'Returns This, padded with PadChar up to TotalCharacters, truncated to TotalCharacters 
        Return VBLeft(This.PadRight(TotalCharacters, PadChar), TotalCharacters)
    End Function

    ''' <summary>
    ''' returns '<paramref name="This" />'
    ''' </summary>
    ''' <param name="This">the string to quote</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function QuotedText(This As String, Optional QuoteCharacter As String = """", Optional DoubleApostrophes As Boolean = False, Optional TrailingComma As Boolean = False) As String
        'Quotes this string
        If DoubleApostrophes AndAlso This.IsNotEmpty Then
            ' Only apostrophes are doubled, whatever the quote character is. A Nothing string
            ' gives just the two quote characters.
            Return QuoteCharacter & This.Replace("'", "''") & QuoteCharacter & If(TrailingComma, ",", "")
        Else
            Return QuoteCharacter & This & QuoteCharacter & If(TrailingComma, ",", "")
        End If
    End Function

    ''' <summary>
    ''' Replaces occurance of OldValue with NewValue in This.
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="OldValue">string to search for in This</param>
    ''' <param name="NewValue">value to replace OldValue With in This.</param>
    ''' <returns>returns replaced strings.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ReplaceThis(This As String, OldValue As String, NewValue As String) As String
        'Replaces occurance of OldValue with NewValue in This.
        Dim Ret As String = ""
        Dim Data As LeftRight = Nothing

        ' Matching is case-insensitive, so "ABC".ReplaceThis("b", "x") gives "AxC". Each pass
        ' moves the text up to and including the first match into Ret. Replacement text is
        ' therefore never searched again, and "aa".ReplaceThis("a", "aa") ends with "aaaa". An
        ' empty OldValue fails ContainsThis, so the text comes back unchanged. A Nothing input
        ' comes back as "".
        While ContainsThis(This, OldValue)
            Data = This.SplitAt(OldValue)
            Ret &= Data.LeftHalf & NewValue
            This = Data.RightHalf
            Data = Nothing
        End While

        Return Ret & This
    End Function

    ''' <summary>
    ''' Remove All from This string and array of RemoveThese strings
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="RemoveThese"> array of chracter/substrings to remove</param>
    ''' <returns>A string with out RemoveThese elements</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function RemoveAll(This As String, RemoveThese() As String) As String
        'Remove All values in array of RemoveThese strings from string This.
        For Each S As String In RemoveThese
            This = This.ReplaceThis(S, "")
        Next

        Return This
    End Function

    ''' <summary>
    ''' Remove All characters in RemoveThese from This.
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="RemoveThese">Characters to be removed from this string</param>
    ''' <returns>A string without Removethese characters.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function RemoveAll(This As String, RemoveThese As String) As String
        'Remove All values in array of RemoveThese strings from string This.
        For Each C As Char In RemoveThese.ToCharArray
            ' Each character is removed without regard to case, so "aXbx".RemoveAll("x") gives
            ' "ab".
            This = This.ReplaceThis(C, "")
        Next

        Return This
    End Function

    ''' <summary>
    ''' Class to hold data from the split routines
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LeftRight
        ''' <summary>
        ''' Both halves are always filled by SplitAt, but either one can be empty.
        ''' </summary>
        Public LeftHalf As String
        Public RightHalf As String
        Public Sub New(LeftHalf As String, RightHalf As String)
            Me.LeftHalf = LeftHalf
            Me.RightHalf = RightHalf
        End Sub
    End Class

    ''' <summary>
    ''' Returns a LeftRight Object containing results of a split of this string into two pieces at the first occurrance of SplitPoint
    ''' If SplitAtLastInstance then split at the last occurance of SplitPoint
    ''' If IgnoreCase then ignore case. 
    ''' </summary>
    ''' <param name="This">this string to split</param>
    ''' <param name="SplitPoint">characters to split this string</param>
    ''' <param name="SplitAtLastInstance">flag to indicate that it is to split at the last occurance of "splitPoint"</param>
    ''' <param name="NoSplitReturnsInRight">flag to specify if the split gets put into the Left or the Right object properties</param>
    ''' <param name="IgnoreCase">flag to ignore case</param>
    ''' <returns>LeftRight for this String.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SplitAt(This As String, Optional SplitPoint As String = ".", Optional SplitAtLastInstance As Boolean = False, Optional NoSplitReturnsInRight As Boolean = False, Optional IgnoreCase As Boolean = True) As LeftRight
        'Returns a LeftRight Object containing results of a split of this string into two pieces at the first occurrance of SplitPoint
        'If SplitAtLastInstance then split at the last occurance of SplitPoint
        'If IgnoreCase then ignore case. 
        Dim CompareMethod As StringComparison = If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)

        Dim Loc As Integer = 0
        If This.IsEmpty Then
            Loc = 0
        ElseIf SplitAtLastInstance Then
            Loc = This.LastIndexOf(SplitPoint, CompareMethod)
        Else
            Loc = This.IndexOf(SplitPoint, 0, CompareMethod)
        End If

        ' IndexOf returns 0 for a match at the very start and -1 for no match. Only a match past
        ' the first character splits here; a match at the start is handled below.
        If Loc > 0 Then
            ' Mid is 1-based, so the right half starts just after the split point. With "." as the
            ' split point, "a.b.c" gives ("a", "b.c"), and with SplitAtLastInstance it gives
            ' ("a.b", "c").
            Return New LeftRight(This.VBLeft(Loc), Mid(This, Loc + Len(SplitPoint) + 1))
        Else
            ' A leading split point gives an empty left half, so ".b" gives ("", "b").
            If This.StartsWithThis(SplitPoint) Then
                Return New LeftRight("", Mid(This, Loc + Len(SplitPoint) + 1))
            ElseIf NoSplitReturnsInRight Then
                Return New LeftRight("", This)
            Else
                Return New LeftRight(This, "")
            End If
        End If

    End Function


    ''' <summary>
    ''' Determines if string StartsWith That.
    ''' </summary>
    ''' <param name="This">The string to test if it starts with</param>
    ''' <param name="That">Values To test That This.Startswith</param>
    ''' <param name="IgnoreCase">flag to ignore case</param>
    ''' <returns>true if string starts with "That" else false. </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function StartsWithThis(This As String, That As String, Optional IgnoreCase As Boolean = True) As Boolean
        'Determines if string StartsWith That.
        If (This.IsEmpty OrElse That.IsEmpty) Then Return False

        ' An empty value on either side gives False, unlike String.StartsWith, which gives True
        ' for an empty prefix.
        Return This.StartsWith(That, If(IgnoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal))
    End Function

    ''' <summary>
    ''' Returns the Plural version of a string with respect to an optional Count (defaults to 2). If Includecount then 
    ''' Return Count &amp; " " &amp; plural (this string). 
    ''' </summary>
    ''' <param name="This">Noun to return the plural from.  If this is already plural, this function returns that string.</param>
    ''' <param name="Count">Returns the plural version based on this count </param>
    ''' <param name="IncludeCount">flag to add Count to the string.  If it is True, it returnss Count &amp; " "  &amp; this</param>
    ''' <returns>the plural version with the count if IncludeCount is true based on Count value</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToPlural(This As String, Optional Count As Long = 2, Optional IncludeCount As Boolean = False) As String
        Dim Ret As String = This
        If This.IsEmpty Then
            Return This

            'ing...
        ElseIf This.IsEqual("is", True) Then
            Return If(Count = 1, "is", "are")
        ElseIf This.IsEqual("was", True) Then
            Return If(Count = 1, "was", "were")
        ElseIf This.IsEqual("has", True) Then
            Return If(Count = 1, "has", "have")
        ElseIf This.IsEqual("it", True) Then
            Return If(Count = 1, "it", "them")

            'not ing
        ElseIf IncludeCount Then
            ' With IncludeCount, 0 gives "no items" and 3 gives "3 items". The count text is
            ' placed in front before the suffix rules run, so the rules below look at the last
            ' word.
            Select Case Count
                Case 0
                    Ret = "no " & Ret
                Case Else
                    Ret = Count.ToString & " " & Ret
            End Select
        End If

        ' These endings are checked case-sensitively. "person" with a count other than 1 gives
        ' "people", and "people" with a count of 1 gives "person".
        Select Case True
            Case Ret.EndsWith("people") AndAlso Count = 1
                Return ReplaceThis(Ret, "eople", "erson")
            Case Ret.EndsWith("people")
                Return Ret
            Case Ret.EndsWith("person") AndAlso Not Count = 1
                Return ReplaceThis(Ret, "erson", "eople")
            ' The singular is returned after the person and people checks, so a count of 1 can
            ' still turn "people" into "person".
            Case Count = 1
                Return Ret
            Case Ret.EndsWith("sh")
                Return Ret & "es"
            Case Ret.EndsWith("ch")
                Return Ret & "es"
            Case Ret.EndsWith("us")
                Return Ret & "es"
            Case Ret.EndsWith("ss")
                Return Ret & "es"
            ' A trailing "y" becomes "ies", so "city" gives "cities". Words ending in "sh", "ch",
            ' "us", "ss" or "o" take "es", so "church" gives "churches".
            Case Ret.EndsWith("y")
                Return Ret.Remove(Ret.Length - 1, 1) & "ies"
            Case Ret.EndsWith("o")
                Return Ret & "es"
            Case Else
                Return Ret & "s"
        End Select
    End Function

    ''' <summary>
    ''' Removes this a single instance of "TrimThis" checked against the front and the back of  string </summary>
    ''' <param name="This">String to trim.</param>
    ''' <param name="TrimThis">String in this string to search for.</param>
    ''' <param name="IgnoreCase">Ignores case</param>
    ''' <param name="FromStart">flag to indicate trimming from the beginnign of the string</param>
    ''' <param name="FromEnd">flag to indicate trimming from the end of the string </param>
    ''' <param name="TreatTrimThisAsCharArray">flag to indicate an array search for "TrimThis".  If it is present at the beginning and/or the end of the string, it is removed</param>
    ''' <returns>Trimmed off string.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TrimCharacters(This As String, TrimThis As String, Optional IgnoreCase As Boolean = True, Optional FromStart As Boolean = True, Optional FromEnd As Boolean = True, Optional TreatTrimThisAsCharArray As Boolean = True) As String

        'Removes this a single instance of "TrimThis" checked against the front and the back of  string 
        If This.IsEmpty Then
            Return This
        ElseIf TreatTrimThisAsCharArray Then
            ' In character mode, every leading and trailing character found in TrimThis is
            ' removed, over and over, always ignoring case. IgnoreCase only affects substring
            ' mode. "xXabx" trimmed by "x" gives "ab".
            While FromStart AndAlso This.Length > 0 AndAlso TrimThis.IndexOf(This.Substring(0, 1), StringComparison.OrdinalIgnoreCase) > -1
                This = This.Remove(0, 1)
            End While
            While FromEnd AndAlso This.Length > 0 AndAlso TrimThis.IndexOf(This.Substring(This.Length - 1, 1), StringComparison.OrdinalIgnoreCase) > -1
                This = This.Remove(This.Length - 1, 1)
            End While
            Return This
        Else
            ' In substring mode the whole TrimThis is removed repeatedly from each end, so
            ' "abab1ab" trimmed by "ab" gives "1". An empty TrimThis fails StartsWithThis and
            ' EndsWithThis, which keeps these loops from spinning.
            Dim Ln As Integer = TrimThis.Length
            While FromStart And This.StartsWithThis(TrimThis, IgnoreCase)
                This = This.Remove(0, Ln)
            End While
            While FromEnd And This.EndsWithThis(TrimThis, IgnoreCase)
                This = This.Remove(This.Length - Ln, Ln)
            End While

            Return This
        End If

    End Function

    ''' <summary>
    ''' a TrimCharacters() wrapper for trimming CRLF characters 
    ''' </summary>
    ''' <param name="This">this string to trim out CRLF (linefeeds and carriage returns</param>
    ''' <returns>Trims all leading and trailing Carraige retuns And Line Feeds from this string</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TrimCrLf(This As String) As String
        If This.IsEmpty Then
            Return ""
        Else
            ' This removes only carriage returns and line feeds, in any mix, at both ends. Nothing
            ' gives "".
            Return This.Trim(Chr(13), Chr(10))
        End If
    End Function

    ''' <summary>
    ''' Trims charcters from a number string
    ''' </summary>
    ''' <param name="This"></param>
    ''' <returns>Trims leading and trailing zeros and a trailing decimal point </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TrimNumber(This As String) As String
        'Trims leading and trailing zeros and a trailing decimal point 
        This = This.Trim.TrimStart("0"c)

        ' Trailing zeros are removed only when a decimal point is present, so "100" keeps its
        ' zeros and "007.50" gives "7.5". "0" and "0.0" both give "".
        If This.Contains(".") Then
            This = This.TrimEnd("0"c).TrimEnd("."c)
        End If

        Return This
    End Function

    ''' <summary>
    ''' Returns the LeftMost Length characters of This string. 
    ''' </summary>
    ''' <param name="This">this string to return a "left" string from</param>
    ''' <param name="Length">Number of characters to Return in the substring.</param>
    ''' <returns>A string with the lenthgt max of "Length" characters in This from 
    ''' This(0) to This(Min(This.Length, Length))</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function VBLeft(This As String, Length As Integer) As String
        'this = VBA Left()
        If This.IsEmpty Then Return ""

        ' A length past the end returns the whole string.
        Return This.Substring(0, Math.Min(This.Length, Length))
    End Function

    ''' <summary>
    ''' Returns the Rightmost Length characters in This string 
    ''' </summary>
    ''' <param name="This">this string to Return a right string from</param>
    ''' <param name="Length">Number of characters to include in the rightstring</param>
    ''' <returns>a string with the max of Length characters from This(This.Length-Length) to This(This.Length) </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function VBRight(This As String, Length As Integer) As String
        'this = VBA Right()
        If This.IsEmpty Then Return ""
        Dim L As Integer = Math.Min(This.Length, Length)
        ' The start is clamped, so a length past the end returns the whole string.
        Return This.Substring(This.Length - L, L)
    End Function

    ''' <summary>
    ''' Places this string on the clipboard. Can append if AsAppend
    ''' </summary>
    ''' <param name="This">this string to place onto the clipboard</param>
    ''' <param name="AsAppend">Appends This string to the previous Clipboard text, if applicable </param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub ToClipBoard(This As String, Optional AsAppend As Boolean = False)
        'Places this string on the clipboard. Can append if AsAppend
        With My.Computer.Clipboard
            ' Empty text leaves the clipboard as it is.
            If This.IsEmpty Then
            ElseIf AsAppend AndAlso .ContainsText Then
                .SetText(.GetText & This)
            Else
                .SetText(This)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes surrounding character pairs from this
    ''' </summary>
    ''' <param name="This">this string</param>
    ''' <param name="RemoveAll">if false, just remove the first pair, else remove all pairs (must be all the same pair)</param>
    ''' <returns>Removes surrounding character pairs from this
    ''' If RemoveAll Then Remove enclosing pairs repeatedly else just remove the first enclosing pair only.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UnWrap(This As String, Optional RemoveAll As Boolean = False) As String
        'Removes surrounding character pairs from this
        'If RemoveAll Then Remove enclosing pairs repeatedly else just remove the first enclosing pair only.
        If RemoveAll Then
            Dim T As String = ""

            ' Each pass removes one enclosing pair, and the loop stops once a pass changes
            ' nothing. "[['a']]" gives "a".
            Do
                T = This
                This = This.UnWrap
            Loop While T <> This
            Return This
        ElseIf This.IsEmpty OrElse This.Length < 2 Then
            Return This
        Else
            Select Case VBLeft(This, 1) & VBRight(This, 1)
                ' The first and last characters must form one of these exact pairs. Round brackets
                ' are not in the list.
                Case "''", """""", "{}", "[]", "<>", "||", vbTab & vbTab, "##"
                    Return This.Substring(1, This.Length - 2)
                Case Else
                    Return This
            End Select
        End If
    End Function

    ''' <summary>
    ''' Wraps this with the Left and right characters of WrapChars. If the length of 
    ''' WrapChars Is an even Number, then Return This if the left Then first half of
    ''' WrapChars onto This Then append the second half of WrapChasrs onto This
    ''' </summary>
    ''' <param name="This">this string to wrap with characters</param>
    ''' <param name="WrapChars">a specified sequence of characters to add to the begining and the end of this string </param>
    ''' <returns>output wrapped in "wrapchars"</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Wrap(This As String, Optional WrapChars As String = "[]") As String
        '	Wraps this with the Left and right characters of WrapChars. If the length of 
        '	WrapChars Is an even Number, then Return This if the left Then first half of
        '	WrapChars onto This Then append the second half of WrapChasrs onto This
        Dim L As Integer = Len(WrapChars)
        ' A wrapper of odd length, including a single character, leaves the text unchanged. "[]"
        ' gives "[x]" and "<<>>" gives "<<x>>". An empty wrapper returns the text itself.
        If L And 1 Then Return This '	If length of wrap chars is an odd # then return this unchannged
        L = L \ 2   'divide by 2
        Return VBLeft(WrapChars, L) & This & VBRight(WrapChars, L)
    End Function

    ''' <summary>
    ''' Returns a Directory Info class from This, same as New Directory Info. 
    ''' </summary>
    ''' <param name="This">this directory as a string</param>
    ''' <returns>a new directory info object</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IODirInfo(This As String) As DirectoryInfo
        'Returns a Directory Info class from This
        Return New DirectoryInfo(This)
    End Function

    ''' <summary>
    ''' Returns a FileInfo class from This, same as New FileInfo. 
    ''' </summary>
    ''' <param name="This">String to turn into file info object.</param>
    ''' <returns>a new fileinfo object</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IOFileInfo(This As String) As FileInfo
        'Returns a FileInfo class from This
        Return New FileInfo(This)
    End Function

    ''' <summary>
    ''' Returns This.Name with out it's extension (if any)
    ''' </summary>
    ''' <param name="This">FileInfo Object</param>
    ''' <returns>This.Name without extension.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function BaseName(This As FileInfo) As String
        'Returns This.Name with out it's extension (if any)
        Return VBLeft(This.Name, This.Name.Length - This.Extension.Length)
    End Function

    ''' <summary>
    ''' Determines if this file or directory exists (True) or not (False).
    ''' </summary>
    ''' <param name="This">This can be a file or a path</param>
    ''' <returns>True if exists, else False</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IOExists(This As String) As Boolean
        'Determines if this file or directory exists (True) or not (False).
        'This can be a file or a path
        Return File.Exists(This) OrElse Directory.Exists(This)
    End Function

    ''' <summary>
    ''' Returns the First existing path or file name in array This of the first file ond/or
    ''' directory that exists in the array.
    ''' </summary>
    ''' <param name="This">IO path array</param>
    ''' <returns>Returns the First existing path or file name in array This, </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IOFirstMatch(This As String()) As String
        'Returns the First existing path or file name in array This of the first file ond/or
        'directory that exists in the array.
        For Each F As String In This
            ' Paths are tried in array order, and the first that exists as a file or a folder
            ' wins. "" means none exist.
            If F.IOExists Then Return F
        Next
        Return ""
    End Function

    ''' <summary>
    ''' CreateS A FILE PATH FROM THIS LEFTPATH AND rightpath (FILE).
    ''' </summary>
    ''' <param name="This">the left path</param>
    ''' <param name="FileName">the right path (the file portion)</param>
    ''' <returns>CreateS A FILE PATH FROM THIS path And filename.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function IOPathCombineWith(This As String, FileName As String) As String
        'CreateS A FILE PATH FROM THIS LEFTPATH AND rightpath (FILE).
        Return System.IO.Path.Combine(This, FileName)
    End Function

    ''' <summary>
    ''' Returns This.Message, "occurred" (If This has a message) and each stack trace item
    ''' enclosed In square brackets and appended with "at" "btrackname". 
    ''' </summary>
    ''' <param name="This">Exception to pull information out of</param>
    ''' <returns>Returns the exception with line breaks for the stack and a friendlier display</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SimpleStack(This As Exception) As String
        'Returns This.Message, "occurred" (If This has a message) and each stack trace item
        'enclosed In square brackets and appended with "at" "btrackname". 
        If This Is Nothing OrElse This.Message.IsEmpty Then Return ""

        ' An empty message returns "" even when a stack trace exists.
        Dim Msg As String = This.Message
        ' An exception that was never thrown has no stack trace, so only the bare, unquoted
        ' message comes back.
        If This.StackTrace = Nothing Then Return Msg

        Dim Ret As New StringBuilder
        Ret.Append(Msg.QuotedText() & " occurred")

        Dim S() As String = This.StackTrace.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each X As String In S
            Dim M As String = ""    'method
            Dim L As String = ""    'filename
            Dim Z As String = ""    'line number

            Dim D1 As LeftRight = X.SplitAt("at ", False, True).RightHalf.SplitAt("ACCTivateApp.ACCTivate.", False, True).RightHalf.SplitAt("(")
            M = D1.LeftHalf.Wrap()
            Dim D2 As LeftRight = D1.RightHalf.SplitAt(") in ")
            ' Frames without source information have no " in " part, so only the bracketed method
            ' name is written for them.
            If D2.RightHalf.IsNotEmpty Then
                Dim D3 As LeftRight = D2.RightHalf.SplitAt(":line ")
                L = D3.LeftHalf
                Z = D3.RightHalf
            End If

            Ret.Append("{0}at {1}".FormatWith(vbCrLf, M))
            If L.IsNotEmpty Then
                Ret.Append(" in {0} at line {1}".FormatWith(L.QuotedText(), Z))
            End If

        Next
        ' Every frame starts with a line break, and only line breaks at the ends are removed.
        Return Ret.ToString.TrimCrLf
    End Function

    '*********************************************************************************************
    '                                   ADODB Calls
    '*********************************************************************************************
#Region "ADO Calls"

#Region "ADODB.Command Calls"

    ''' <summary>
    ''' appends a parameter to a command object with the listed <paramref name="Direction" />,
    ''' it's <paramref name="Size" />, the <paramref name="Value" /> to add it's <paramref name="Precision" /> and it's <paramref name="NumericScale" />
    ''' </summary>
    ''' <param name="This">command object (ParameterName)</param>
    ''' <param name="ParamName">command object with parameters to append to</param>
    ''' <param name="ParamType">the Data type, int, string, date, etc.</param>
    ''' <param name="Direction">input/output parameter</param>
    ''' <param name="Size">length of the value</param>
    ''' <param name="Value">value to assign to parameter</param>
    ''' <param name="Precision">precision of a numeric value</param>
    ''' <param name="NumericScale">Scale used in calculations</param>
    ''' <returns>a parameter object</returns>
    ''' <remarks>Updated so 0 lares can be used for parameter size when testing is done for instances where it is a string and the value is empty but we want to keep it</remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AppendParameter(ByRef This As ADODB.Command, ByVal ParamName As String, Optional ByVal ParamType As ADODB.DataTypeEnum = ADODB.DataTypeEnum.adEmpty,
     Optional ByVal Direction As ADODB.ParameterDirectionEnum = ADODB.ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0,
     Optional ByVal Value As Object = Nothing, Optional ByVal Precision As Object = Nothing, Optional ByVal NumericScale As Object = Nothing) As ADODB.Parameter
        'Updated so 0 lares can be used for parameter size when testing is done for instances where it is a string and the value is empty but we want to keep it
        With This
            Dim P As ADODB.Parameter = .CreateParameter(ParamName, ParamType, Direction, Size)
            With P
                ' Precision and NumericScale are set only when given, and CByte requires them to
                ' be between 0 and 255.
                If Not Precision Is Nothing Then .Precision = CByte(Precision)
                If Not NumericScale Is Nothing Then .NumericScale = CByte(NumericScale)
                ' A Nothing value leaves the parameter's value unset.
                If Not Value Is Nothing Then .Value = Value
                ' For adVarChar the size is raised to the value's length plus one when the
                ' declared size does not exceed it. Size 0 with "abc" gives 4, and an empty value
                ' with Size 0 gives 1, so empty strings are still accepted.
                If ParamType = ADODB.DataTypeEnum.adVarChar AndAlso Size <= Len(CStr2(Value)) Then .Size = Len(CStr2(Value)) + 1
            End With
            .Parameters.Append(P)
            Return P
        End With
    End Function

    ''' <summary>
    ''' Returns SQL Statement construction statement.
    ''' </summary>
    ''' <param name="This">command object (commandtext and properties) to convert to an sql statement</param>
    ''' <returns>a formatted sql string, including parameters.</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function ToSQL(ByRef This As ADODB.Command) As String
        'HINT: Remember they are datamunged and will not exactly represent what is actually going on in the DB.
        With This
            Try
                ' Spaces before "=?" are removed so that "A = ?" and "A=?" count and substitute
                ' the same way. The trailing ";" gives a parameter name at the very end of the
                ' text a delimiter to match in the name-based branch below. For example, "UPDATE T
                ' SET A = ? WHERE B = ?" becomes "UPDATE T SET A =? WHERE B =?;".
                Dim CT As String = .CommandText.Replace("= ?", "=?") & ";"
                ' Only placeholders written as "=?" are counted. A "?" inside a VALUES or IN list
                ' is not counted, so such commands rarely match the parameter count and go through
                ' the name-based branch.
                Dim C As Integer = CountOf(CT, "=?")
                ' When the placeholder count equals the parameter count, values are substituted by
                ' position in collection order. Otherwise each parameter is looked up by its name
                ' in the text.
                Dim MatchStatement As Boolean = C = .Parameters.Count

                For Each P As ADODB.Parameter In .Parameters
                    Dim PV As String = ""
                    If P.Value Is Nothing Then
                        PV = "NULL"
                    ElseIf P.Value Is DBNull.Value Then
                        PV = "NULL"
                    Else
                        Select Case P.Type
                            ' Date and time parameters use the "s" sortable pattern
                            ' (yyyy-MM-ddTHH:mm:ss) and are wrapped in apostrophes.
                            Case ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTimeStamp, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDate
                                PV = String.Format("{0:s}", P.Value).DBQuote
                            Case ADODB.DataTypeEnum.adGUID
                                PV = ToGuid(P.Value).AsString.DBQuote
                            Case ADODB.DataTypeEnum.adBoolean
                                ' Booleans are written as the bit literals 1 and 0, not as True or
                                ' False.
                                PV = If(CBool(P.Value), "1", "0")
                            Case ADODB.DataTypeEnum.adBigInt, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adDouble
                                PV = CStr2(P.Value)
                            Case Else
                                ' Any other type is quoted with its apostrophes doubled, so "it's"
                                ' becomes 'it''s'.
                                PV = P.Value.ToString.DBQuote(True)
                        End Select
                    End If
                    If MatchStatement Then
                        ' SplitAt finds the leftmost remaining "=?", so the first parameter fills
                        ' the first placeholder, the second fills the next, and so on. The text is
                        ' rebuilt as left half, "=", value and right half.
                        With CT.SplitAt("=?")
                            CT = .LeftHalf & "=" & PV & .RightHalf
                        End With
                    Else
                        'guess the order of the parameters compared to the commandtext
                        Dim D As String = "|"
                        Dim PARAM_STRING As String
                        Select Case True
                            ' A delimiter must follow the name, so "@Id" is not replaced inside
                            ' "@IdList". The first delimiter form found wins, and Replace changes
                            ' every occurrence of name plus that delimiter. Occurrences followed
                            ' by another delimiter keep the name.
                            Case CT.Contains(P.Name & ",")
                                D = ","
                            Case CT.Contains(P.Name & ")")
                                D = ")"
                            Case CT.Contains(P.Name & " ")
                                D = " "
                            Case CT.Contains(P.Name & ";")
                                D = ";"
                            Case CT.Contains(P.Name & "=")
                                D = "="
                        End Select

                        PARAM_STRING = P.Name & D
                        ' The delimiter is appended to the value as well, so the comma, bracket,
                        ' space or semicolon after the parameter survives the replacement.
                        PV = PV & D

                        'replace the PARAM_STRING with the PV
                        CT = CT.Replace(PARAM_STRING, PV)
                    End If

                Next
                Return CT
            Catch ex As Exception
                Throw
            End Try
        End With
    End Function

#End Region

#Region "ADODB.Recordset Calls"

    ''' <summary>
    ''' returns true if This is not nothing and is open (adStateOpen)
    ''' </summary>
    ''' <param name="This">This Recordset</param>
    ''' <param name="MoveFirst">Moves the cursor To the First record if True.</param>
    ''' <param name="RemoveFilter">removes the filter and resets it to all records</param>
    ''' <returns>True if This Is Not Nothing and Is Open (adStateOpen), else False.</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function HasRecords(This As ADODB.Recordset, Optional MoveFirst As Boolean = False, Optional RemoveFilter As Boolean = False) As Boolean
        '    Returns true if This Is Not nothing And Is Open (adStateOpen)
        '    If moverfirst is True Then the cursor is moved to the first record
        '    If RemoveFilter then Filter is Turned off prior to checking records. 

        Dim Ret As Boolean = False

        If This Is Nothing Then Return Ret

        With This
            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                ' The filter is cleared before counting, so the result then refers to all records.
                If RemoveFilter Then .Filter = ADODB.FilterGroupEnum.adFilterNone    'remove filter...

                ' Client-side cursors and keyset or static cursors report a real RecordCount,
                ' which already respects a filter. Forward-only and dynamic server cursors can
                ' report -1, so for them only BOF and EOF are checked.
                If .CursorLocation = ADODB.CursorLocationEnum.adUseClient Or .CursorType = ADODB.CursorTypeEnum.adOpenKeyset Or .CursorType = ADODB.CursorTypeEnum.adOpenStatic Then
                    Ret = .RecordCount > 0  'true if record count > 0 (including if there is a filter )
                ElseIf Not (.BOF And .EOF) Then
                    Ret = True      'else this works only if there is no filter.
                End If

                ' MoveFirst runs only when records exist, because MoveFirst on an empty recordset
                ' raises an error.
                If Ret And MoveFirst Then .MoveFirst()
            End If
        End With

        Return Ret
    End Function

    ''' <summary>
    ''' returns true if This ADO recordset has the specified fieldname
    ''' </summary>
    ''' <param name="This">This ADO recordset</param>
    ''' <param name="FieldName">This recordset's field Name</param>
    ''' <returns>True if this fieldname Exists in this recordset, else False </returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function HasField(This As ADODB.Recordset, FieldName As String) As Boolean
        '    Returns true if This ADO recordset has the specified fieldname
        Try
            ' Looking up a missing field throws, and the catch turns that into False. Any other
            ' error during the lookup also gives False.
            Dim N As String = This.Fields(FieldName).Name
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' sets a filter on a recordset and returns "true" if it isn't at an end of file boundary 
    ''' </summary>
    ''' <param name="This">This Recordset</param>
    ''' <param name="Filter">This Filter.</param>
    ''' <param name="MoveFirst">If MoveFirst Then cursor is moved to first record if record cound is > 0</param>
    ''' <param name="RemoveFilter">If RemoveFilter Then remove the filter and return all records</param>
    ''' <returns>an indicator that the filter actually set something to a not nothing condition.</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function FilterRS(This As ADODB.Recordset, Filter As String, Optional MoveFirst As Boolean = False, Optional RemoveFilter As Boolean = False) As Boolean
        '    Sets the filter on This Recordset with Filter.
        '    If MoveFirst Then cursor is moved to first record if record cound is > 0
        '    If RemoveFilter Then remove the filter and return all records

        Dim Ret As Boolean = False

        If This Is Nothing Then Return Ret

        With This
            If RemoveFilter Then
                .Filter = ADODB.FilterGroupEnum.adFilterNone    'remove filter...
            ElseIf Filter = "" Then
                .Filter = ADODB.FilterGroupEnum.adFilterNone    'remove filter if empty string...
            Else
                .Filter = Filter
            End If

            ' Setting Filter moves to the first visible record, so EOF here means nothing matched.
            If Not .EOF Then
                Ret = True
                If MoveFirst Then .MoveFirst()
            End If
        End With

        Return Ret
    End Function

    ''' <summary>
    ''' gets debug information from the recordset
    ''' </summary>
    ''' <param name="This">This Recordset</param>
    ''' <param name="CurrentRecordOnly">Only prints out the current record if True</param>
    ''' <param name="MoveFirst">If True moves to the first record before attempting to debug</param>
    ''' <param name="RemoveFilter">if true, removes filter</param>
    ''' <param name="FieldListArray">array of fields to debug only</param>
    ''' <param name="OnlyFieldNames">only prints out the field names if True</param>
    ''' <param name="Delimiter">the character to add to the debug string to indicate change in fields (default = "\t")</param>
    ''' <returns>a string with debug information contained in This debug recordset</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function DebugRSEx(ByRef This As ADODB.Recordset, Optional CurrentRecordOnly As Boolean = False, Optional MoveFirst As Boolean = False,
    Optional RemoveFilter As Boolean = False, Optional FieldListArray() As String = Nothing, Optional OnlyFieldNames As Boolean = False,
    Optional Delimiter As String = vbTab) As String
        Dim Ret As String = ""              'formatted recordset string
        Dim Line As String = ""               'formatted record string
        Dim Labels As String = ""            'tab separated field labels
        Dim FldName As String = ""              'field string extracted from a field
        Dim LookForField As Boolean = Nothing
        Dim R As ADODB.Recordset = Nothing
        Dim ArrayRange As Boolean = False
        Dim X As Integer = 0
        Dim FieldList = ""

        With This
            ArrayRange = IsArray(FieldListArray)
            If IsArray(FieldListArray) Then
                'IsArray() true for uninitialized arrays.
                Dim LB As Integer = LBound(FieldListArray)
                Dim UB As Integer = UBound(FieldListArray)
                For X = LB To UB
                    FieldList &= Delimiter & FieldListArray(X)
                Next
                ' The list is built as delimiter, name, delimiter, and so on, so the lookups below
                ' match whole field names only. With a tab delimiter, "\tId\tName\t" finds "Id"
                ' but not "I". The match ignores case.
                FieldList &= Delimiter
            End If

            'Create a clone so clouse or delete of the cloned recordset doesn't affect the debugging processes 
            R = .Clone(CType(-1, ADODB.LockTypeEnum))
            ' A clone does not carry the source's filter, so it is copied over unless the caller
            ' asked for it to be removed.
            If IsFalse(RemoveFilter) Then R.Filter = .Filter

            If R.HasRecords(MoveFirst, RemoveFilter) Then
                If CurrentRecordOnly AndAlso Not MoveFirst AndAlso Not (.BOF OrElse .EOF) Then R.Bookmark = .Bookmark
                'GET TAB SEPARATED LIST OF FIELD NAMES
                Labels = ""
                ' For the current record only, each selected field prints on its own line as name,
                ' tab, value, with commas in the value replaced by "|".
                If CurrentRecordOnly And IsFalse(OnlyFieldNames) Then
                    For Each FLD0 As ADODB.Field In R.Fields
                        LookForField = IsFalse(ArrayRange) Or FieldList.ContainsThis(Delimiter & FLD0.Name & Delimiter)
                        If LookForField Then
                            Labels = FLD0.Name & vbTab & FLD0.AsStringEx(",") & vbCrLf
                            Ret &= Labels
                        End If
                    Next
                Else
                    'debug field names and is not limited to the current record
                    For Each FLD As ADODB.Field In R.Fields
                        LookForField = IsFalse(ArrayRange) Or FieldList.ContainsThis(Delimiter & FLD.Name & Delimiter)
                        If LookForField Then
                            FldName = FLD.Name
                            Labels &= If(IsEmpty(Labels), "", Delimiter) & FldName
                        End If
                    Next

                    Ret &= Labels & vbCrLf
                    If IsFalse(OnlyFieldNames) Then
                        'EXTRACT TEXT OF RECORDS IN TAB SEPARATED FORMAT (BY RECORD AND FIELD) TO RET

                        Do Until R.EOF
                            Line = ""
                            For Each FLD As ADODB.Field In R.Fields
                                LookForField = IsFalse(ArrayRange) Or FieldList.ContainsThis(Delimiter & FLD.Name & Delimiter)
                                ' Nulls print as "<Null>", and the delimiter inside a value is
                                ' replaced by "|" so the columns stay aligned.
                                If LookForField Then Line &= If(IsEmpty(Line), "", Delimiter) & FLD.AsStringEx(Delimiter)
                            Next
                            Ret &= Line & vbCrLf

                            ' With CurrentRecordOnly, only the row under the cursor is written.
                            If CurrentRecordOnly Then Exit Do
                            R.MoveNext()
                        Loop
                    End If

                    ' Only the clone is moved; the caller's recordset keeps its position.
                    If MoveFirst And Not CurrentRecordOnly Then
                        R.MoveFirst()
                    End If
                End If
            Else
                ' This text is also returned for a closed recordset, because HasRecords is False
                ' for it.
                Ret = "no records found." & vbCrLf
            End If
        End With

        Return Ret
    End Function

    ''' <summary>
    ''' returns the value of the field
    ''' </summary>
    ''' <param name="This">This Field</param>
    ''' <param name="RemoveCharacter">Character to remove from the suggested string.</param>
    ''' <returns>the value of This field</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsStringEx(ByRef This As ADODB.Field, Optional RemoveCharacter As String = ",") As String
        Dim Ret As String = ""
        ' A chapter field holds a child recordset and has no single value to print, so a
        ' placeholder is used.
        If This.Type = ADODB.DataTypeEnum.adChapter Then
            Ret = "<adChapter>"
        ElseIf This.IsNull Then
            Ret = "<Null>"
        Else
            Ret = This.AsString(-1)
            If RemoveCharacter.IsNotEmpty Then  'remove comma from string
                ' The character is replaced by "|" without regard to case, so the output keeps its
                ' delimiters unambiguous.
                Ret = Ret.ReplaceThis(RemoveCharacter, "|") 'replace comma with vertical line character
            End If
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' returns as an integer or the DefaultValue if it is not an Integer
    ''' </summary>
    ''' <param name="This">number to convert to an integer</param>
    ''' <param name="DefaultValue">value to assign if this is an unsupported integer</param>
    ''' <returns>the value</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsInteger(This As ADODB.Field, Optional DefaultValue As Integer = 0) As Integer
        '	Returns This as an integer or DefaultValue if It Is Not an Integer
        If TypeOf (This.Value) Is Integer OrElse TypeOf (This.Value) Is Short OrElse TypeOf (This.Value) Is Byte Then
            Return CInt(This.Value)
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Returns This.String(MaxLength) or This.String if MaxLength is < 0 (default)
    ''' </summary>
    ''' <param name="This">String to Return</param>
    ''' <param name="MaxLength">Max Length to Return</param>
    ''' <returns>This.String(MaxLength) or This.String if MaxLength is &#60; 0 (default)</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsString(This As ADODB.Field, Optional MaxLength As Short = -1) As String
        '    Returns This.String(MaxLength) or This.String if MaxLength is < 0 (default)
        If MaxLength < 0 Then
            ' A MaxLength of -1, the default, means no limit. 0 gives "".
            Return CStr2(This.Value)
        Else
            Return VBLeft(CStr2(This.Value), MaxLength)
        End If
    End Function

    ''' <summary>
    ''' Returns a String GUID from This.ToGuid.String
    ''' </summary>
    ''' <param name="This">GUID Field to Translate</param>
    ''' <returns>String GUID from This.ToGuid.String or "" If this.value Isdbnull</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsGUIDString(This As ADODB.Field) As String
        'Returns a String GUID from This.ToGuid.String
        If IsDBNull(This.Value) Then Return ""
        Return ToGuid(This.Value).AsString
    End Function

    ''' <summary>
    '''   Returns a String SQLDATE from This.ASDATE
    ''' </summary>
    ''' <param name="This">This Date Field to Return as SQL String</param>
    ''' <returns>Returns This.Field an SQL Date or "" if This.Value Isdbnull </returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsSQLDateTimeString(This As ADODB.Field) As String
        'Returns This.Field an SQL Date or "" if this is DBNull
        If IsDBNull(This.Value) Then Return ""
        Return CDate(This.Value).ToSQLDateTime()
    End Function

    ''' <summary>
    ''' Returns This if not isnull(This) Else returns ThenThis 
    ''' </summary>
    ''' <param name="This">field to explicitly return as a decimal</param>
    ''' <param name="ThenThis">the other value to return</param>
    ''' <returns>returns thenthis if this.value is adbnull else, returns this.value</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function IfNull(This As ADODB.Field, ThenThis As Decimal) As Decimal
        '    Returns This if not isnull(This) Else returns ThenThis 
        If This.IsNull Then Return ThenThis
        Return CDec2(This.Value)
    End Function

    ''' <summary>
    ''' The field's value as T, or ThenThis when it is null.
    ''' </summary>
    <Extension(), CLSCompliant(False)>
    Public Function IfNull(Of T)(This As ADODB.Field, ThenThis As T) As T
        If This.IsNull Then Return ThenThis
        Return CType(This.Value, T)
    End Function

    ''' <summary>
    ''' Returns This if not isnull(This) Else returns ThenThis 
    ''' </summary>
    ''' <param name="This">field to explicitly return as an integer</param>
    ''' <param name="ThenThis">the other value to return</param>
    ''' <returns>returns thenthis if this.value is adbnull else, returns this.value</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function IfNull(This As ADODB.Field, ThenThis As Integer) As Integer
        'Returns This if not isnull(This) Else returns ThenThis 
        If This.IsNull Then Return ThenThis
        Return CInt2(This.Value)
    End Function

    ''' <summary>
    ''' Returns This if not isnull(This) else returns ThenThis
    ''' </summary>
    ''' <param name="This">field to return explicitly as a string </param>
    ''' <param name="ThenThis">the other value to return</param>
    ''' <returns>returns thenthis if this.value is adbnull else, returns this.value</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function IfNull(This As ADODB.Field, ThenThis As String) As String
        'Returns This if not isnull(This) else returns ThenThis
        If This.IsNull Then Return ThenThis
        Return This.AsString()
    End Function

    ''' <summary>
    ''' Returns True IF ISDBNULL(THIS.Value) or false otherwise 
    ''' </summary>
    ''' <param name="This">field to check if a value is adbnull</param>
    ''' <returns>Returns True IF ISDBNULL(this.value) Or false otherwise </returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function IsNull(This As ADODB.Field) As Boolean
        'Returns True IF ISDBNULL(THIS.Value) Or false otherwise 
        Return IsDBNull(This.Value)
    End Function

    ''' <summary>
    ''' if this Is null Or different from value then assigns Value To this.Value.
    ''' </summary>
    ''' <param name="This">adodb property Assigns the property Value if the value is different from the property Value</param>
    ''' <param name="Value">field property to Assign to this field value</param>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Sub SetValueTo(This As ADODB.Field, Value As String)
        ' The field is written when it is DBNull or its text differs, so an unchanged value is not
        ' assigned again.
        If IsDBNull(This.Value) OrElse CStr(This.Value).IsNotEqual(Value, False) Then This.Value = Value
    End Sub
#End Region

#Region "SqlCommand Calls"

    ''' <summary>
    ''' Returns the SQL Statement for the command This, converting all parameters into their respective
    ''' values.
    ''' </summary>
    ''' <param name="This">SQL Command Object to Convert to SQL Statement.</param>
    ''' <returns>the SQL String representation of the Command Object </returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function ToSQL(ByRef This As System.Data.SqlClient.SqlCommand) As String
        'HINT: Remember they are datamunged and will not exactly represent what is actually going on in the DB.
        Try
            Dim Ret As String = ""
            ' Spaces on both sides of "=" are dropped so that "@P = 1" becomes "@P=1" and the
            ' "@P=" test below finds it. This also changes "=" inside string literals, so the
            ' result is for reading only. The ";" gives a trailing parameter name a delimiter.
            Dim CommandText As String = This.CommandText.Replace(" =", "=").Replace("= ", "=") & ";"

            'get all parameters done by reference as string
            For Each P As SqlParameter In This.Parameters
                Dim PV As String = ""
                If P.Value Is Nothing Then
                    PV = "NULL"
                ElseIf P.Value Is DBNull.Value Then
                    PV = "NULL"
                Else
                    Select Case P.SqlDbType
                        Case SqlDbType.SmallDateTime, SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                            ' Dates are written in the sortable "s" pattern and quoted, as in the
                            ' ADODB version.
                            PV = String.Format("{0:s}", P.Value).DBQuote
                        Case SqlDbType.UniqueIdentifier
                            PV = Common.ToGuid(P.Value).AsString.DBQuote
                        Case SqlDbType.Bit
                            PV = If(CBool(P.Value), "1", "0")
                        Case SqlDbType.Int, SqlDbType.BigInt, SqlDbType.SmallInt, SqlDbType.TinyInt, SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Real 'Any number...
                            PV = CStr2(P.Value)
                        Case Else
                            ' Strings, GUIDs not typed as UniqueIdentifier, and any other types
                            ' are quoted with their apostrophes doubled.
                            PV = P.Value.ToString.DBQuote(True)      'everything else wrapped in apostrophes with double apostrophes internally
                    End Select
                End If

                'replace parameter names with SQL String.
                Dim D As String = "|"
                ' Each pass replaces every occurrence of the name followed by one delimiter. The
                ' loop repeats until no delimiter form is left, so "@P," and "@P)" in the same
                ' text are both replaced over two passes.
                Do
                    ' When the name is followed by "=", a DECLARE line naming only the type is
                    ' emitted, for example "DECLARE @Total Decimal;". The "=" case below then sets
                    ' D to "|", so this parameter is not substituted anywhere in the text and the
                    ' loop ends after one pass.
                    If CommandText.ContainsThis(P.ParameterName & "=") Then
                        Ret &= "DECLARE ".ConcatThis(P.ParameterName).ConcatThis(" ").ConcatThis(P.SqlDbType.ToString).ConcatThis(";")
                    End If

                    ' The "=" case is tested first on purpose. A parameter that is assigned or
                    ' compared by name keeps its name in the text, and the DECLARE line above
                    ' introduces it.
                    Select Case True
                        Case CommandText.ContainsThis(P.ParameterName & "=")
                            D = "|"
                        Case CommandText.ContainsThis(P.ParameterName & ",")
                            D = ","
                        Case CommandText.ContainsThis(P.ParameterName & ")")
                            D = ")"
                        Case CommandText.ContainsThis(P.ParameterName & " ")
                            D = " "
                        Case CommandText.ContainsThis(P.ParameterName & ";")
                            D = ";"
                        Case Else
                            D = "|"
                    End Select

                    If D.IsNotEqual("|") Then
                        If PV.IsEqual("NULL") Then
                            CommandText = CommandText.ReplaceThis(P.ParameterName & D, PV & D)
                        Else
                            CommandText = CommandText.ReplaceThis(P.ParameterName & D, PV & D)
                        End If
                    End If

                Loop While D.IsNotEqual("|")

            Next
            ' All DECLARE lines are placed before the command text, in parameter order.
            If Ret.IsNotEmpty Then CommandText = Ret.ConcatThis(CommandText)
            Return CommandText
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "DataRow Calls"

    ''' <summary>
    ''' Returns a String GUID from This.ToGuid.String
    ''' </summary>
    ''' <param name="This">row with fieldname as a guid to type convert</param>
    ''' <param name="FieldName">fieldname containg a GUID to convert</param>
    ''' <returns>a String GUID from This.ToGuid.String or "" if This(fieldname).value Isdbnull</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsGUIDString(This As DataRow, FieldName As String) As String
        If IsDBNull(This(FieldName)) Then Return ""
        Return Common.ToGuid(This(FieldName)).AsString
    End Function

    ''' <summary>
    ''' Returns This.CSTR(This.value)
    ''' </summary>
    ''' <param name="This">row to return a cstr2(this.value)</param>
    ''' <param name="FieldName">Field to return the string value</param>
    ''' <returns>Returns This.CSTR(This.value)</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsString(This As DataRow, FieldName As String) As String
        '    Returns This.CSTR(This.value)
        Return CStr2(This(FieldName))
    End Function

    ''' <summary>
    ''' Returns This.CSTR(This.value)
    ''' </summary>
    ''' <param name="This">row to return a cstr2(this.value)</param>
    ''' <param name="FieldIndex">index to return the string value</param>
    ''' <returns>Returns This.CSTR(This.value)</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsString(This As DataRow, FieldIndex As Integer) As String
        '    Returns This.CSTR(This.value)
        Return CStr2(This(FieldIndex))
    End Function

    ''' <summary>
    ''' Returns This.data row view as a string(This.value)
    ''' </summary>
    ''' <param name="This">Row view to convert to a cstr2(this.value)</param>
    ''' <param name="FieldName">Fieldname to return as a string</param>
    ''' <returns>Returns This.data row view as a STring(This.value)</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsString(This As DataRowView, FieldName As String) As String
        '    Returns This.data row view as a string(This.value)
        Return CStr2(This(FieldName))
    End Function

    ''' <summary>
    ''' Return This.data row view as a string(This.value)
    ''' </summary>
    ''' <param name="This">Row view to convert to a cstr2(this value)</param>
    ''' <param name="FieldIndex">Fieldname to return as a string</param>
    ''' <returns>Return This.data row view as a string(This.value)</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function AsString(This As DataRowView, FieldIndex As Integer) As String
        '    Return This.data row view as a string(This.value)
        Return CStr2(This(FieldIndex))
    End Function

    ''' <summary>
    ''' Filters This and returns the first Row that satisfies filter (if any)
    ''' </summary>
    ''' <param name="This">this table</param>
    ''' <param name="Filter">Filter to select a row from this table</param>
    ''' <returns>the row within this table specified by the filter</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FindItem(ByRef This As DataTable, Filter As String) As DataRow
        'Filters This and returns the first Row that satisfies filter (if any)

        If This IsNot Nothing Then
            ' Filter uses DataTable expression syntax, and an invalid expression throws. A Nothing
            ' table and no match both return Nothing.
            Dim DR() As DataRow = This.Select(Filter)
            If DR.GetLength(0) > 0 Then Return DR(0)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns true if this has fieldname
    ''' </summary>
    ''' <param name="This">This datarow</param>
    ''' <param name="FieldName">Suggested fieldname</param>
    ''' <returns>True if this.table.columns contains fieldname</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function HasField(This As DataRow, FieldName As String) As Boolean
        '    Returns true if this has fieldname
        Return This.Table.Columns.Contains(FieldName)
    End Function

    ''' <summary>
    ''' Returns true if this has fieldname
    ''' </summary>
    ''' <param name="This">This Datarowview</param>
    ''' <param name="FieldName">Suggested fieldname</param>
    ''' <returns>True if this.table.columns contains fieldname</returns>
    ''' <remarks></remarks>
    <Extension(), CLSCompliant(False)>
    Public Function HasField(This As DataRowView, FieldName As String) As Boolean
        '    Returns true if this has fieldname
        Return This.DataView.Table.Columns.Contains(FieldName)
    End Function

    ''' <summary>
    ''' Returns true if This exists and has roow.
    ''' </summary>
    ''' <param name="This">datatable to check</param>
    ''' <returns>true if datatable exists and has rows</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function HasRows(ByRef This As DataTable) As Boolean
        'Returns true if This exists And has roow.
        If This IsNot Nothing Then
            ' Nothing counts as having no rows.
            Return (This.Rows.Count > 0)
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns Max Length of text in This DataColumn
    ''' </summary>
    ''' <param name="This">DataColumn to determine if It Is int. 32 or the max value for ints, else returns maxlength of the character string.</param>
    ''' <returns>int32 returns the max length of a 32 bit integer otherwise, returns Datacolumn's maxlength.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function MaxTextLength(ByRef This As DataColumn) As Integer
        'Returns Max Length of text in This DataColumn
        If This Is Nothing Then Return 32000 '	Assume wide column to be safe

        ' For string columns MaxLength is -1 when no limit is set, and that -1 is returned as is.
        If This.DataType.Name = "String" Then Return This.MaxLength
        ' Int32 gives 10, the number of digits in Int32.MaxValue, not counting a sign.
        If This.DataType.Name = "Int32" Then Return Int32.MaxValue.ToString.Length

        ' Nothing and all other types give 32000.
        Return 32000    '	well, we'll figure out more types later.. Assume wide column to be safe
    End Function

    '''<summary>Builds a datatable of key-value string pairs in Pairs,
    ''' if an item contains the Key Value Pair <paramref name="Delimiter" />
    ''' then the Key is before the Delimiter and value is after. </summary>
    ''' <param name="This">Datatable to create</param>
    ''' <param name="Pairs">an array of strings to be parsed into Key-value pairs.</param>
    ''' <param name="Delimiter">Default if blank, Character to split Pairs onto datatable</param>
    ''' <returns>DataTable object of Key Value Pars</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FromKeyValues(This As DataTable, Pairs() As String, Optional Delimiter As Char = "="c) As DataTable
        '    Builds a datatable of key-value string pairs in Pairs,
        '    if an item contains the Key Value Pair Delimiter then the Key is before the Delimiter and value is after. 
        This = New DataTable
        ' The passed table is replaced by a new one, so callers must use the returned table.
        This.Columns.AddRange(New DataColumn() {New DataColumn("Key", GetType(String)), New DataColumn("Value", GetType(String))})
        With This.Rows
            For Each P As String In Pairs
                If P.Contains(Delimiter) Then
                    ' "a=b" gives the key "a" and the value "b". An item without the delimiter is
                    ' used as both key and value, so "x" gives ("x", "x").
                    .Add(P.Split({Delimiter}, 2))
                Else
                    .Add(P, P)
                End If
            Next
        End With

        Return This
    End Function

    ''' <summary>
    ''' Given a DataTable object returns Key-Value items Joined with Delimiter, If
    ''' specified (else default to "="). 
    ''' </summary>
    ''' <param name="This">DataTable with Key and Value columns</param>
    ''' <param name="Delimiter">Character to put into the value string</param>
    ''' <returns>The Key \<delimiter\> Value</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToKeyValueArray(This As DataTable, Optional Delimiter As Char = CChar("=")) As String()
        '    given a Datatable object returns Key-Value items Joined with Delimiter, if
        '    specified (else default to "="). 
        Dim Ret() As String = {}
        If This.HasRows Then
            ' When there are no columns named Key and Value, the first two columns are used by
            ' position.
            Dim IndexOfKey As Integer = If(This.Columns.Contains("Key"), This.Columns.Item("Key").Ordinal, 0)
            Dim IndexOfValue As Integer = If(This.Columns.Contains("Value"), This.Columns.Item("Value").Ordinal, 1)
            ReDim Ret(This.Rows.Count - 1)
            Dim IndexOfRet = 0
            For Each DTR As DataRow In This.Rows
                Try
                    Dim Key = CStr2(DTR(IndexOfKey))
                    ' Values that read as GUIDs are written in the uppercase braced form, for
                    ' example "Id={XXXXXXXX-XXXX-XXXX-XXXX-XXXXXXXXXXXX}".
                    Dim Value = If(IsGUID(ToStringGuid(DTR(IndexOfValue))), Common.ToGuid(DTR(IndexOfValue)).AsString(), CStr2(DTR(IndexOfValue)))
                    Ret(IndexOfRet) = Key & Delimiter & Value
                    IndexOfRet += 1
                Catch ex As Exception
                    ' The error is written to the debug output and then rethrown, so the caller
                    ' still sees it.
                    DebugPrint(ex.SimpleStack())
                    Throw
                End Try
            Next
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Finds first row with the specified key value from This dataview's primary key
    ''' </summary>
    ''' <param name="This">This dataview</param>
    ''' <param name="Key">the suggested list of keys to determine the primary key</param>
    ''' <returns>the datarow in this view with a key</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FindRow(This As DataView, Key As Object) As DataRow
        'Finds first row with the specified key value from This dataview's primary key
        Dim Index As Integer = This.Find(Key)
        ' DataView.Find searches on the view's Sort columns, so Sort must be set and the key
        ' values must follow the sort order. -1 means no match, which gives Nothing.
        If Index < 0 Then Return Nothing
        Return This(Index).Row
    End Function

    ''' <summary>
    ''' Finds first row with the specified key value from This dataview's primary key
    ''' </summary>
    ''' <param name="This">This dataview</param>
    ''' <param name="Key">the suggested list of keys to determine the primary key</param>
    ''' <returns>the datarow in this view with a key</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FindRow(This As DataView, ParamArray Key() As Object) As DataRow
        'Finds first row with the specified key value from This dataview's primary key
        Dim Index As Integer = This.Find(Key)
        If Index < 0 Then Return Nothing
        Return This(Index).Row
    End Function

    ''' <summary>
    ''' returns an array of datarows with a key from the dataview
    ''' </summary>
    ''' <param name="This">This Dataview</param>
    ''' <param name="Key">suggested list of keys to determine primary and find datarows with it that exist in the dataview</param>
    ''' <returns>returns an array of datarows with a key from the dataview</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FindDataRows(This As DataView, Key As Object) As DataRow()
        'returns an array of datarows with a key from the dataview
        Dim Ret As New List(Of DataRow)

        ' FindRows also depends on the view's Sort columns. No match gives an empty array.
        For Each DRV As DataRowView In This.FindRows(Key)
            Ret.Add(DRV.Row)
        Next

        Return Ret.ToArray
    End Function

    ''' <summary>
    ''' returns an array of datarows with a key from the dataview
    ''' </summary>
    ''' <param name="This">This Dataview</param>
    ''' <param name="Key">suggested list of keys to determine primary and find datarows with it that exist in the dataview</param>
    ''' <returns>returns an array of datarows with a key from the dataview</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function FindDataRows(This As DataView, ParamArray Key() As Object) As DataRow()
        'returns an array of datarows with a key from the dataview
        Dim Ret As New List(Of DataRow)

        For Each DRV As DataRowView In This.FindRows(Key)
            Ret.Add(DRV.Row)
        Next

        Return Ret.ToArray
    End Function

    ''' <summary>
    ''' Iterates Through every row in This (works only for tables/views Which aren't connected
    ''' to a data source as rows are lost when connected to data sources)
    ''' </summary>
    ''' <param name="Rows">list of datarows from a table to delete</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub DeleteAll(Rows As DataRowCollection)
        'Iterates Through every row in This (works only for tables/views Which aren't connected
        'to a data source as rows are lost when connected to data sources)
        '(http://stackoverflow.com/questions/204676/delete-all-rows-in-table-but-how-to-not-break-datasets)

        For I As Integer = Rows.Count - 1 To 0 Step -1
            ' The loop runs backwards because deleting an Added row removes it from the collection
            ' at once. A forward loop would skip the row after each one removed.
            Rows(I).Delete()
        Next
    End Sub

    ''' <summary>
    ''' Iterates Through every row in This (works only for tables/views Which aren't connected
    ''' to a data source as rows are lost when connected to data sources)
    ''' </summary>
    ''' <param name="View">Dataview to remove dataview rows from</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub DeleteAll(View As DataView)
        'Iterates Through every row in This (works only for views Which aren't connected
        'to a data source as rows are lost when connected to data sources)
        'view.delete(x) will work but rows will get lost
        '(http://stackoverflow.com/questions/204676/delete-all-rows-in-table-but-how-to-not-break-datasets)

        For I As Integer = View.Count - 1 To 0 Step -1
            ' Deleted rows drop out of a view with the default row state filter, so the view
            ' shrinks while the loop runs. Going backwards keeps the remaining indexes valid.
            View(I).Delete()
        Next
    End Sub

    ''' <summary>
    ''' Inverts the changes made to all tables in this Dataset, including reverting 
    ''' deleted rows. 
    ''' </summary>
    ''' <param name="Data">Dataset to invert the changes of</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub InvertChanges(Data As DataSet)
        'Inverts the changes made to all tables in this Dataset, including reverting 
        'deleted rows. 
        For Each Table As DataTable In Data.Tables
            InvertChanges(Table)
        Next
    End Sub

    ''' <summary>
    ''' Inverts the changes made to this table, including reverting deleted rows. 
    ''' </summary>
    ''' <param name="Table">DataTable to revert the changes to</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub InvertChanges(Table As DataTable)
        'Inverts the changes made to this table, including reverting deleted rows. 
        Dim Values(Table.Columns.Count - 1) As Object
        ' No branch removes a row from Rows, which keeps this For Each valid. Unchanged and
        ' Detached rows are left as they are.
        For Each DR As DataRow In Table.Rows
            If DR.RowState = DataRowState.Modified Then
                For I As Integer = 0 To UBound(Values)
                    Values(I) = DR(I, DataRowVersion.Original)
                Next
                ' AcceptChanges turns the current values into the originals, and the saved
                ' originals are then written back as current values. The two versions swap: an
                ' original 5 with a current 7 ends as an original 7 with a current 5. The row
                ' stays Modified.
                DR.AcceptChanges()
                For I As Integer = 0 To UBound(Values)
                    DR(I) = Values(I)
                Next
            ElseIf DR.RowState = DataRowState.Added Then
                ' An added row is accepted first, so Delete marks it Deleted (a pending delete)
                ' instead of removing it from the table.
                DR.AcceptChanges()
                DR.Delete()
            ElseIf DR.RowState = DataRowState.Deleted Then
                ' A deleted row is restored to its original values and then marked Added, so a
                ' later save inserts it again.
                DR.RejectChanges()      'revert to original values
                DR.SetAdded()           'set it to be "added"
            End If
        Next
    End Sub

    ''' <summary>
    ''' copies fields specified by fieldnames from table Src into table dest
    ''' matching on fieldname.  If FieldNames is Unspecified Then copies all fields.
    ''' </summary>
    ''' <param name="Dest">Datatable to copy fields to</param>
    ''' <param name="Src">Datatable to copy fields from</param>
    ''' <param name="FieldNames">list of fieldnames contained in each table to copy</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub CopyFrom(Dest As DataTable, Src As DataTable, ParamArray FieldNames As String())
        'copies fields specified by fieldnames from table Src into table dest
        'matching on fieldname.  If FieldNames is Unspecified Then copies all fields.

        Dim FldIdxSrc As New List(Of DataColumn)
        Dim FldIdxDest As New List(Of DataColumn)

        ' With no field names given, every source column that also exists in Dest by name is
        ' copied. Names missing from either table are skipped without error.
        If FieldNames.Count = 0 Then
            For Each FS As DataColumn In Src.Columns
                If Dest.Columns.Contains(FS.ColumnName) Then
                    FldIdxSrc.Add(FS)
                    FldIdxDest.Add(Dest.Columns(FS.ColumnName))
                End If
            Next
        Else
            For Each FS As String In FieldNames
                If Src.Columns.Contains(FS) AndAlso Dest.Columns.Contains(FS) Then
                    FldIdxSrc.Add(Src.Columns(FS))
                    FldIdxDest.Add(Dest.Columns(FS))
                End If
            Next
        End If
        ' Rows are appended after Dest's existing rows, and columns that were not copied keep
        ' Dest's defaults.
        For Each DRS As DataRow In Src.Rows
            Dim NewRow As DataRow = Dest.NewRow
            For I As Integer = 0 To FldIdxSrc.Count - 1
                NewRow.Item(FldIdxDest(I)) = DRS.Item(FldIdxSrc(I))
            Next
            Dest.Rows.Add(NewRow)
        Next

    End Sub

    ''' <summary>
    ''' substitutes DBNull.Value for nothing in a datafield
    ''' </summary>
    ''' <param name="This">nullable datetime to return as ado value</param>
    ''' <returns>object value of this date time object. </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToAdo(This As Date?) As Object
        'substitutes DBNull.Value for nothing in a datafield
        Return If(This.HasValue, This.Value, DBNull.Value)
    End Function

    ''' <summary>
    ''' returns the GUID as an string for SQL Use or DBNull if it isn't valid
    ''' </summary>
    ''' <param name="This">nullable guid to convert to ado.net guid for inserting into a database</param>
    ''' <returns>an object for a field in a database to be inserted with</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToAdoDotNetGuid(This As Guid?) As Object
        'returns the GUID as an string for SQL Use or DBNull if it isn't valid
        Return Common.ToAdoDotNetGuid(CObj(This))
    End Function

    ''' <summary>
    ''' returns the GUID as an string for SQL Use or DBNull if it isn't valid
    ''' </summary>
    ''' <param name="This">this string guid to convert to ado.net guid for inserting into a database</param>
    ''' <returns>an object for a field in a database to be inserted with</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToAdoDotNetGuid(This As String) As Object
        'returns the GUID as an string for SQL Use or DBNull if it isn't valid
        Return Common.ToAdoDotNetGuid(This)
    End Function
    ''' <summary>
    ''' The GUID a string holds, or Guid.Empty for an empty or invalid one.
    ''' </summary>
    <Extension()>
    Public Function ToGuid(This As String) As Guid
        Return Common.ToGuid(This)
    End Function

    ''' <summary>
    ''' Common.ToGuid for the callers in this namespace, who find this module's ToGuid before it.
    ''' </summary>
    Public Function ToGuid(g As Object) As Guid
        Return Common.ToGuid(g)
    End Function


    ''' <summary>
    ''' returns this as an adodb.legacy string
    ''' </summary>
    ''' <param name="This">guid to output as a string for ADODB</param>
    ''' <returns>a formatted string guid</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToAdodbGuid(This As Guid) As String
        'returns this as an adodb.legacy string
        Return Common.DefaultIfNull(Common.ToAdodbGuid(CObj(This)), "")
    End Function

    ''' <summary>
    ''' Common.ToAdodbGuid for a value of any type (a Guid, a GUID string or DBNull), so that an
    ''' unqualified call with an Object in this namespace does not bind to the Guid overload above.
    ''' </summary>
    Public Function ToAdodbGuid(g As Object) As Object
        Return Common.ToAdodbGuid(g)
    End Function

    ''' <summary>
    ''' Mimics ImportRow except returns importot row if successful rather than Nothing.
    ''' </summary>
    ''' <param name="This">datatable to import this row into</param>
    ''' <param name="Row">datarow to import to this data table</param>
    ''' <returns>Datarow if successful else Nothing</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ImportRowEx(This As DataTable, Row As DataRow) As DataRow
        'Mimics ImportRow except returns importot row if successful rather than Nothing.
        If Row Is Nothing Then Return Nothing

        With This.Rows
            Dim OldCount As Integer = .Count
            This.ImportRow(Row)
            ' ImportRow returns no row, so a higher row count is how a new row is detected. The
            ' imported row is the last one in Rows.
            If .Count > OldCount Then Return This.Rows.Item(.Count - 1)
        End With

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True If the datarow has been deleted (rowstate = detached) or If it
    ''' has been marked for deletion but not yet deleted from db
    ''' </summary>
    ''' <param name="This">Datarow to check</param>
    ''' <returns>Returns True If the datarow has been deleted (rowstate = detached) or If it
    ''' has been marked for deletion but not yet deleted from db</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function MarkedAsDeleted(This As DataRow) As Boolean
        'Returns True If the datarow has been deleted (rowstate = detached) or If it
        'has been marked for deletion but not yet deleted from db
        Return This.RowState = DataRowState.Detached Or This.RowState = DataRowState.Deleted
    End Function

    ''' <summary>
    ''' Returns true If the datarow has been saved And is in the DB as signified by
    ''' DataRowState.Modified Or DataRowState.Unchanged Or DataRowState.Deleted
    ''' </summary>
    ''' <param name="This">Datarow To check</param>
    ''' <returns>TRUE IF SAVED IN the DB.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function InDatabase(This As DataRow) As Boolean
        'Returns true If the datarow has been saved And is in the DB as signified by
        'DataRowState.Modified Or DataRowState.Unchanged Or DataRowState.Deleted
        Return This.RowState = DataRowState.Modified Or This.RowState = DataRowState.Unchanged Or This.RowState = DataRowState.Deleted
    End Function

    ''' <summary>
    ''' Returns true IF Column has been modified (including added and modified as needed) else returns false.
    ''' </summary>
    ''' <param name="This">This datarow</param>
    ''' <param name="Column">Column to check NOT EMPTY return true if not empty</param>
    ''' <returns>True IF Column has been modified (including added and modified As needed) else returns false. </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Modified(This As DataRow, Column As DataColumn) As Boolean
        'Returns true If the contents of the column have been modified
        'Includes added and modified.
        '	Added equals isdbnull(original) else testsqlequals(Current, Column.Defaultvalue)
        'Modified = testsqlequals (original, current)
        Return (This.RowState = DataRowState.Modified AndAlso Not TableRow.SQLEquals(This(Column, DataRowVersion.Current), This(Column, DataRowVersion.Original))) _
    OrElse
    (This.RowState = DataRowState.Added AndAlso Not TableRow.SQLEquals(This(Column, DataRowVersion.Current), Column.DefaultValue))
    End Function

    ''' <summary>
    ''' Returns true if any table in this dataset has been modified.
    ''' </summary>
    ''' <param name="This">dataset object</param>
    ''' <returns>True if dataset has been modified</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Modified(This As DataSet) As Boolean
        'Returns true if any table in this dataset has been modified.
        For Each DT As DataTable In This.Tables
            ' This returns True at the first table with a pending change.
            If Modified(DT) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns true if any row in this datatable has been modified
    ''' </summary>
    ''' <param name="This">datatable to check if it has been modified</param>
    ''' <returns>True if any row in this datatable has been modified</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Modified(This As DataTable) As Boolean
        'Returns true if any row in this datatable has been modified
        For Each DR As DataRow In This.Rows
            ' Only Added, Deleted and Modified rows count. Unchanged and Detached rows do not.
            If ((DR.RowState = DataRowState.Added OrElse DR.RowState = DataRowState.Deleted) OrElse DR.RowState = DataRowState.Modified) Then Return True
        Next

        Return False
    End Function


    ''' <summary>
    ''' If DataRow is nothing then Null Cell otherwise returns datarow's value
    ''' </summary>
    ''' <param name="This">Datarow for this column</param>
    ''' <param name="ColumnName">column to get</param>
    ''' <returns>DbNull if This Is Nothing Or This Is deleted Then otherwise This column value</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Value(This As DataRow, ColumnName As String) As Object
        'If DataRow is nothing then Null Cell otherwise returns datarow's value
        If This Is Nothing Then Return DBNull.Value

        ' A deleted row has no current version and reading one throws, so the original value is
        ' read instead.
        If This.RowState = DataRowState.Deleted Then Return This(ColumnName, DataRowVersion.Original)

        ' Default is the proposed value during an edit and the current value otherwise.
        Return This(ColumnName, DataRowVersion.Default) 'points to current if it is not deleted
    End Function

    ''' <summary>
    ''' if DataRow is nothing then Nothing otherwise returns datarow's value
    ''' </summary>
    ''' <typeparam name="T">type of object (cast). </typeparam>
    ''' <param name="This">/Datarow to get value from</param>
    ''' <param name="ColumnName">column to get</param>
    ''' <returns>Default(T) if This Is Nothing Or This Is deleted Then else Nothing</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Value(Of T)(This As DataRow, ColumnName As String) As T
        'if DataRow is nothing then Nothing otherwise returns datarow's value
        Dim R = Value(This, ColumnName)
        ' DBNull or a Nothing row gives the default of T, for example 0 for Integer. Any other
        ' value goes through CType.
        If Not IsDBNull(R) Then Return CType(R, T)
        Dim RetValue As T
        Return RetValue
    End Function

    ''' <summary>
    ''' if DataRowView is nothing then Nothing otherwise returns datarowview's value
    ''' </summary>
    ''' <param name="This">datarowview object</param>
    ''' <param name="ColumnName">columm that we are getting value from</param>
    ''' <returns>Default(T) if This Is Nothing Or This Is deleted Then else This cast of t</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Value(This As DataRowView, ColumnName As String) As Object
        'if DataRowView is nothing then Nothing otherwise returns datarowview's value
        If This Is Nothing Then Return DBNull.Value

        If This.Row.RowState = DataRowState.Deleted Then Return This.Row(ColumnName, DataRowVersion.Original)

        Return This.Row(ColumnName, DataRowVersion.Default) 'points to current if it is not deleted
    End Function

    ''' <summary>
    ''' Sets the datatable column so that it isn't saved in the database but can 
    ''' be accessed.
    ''' </summary>
    ''' <param name="This">datatable against to mark with a column not to be saved</param>
    ''' <param name="ColumnName">the column name not to be saved in the database but may be accessible</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub MarkNotInDatabase(This As DataTable, ColumnName As String)
        '    Marks the column as not being saved to the database.
        If This.Columns.Contains(ColumnName) Then
            ' The flag is stored in the column's ExtendedProperties under "NotInDatabase". A name
            ' the table lacks is ignored.
            This.Columns(ColumnName).ExtendedProperties("NotInDatabase") = True
        End If
    End Sub

#End Region

#Region "StringBuilder Calls"

    ''' <summary>
    ''' removes all characters from the current StringBuilder instance.
    ''' </summary>
    ''' <param name="Obj">This String Builder object to clear</param>
    ''' <remarks></remarks>
    <Extension>
    Public Sub Clear(Obj As StringBuilder) 'required in .net but not vb6
        ' Setting Length to 0 empties the builder but keeps its capacity.
        Obj.Length = 0
    End Sub
#End Region

#Region "XMLNode Calls"

    ''' <summary>
    ''' Returns an XML node from This Navigator object)
    ''' </summary>
    ''' <param name="Nav">Navigator to get node from</param>
    ''' <returns>a XMLNode object</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetNode(Nav As XPath.XPathNavigator) As XmlNode
        ' This works only for navigators created over an XmlDocument, which implement IHasXmlNode.
        ' Any other navigator fails the DirectCast with InvalidCastException.
        Return DirectCast(Nav, System.Xml.IHasXmlNode).GetNode()
    End Function

    ''' <summary>
    ''' Adds child source to node destination
    ''' </summary>
    ''' <param name="Destination">Node to add a copy of source to </param>
    ''' <param name="Source">Source node to copy into destination</param>
    ''' <returns>The Copied Xml Node </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function CopyAndAddChild(Destination As XPath.XPathNavigator, Source As XPath.XPathNavigator) As XmlNode
        '    adds child source to node destination

        Return CopyAndAddChild(Destination.GetNode, Source)
    End Function

    ''' <summary>
    ''' Copies node source into destination and returns the new destination node containing source.
    ''' </summary>
    ''' <param name="Destination">the destination node</param>
    ''' <param name="Source">the source node</param>
    ''' <returns>an Xml Node that has the values appended from "source" into "destination"</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function CopyAndAddChild(Destination As XmlNode, Source As XPath.XPathNavigator) As XmlNode
        'Copies node source into destination and returns the new destination node containing source.
        Dim N As XmlNode = Destination.OwnerDocument.ImportNode(Source.GetNode(), True)   'import node from different XMLDocument
        ' ImportNode with deep set to True copies the whole subtree into Destination's document,
        ' and the source is left where it was. Destination must belong to a document; an
        ' XmlDocument node has no OwnerDocument.
        Destination.AppendChild(N)  'Appends this child to the(deep)destination node

        Return N

    End Function

    ''' <summary>
    ''' Copies a list of nodes from Source into Destination
    ''' </summary>
    ''' <param name="Destination">Destination XmlNode to get the values of copied nodes into it as child nodes</param>
    ''' <param name="Source">Source Of an Xpath iterator to get nodes from to copy into destination</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub CopyAndAddChildren(Destination As XmlNode, Source As XPath.XPathNodeIterator)
        'Copies a list of nodes from Source into Destination
        For Each Child As XPath.XPathNavigator In Source
            CopyAndAddChild(Destination, Child)
        Next
    End Sub

    ''' <summary>
    ''' Copies a list of nodes from Source into Destination at the Destination location
    ''' </summary>
    ''' <param name="Destination">Destination XmlNode in the XPath navigator to get the values of 
    ''' copied nodes into it as child nodes</param>
    ''' <param name="Source">Source Of an Xpath iterator to get nodes from to copy into destination</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub CopyAndAddChildren(Destination As XPath.XPathNavigator, Source As XPath.XPathNodeIterator)
        'Copies a list of nodes from Source into Destination at the Destination location
        CopyAndAddChildren(Destination.GetNode, Source)
    End Sub

    ''' <summary>
    ''' makes a copy of a list of nodes
    ''' </summary>
    ''' <param name="NodeList">list of nodes to copy for this destination</param>
    ''' <returns>a list of nodes</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToList(NodeList As XmlNodeList) As List(Of XmlNode)
        Dim Ret As New List(Of XmlNode)

        For Each N As XmlNode In NodeList
            Ret.Add(N)
        Next

        Return Ret
    End Function

    ''' <summary>
    ''' Indiscriminantely deletes children of this Node.
    ''' </summary>
    ''' <param name="Node">Node to remove children from.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub RemoveChildren(Node As XmlNode)
        'Indiscriminantely deletes children of this Node.  Iterates through the entire list (does not test for unnecssary children...)
        For Each N In ToList(Node.ChildNodes)
            ' ChildNodes is a live list that shrinks as nodes are removed. ToList iterates over a
            ' copy, so no child is skipped.
            Node.RemoveChild(N)
        Next
    End Sub

    ''' <summary>
    ''' Indiscriminantely deletes children of this Node.
    ''' </summary>
    ''' <param name="Node">Node to remote children from.</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub RemoveChildren(Node As XPath.XPathNavigator)
        'Indiscriminantely deletes children of this Node.  Iterates through the entire list (does not test for unnecssary children...)
        RemoveChildren(Node.GetNode)
    End Sub

    ''' <summary>
    ''' UNFORMATTED OUTER XML RETURNS A SINGLE LINE OF THE XML WITH NO LEADING LINE BREAKS
    ''' </summary>
    ''' <param name="Node">Nav element to unformat an xml output from.</param>
    ''' <returns>an output formatted string to go from element to element with no tabs.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function OuterXmlUnformatted(Node As XPath.XPathNavigator) As String
        'UNFORMATTED OUTER XML RETURNS A SINGLE LINE OF THE XML WITH NO LEADING LINE BREAKS
        If Common.IsIn(Node.NodeType, XPath.XPathNodeType.Attribute, XPath.XPathNodeType.Namespace) Then Return Node.OuterXml

        Dim Buffer As New System.IO.StringWriter(CultureInfo.InvariantCulture)
        Dim Setting As New System.Xml.XmlWriterSettings()
        Setting.Indent = False
        Setting.OmitXmlDeclaration = True
        ' Auto allows a fragment as well as a full document, since the node may be any element.
        Setting.ConformanceLevel = ConformanceLevel.Auto
        Dim Writer As XmlWriter = XmlWriter.Create(Buffer, Setting)
        Try
            Writer.WriteNode(Node, True)
        Finally
            ' Closing the writer flushes its output into Buffer before Buffer is read.
            Writer.Close()
        End Try
        Return Buffer.ToString()
    End Function

#End Region

#Region "Date calcs"

    ''' <summary>
    '''   Returns the difference of This - Value in years
    ''' </summary>
    ''' <param name="This">date object to trim to a year to another year</param>
    ''' <param name="Value">date object to use to find the difference of years</param>
    ''' <returns>A difference of This - Value in years (no decimals and no rounding). </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DifferenceInYears(This As Date, Value As Date) As Integer
        ' The calendar year difference is reduced by one when the anniversary has not yet been
        ' reached. From 1 June of one year to 1 March of the next, the years differ by 1, but 1
        ' June plus one year falls after 1 March, so the result is 0.
        Dim Ret As Integer = This.Year - Value.Year

        If This > Value Then Return Ret - If(Value.AddYears(Ret) > This, 1, 0)
        ' When This is the earlier date the result is negative and truncated toward zero. From 1
        ' March of one year to 1 June of the same year, counting from the later date gives 0 whole
        ' years. This June of one year against Value March of the next: Ret is -1, Value moved
        ' back a year is March, June is later, so the result becomes 0.
        Return Ret - If(This > Value.AddYears(Ret), -1, 0)
    End Function

    ''' <summary>
    '''   Returns the difference of This - Value in months
    ''' </summary>
    ''' <param name="This">date object to use for the starting date</param>
    ''' <param name="Value">date object to use to find the difference of months</param>
    ''' <returns>A difference of This - Value in months (no decimals and no rounding). </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DifferenceInMonths(This As Date, Value As Date) As Integer
        ' This counts months as year*12 + month, so from 31 January to 1 March it gives 2.
        Dim Ret As Integer = ((This.Year * 12) + This.Month) - ((Value.Year * 12) + Value.Month)

        ' The count is reduced when Value plus Ret months passes This. 31 January plus 2 months is
        ' 31 March, after 1 March, so the result is 1. AddMonths clamps to the month's last day,
        ' so 31 January to the last day of February counts as 1.
        If This > Value Then Return Ret - If(Value.AddMonths(Ret) > This, 1, 0)
        Return Ret - If(This > Value.AddMonths(Ret), -1, 0)
    End Function

    ''' <summary>
    ''' Returns the difference of This - Value in Weeks
    ''' </summary>
    ''' <param name="This">this date object to use for starting date</param>
    ''' <param name="Value">ending date object for difference of weeks</param>
    ''' <returns>returns an integer of weeks between two objects</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function DifferenceInWeeks(This As Date, Value As Date) As Integer
        '    '  Returns the difference of This - Value in Weeks

        Return This.Subtract(Value).Days \ 7
    End Function

    ''' <summary>
    ''' returns the total days (not -just integral days) between This and Value
    ''' </summary>
    ''' <param name="This">the timeSpan object to extract days from</param>
    ''' <returns>(timeSpan.Days)</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TotalIntegralDays(This As TimeSpan) As Integer
        'Returns the total days (not just integral days) between This And Value
        Return This.Days
    End Function

    ''' <summary>
    ''' Returns the total hours (not -just integral hours) between This and Value 
    ''' </summary>
    ''' <param name="This">the timeSpan object to extract hours from</param>
    ''' <returns>(((Value.Days * 24) + Value.Hours)</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TotalIntegralHours(This As TimeSpan) As Long
        'Returns the total hours (not just integral hours) between This And Value 
        Return (This.Days * 24) + This.Hours
    End Function

    ''' <summary>
    ''' Returns the total minutes (not -just integral minutes) between This and Value
    ''' </summary>
    ''' <param name="This">the timeSpan object to extract minutes from</param>
    ''' <returns>(((value.days * 24 + value.hours)*60)+value.minutes)</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function TotalIntegralMinutes(This As TimeSpan) As Long
        'Returns the total Minutes (not just integral Minutes) between This And Value
        Return (((This.Days * 24) + This.Hours) * 60) + This.Minutes
    End Function

#End Region

#Region "Regex Calls"

    ''' <summary>
    ''' converts a value string into a token.
    ''' </summary>
    ''' <param name="RegEx">regular expression to convert value into tokens</param>
    ''' <param name="Value">string value to convert</param>
    ''' <returns>the value of the string in a string of tokens</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Lex(RegEx As Regex, Value As String) As List(Of Match)
        Dim Ret As New List(Of Match)

        Dim Pos As Integer = Nothing
        ' Every match must start exactly at Pos, so the pattern has to account for every
        ' character, whitespace included. Any gap throws with a 1-based position. Empty or Nothing
        ' input returns an empty list.
        Do Until Pos >= Len(Value)
            Dim M As Match = RegEx.Match(Value, Pos)
            If (M Is Nothing OrElse Not M.Success) OrElse Not M.Index = Pos Then Throw New Exception("Unknown character at position " & (Pos + 1).ToString)
            ' Tokens whose first character has a code of 32 or less (space, tab, line breaks,
            ' control characters) are consumed but not returned. With a pattern such as
            ' "\d+|[+]|\s+", "12 + 3" gives "12", "+" and "3".
            If AscW(Left(M.Value, 1)) > 32 Then Ret.Add(M)

            Pos = Pos + M.Length
        Loop

        Return Ret

    End Function

    ''' <summary>
    ''' Converts a collection of Matches as strings into a string array
    ''' </summary>
    ''' <param name="Tokens">tokens extracted from regexp</param>
    ''' <returns>An array of Match.Value string of the elements left from the expression.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToStringArray(Tokens As List(Of Match)) As String()
        ' Each match becomes its Value text, in the same order.
        Return Tokens.ToArray().Map(Function(X) X.Value)
    End Function

#End Region

#Region "Collection Summarization Calls"

    ''' <summary>
    ''' translates this list of ranges into character ranges
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="SortedList">enumeator to a list sorted in order of the statement this list complies with</param>
    ''' <param name="Increment">a function to determine delta = 1</param>
    ''' <param name="ToString">an optional parameter to an object ToString functiuon</param>
    ''' <returns>x.y.z type string from this list</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SummarizeRanges(Of T)(SortedList As IEnumerable(Of T), Increment As Func(Of T, T), Optional ToString As Func(Of T, String) = Nothing) As String
        Dim Ret As New StringBuilder
        Dim Enu As IEnumerator(Of T) = SortedList.GetEnumerator

        If Not Enu.MoveNext Then Return ""

        Dim FirstItem As T = Enu.Current
        Dim LastItem As T = FirstItem
        ' The ToString parameter hides Object.ToString here. When it is Nothing, each item's own
        ' ToString is used.
        Dim Append As Action(Of T) = Sub(X) Ret.Append(If(ToString Is Nothing, X.ToString, ToString(X)))
        Dim Summary As System.Action = Sub()
                                           If Ret.Length > 0 Then Ret.Append(", ")
                                           Append(FirstItem)
                                           If Not FirstItem.Equals(LastItem) Then
                                               Ret.Append("-")
                                               Append(LastItem)
                                           End If
                                       End Sub
        Do While Enu.MoveNext
            ' A run continues only while Increment of the last item equals the next item, so the
            ' input must be sorted. [1,2,3,5,7,8] gives "1-3, 5, 7-8". A duplicate breaks a run:
            ' [1,1,2] gives "1, 1-2".
            If Not Increment(LastItem).Equals(Enu.Current) Then
                Summary()
                FirstItem = Enu.Current
            End If

            LastItem = Enu.Current
        Loop

        ' The last pending run is written out after the loop. An empty sequence returned "" above.
        Summary()
        Return Ret.ToString()
    End Function

    ''' <summary>
    ''' translates this list of numbers into a range of non consecutive values, ie: 1,2,3-5,10-12,16-20,22
    ''' </summary>
    ''' <param name="SortedList">enumeator to a list sorted in order of the statement this list complies with</param>
    ''' <returns>x.y.z type string from this list</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function SummarizeRanges(SortedList As IEnumerable(Of Integer)) As String
        ' Integers are consecutive when they differ by 1, so {1,2,3,5} gives "1-3, 5".
        Return SortedList.SummarizeRanges(Function(X) X + 1)
    End Function

    ''' <summary>
    ''' returns the unique values of one column ("ColumnName") from This DataView object 
    ''' </summary>
    ''' <typeparam name="T">A cast of a datarow value into a vlue</typeparam>
    ''' <param name="View">A datarow view</param>
    ''' <param name="ColumnName">a column name to evaluate for unique values</param>
    ''' <returns>List of unique values for cName in view.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UniqueValues(Of T)(View As DataView, ColumnName As String) As List(Of T)
        'returns the unique values of one column ("ColumnName") from This DataView object 
        Dim Ret As New List(Of T)

        If View Is Nothing Then Return Ret

        ' Values come out in order of first appearance with DBNull skipped. A value that cannot be
        ' cast to T raises InvalidCastException.
        For Each DRV As DataRowView In View
            Dim R As DataRow = DRV.Row
            If Not IsDBNull(R.Value(ColumnName)) AndAlso Not Ret.Contains(R.Value(ColumnName)) Then Ret.Add(R.Value(ColumnName))
        Next

        Return Ret

    End Function

    ''' <summary>
    ''' Returns a list of unique values for the column name from the Datatable This
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Table">Datatable to check unique values from </param>
    ''' <param name="ColumnName">the column name to evaluate for unique values</param>
    ''' <returns>list of values (of <c>Type</c> T) from <paramref name="Table" /></returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UniqueValues(Of T)(Table As DataTable, ColumnName As String) As List(Of T)
        'Returns a list of unique values for the column name from the Datatable This
        Dim Ret As New List(Of T)

        If Table Is Nothing Then Return Ret

        ' The rules are the same as for the view: DBNull is skipped, first appearance is kept, and
        ' a Nothing table gives an empty list.
        For Each DR As DataRow In Table.Rows
            If Not IsDBNull(DR.Value(ColumnName)) AndAlso Not Ret.Contains(DR.Value(ColumnName)) Then Ret.Add(DR.Value(ColumnName))
        Next

        Return Ret

    End Function

    ''' <summary>
    ''' given an array of row views for a data table it returns unique values for
    ''' those rows
    ''' </summary>
    ''' <typeparam name="T">Type of the value to be returned</typeparam>
    ''' <param name="RowViews">rows to evaluate for unique values</param>
    ''' <param name="ColumnName">column of values to find the unique values of</param>
    ''' <returns>list of unique values in the supplied column in this array.</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UniqueValues(Of T)(RowViews As DataRowView(), ColumnName As String) As List(Of T)
        Dim Ret As New List(Of T)

        If RowViews Is Nothing Then Return Ret

        For Each DRV In RowViews
            If Not IsDBNull(DRV(ColumnName)) AndAlso Not Ret.Contains(DRV(ColumnName)) Then Ret.Add(DRV(ColumnName))
        Next
        Return Ret
    End Function

    ''' <summary>
    ''' returns the unique value of one column ("ColumnName") from This DataView object 
    ''' </summary>
    ''' <param name="Table">table to determine the one unique column value (from columnname). </param>
    ''' <param name="ColumnName">the column name to evaluate for unique values</param>
    ''' <returns>one unique value for cName in view </returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function UniqueValue(Table As DataTable, ColumnName As String) As Object
        'returns the unique value of one column ("ColumnName") from This DataView object 

        If Table Is Nothing Then Return DBNull.Value
        If Table.Rows.Count = 0 Then Return DBNull.Value

        ' The first row's value becomes the reference, and any row that differs makes the result
        ' DBNull. If every row holds DBNull, the result is also DBNull.
        Dim Ret As Object = Value(Table.Rows.Item(0), ColumnName)

        For Each DR As DataRow In Table.Rows
            ' Object.Equals also compares types, so an Integer 1 and a Long 1 count as different.
            If Not Value(DR, ColumnName).Equals(Ret) Then Return DBNull.Value
        Next

        Return Ret

    End Function

    ''' <summary>
    ''' Adds value to list "This" if and only if it is Not already in the list
    ''' </summary>
    ''' <typeparam name="T">tye of object in list</typeparam>
    ''' <param name="This">list to add the value to</param>
    ''' <param name="Value">The value to append to the list If contains returns false</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub AddIfUnique(Of T)(This As List(Of T), Value As T)
        'Adds value to list "This" if and only if it is Not already in the list
        If Not This.Contains(Value) Then This.Add(Value)
    End Sub

    ''' <summary>
    ''' Normalizes a decimal value (To account For translation To string/display) format 
    ''' </summary>
    ''' <param name="Value">decimal value to normalize for string conversion</param>
    ''' <returns>normalized decimal value</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function Normalize(Value As Decimal) As Decimal
        'Normalizes a decimal value (To account For translation To string/display) format 
        Return CDec(Value.ToString())
    End Function

    ''' <summary>
    ''' rebuilds an empty table using a dataadapter and attempts to house the data in that
    ''' dataadapter into it.
    ''' </summary>
    ''' <param name="DataAdapter">Table adapter to use to rebuild this table and copy the data into this table</param>
    ''' <param name="Table">the new table built from the dataadapter with all of it's empty fields and row data</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub SafeUpdate(DataAdapter As SqlDataAdapter, Table As DataTable)
        'SafeUpdate - safely updates the contents of This table by explicit setting of parameters
        'instead of relying on automatic setting of parameters (which doesn't work with serialization.)
        If Table Is Nothing Then Return

        For Each DR As DataRow In Table.Rows
            'NOTE: USES ONLY ORIGINAL VALUES OF ROWS BEING DELETED SO OTHERWISE SOME HANDLING WILL HAVE TO BE PERFORMED IN THE DELETE TRIGGER
            Dim Cmd As SqlCommand = Nothing

            ' Only Added, Deleted and Modified rows get a command. Unchanged rows are skipped. A
            ' row whose adapter command is Nothing is also skipped by the check below.
            Select Case DR.RowState
                Case DataRowState.Added
                    Cmd = DataAdapter.InsertCommand
                Case DataRowState.Deleted
                    Cmd = DataAdapter.DeleteCommand
                Case DataRowState.Modified
                    Cmd = DataAdapter.UpdateCommand
            End Select

            If Cmd Is Nothing Then Continue For

            For Each P As SqlParameter In Cmd.Parameters
                ' Only Input and InputOutput parameters are filled from the row. Output values are
                ' not copied back into the row.
                If P.Direction = ParameterDirection.Input OrElse P.Direction = ParameterDirection.InputOutput Then
                    If P.SourceColumn <> "" AndAlso Table.Columns.Contains(P.SourceColumn) Then
                        ' SourceVersion decides which version is read. A Deleted row has only its
                        ' Original version, so delete command parameters need SourceVersion
                        ' Original; reading Current there throws. Parameters without a
                        ' SourceColumn, or naming a column the table lacks, keep whatever value
                        ' they already had.
                        P.Value = DR(P.SourceColumn, P.SourceVersion)
                    End If
                End If
            Next

            ' Rows run one at a time on the command's own connection, which must already be open.
            ' If one fails, the rows before it have run but no changes are accepted.
            Cmd.ExecuteNonQuery()
        Next

        ' AcceptChanges runs only when the adapter asks for it. It removes Deleted rows and marks
        ' Added and Modified rows Unchanged.
        If DataAdapter.AcceptChangesDuringUpdate Then Table.AcceptChanges()
        '    Contained commands should set acceptchanges to true or false 
    End Sub

#End Region

#End Region

End Module
End Namespace
