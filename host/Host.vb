' Host example: it stands in for the desktop executable that hosts the program through COM, and
' does the host's part and no more. It creates ComInterop by its ProgId, makes the configuration
' (acct.ini) from the settings in Host.exe.config, opens the Application with the licence
' allocation a desktop host asks for, logs a user on, and shows the screen named on its command
' line in a window (with its User, Session and Company set) or runs the job named there: a ComInterop
' method that takes the session, or a class of the program the host makes itself (such as the EDI
' mailbox run, EDI.EDIShared, that the desktop program's EDI manager makes), given the user in turn.
' usage: Host.exe <screen class or ProgId | class | ComInterop job> [LogonID] [Password] [Member[=value;value] ...]
' The arguments after the password are the host's calls on the shown screen or made class, in turn: a method
' (parameters of the user's or session's type get the logged-on ones) or a property to set (to
' text, or to what the ComInterop factory named first makes of the values that follow). While a
' screen's window is open, each line of standard input is one more such call (a save after editing).
Imports System.Configuration

Public Module Host

    Public Sub Main(ByVal Args As String())
        Dim Settings = ConfigurationManager.AppSettings
        Dim Folder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Settings("Folder"))
        Dim LogonID As String = If(Args.Length > 1, Args(1), Settings("LogonID"))
        Dim Password As String = If(Args.Length > 2, Args(2), Settings("Password"))
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllLines(IO.Path.Combine(Folder, "acct.ini"), {
            "[Datasources]", "Acctivate=SQL Server",
            "[Datasource Acctivate]", "Server=" & Settings("Server"), "UserID=" & Settings("DatabaseUserID"),
            "Password=" & Settings("DatabasePassword"), "Prefix=" & Settings("Prefix"),
            "[QB Company]", Settings("CompanyID") & "=" & Settings("CompanyID"),
            "[Company " & Settings("CompanyID") & "]", "Datasource=Acctivate", "Database=" & Settings("CompanyDatabase")})

        Dim Interop As Object = CreateProgIdObject("ACCTivateApp.ACCTivate.ComInterop")
        Dim Config As Object = Interop.NewApplicationConfiguration3("Acctivate", "1.0", Folder)
        ' ALLOCATION (0): the licence allocation a desktop host asks for.
        Dim App As Object = Interop.NewApplication2(Config, 0)
        Dim License As Object = App.License()
        Console.WriteLine("Licence mode: " & If(License.Expired, "expired ", "") & If(License.Trial, "trial", "licensed"))
        Dim User As Object = App.OpenUser(Settings("CompanyID"), LogonID, Password, Environment.MachineName, True)
        Dim Session As Object = User.OpenSession()
        Console.WriteLine("Logged on: " & LogonID & " to " & Settings("CompanyID"))

        Dim Screen As Object = Nothing
        If Args.Length > 0 Then Screen = CreateProgIdObject(Args(0), False)
        If Screen IsNot Nothing Then
            For Each Name In {"User", "Session", "Company"}
                Dim Prop = Screen.GetType().GetProperty(Name)
                If Prop IsNot Nothing AndAlso Prop.CanWrite Then Prop.SetValue(Screen, If(Name = "User", User, If(Name = "Session", Session, Session.Company)))
            Next
        End If
        If TypeOf Screen Is Control Then
            Dim Control As Control = Screen
            Dim Window As New Form With {.Text = Args(0) & " - " & LogonID, .Width = 1024, .Height = 700}
            Control.Dock = DockStyle.Fill
            Window.Controls.Add(Control)
            AddHandler Window.Shown, Sub()
                                         CallMembers(Control, Args.Skip(3), Interop, User, Session)
                                         ' later calls (such as a save after editing), one a line of standard input, on the window's thread
                                         Dim Reader As New Threading.Thread(Sub()
                                                                                Dim Line = Console.ReadLine()
                                                                                While Line IsNot Nothing
                                                                                    Window.Invoke(New MethodInvoker(Sub() CallMembers(Control, {Line}, Interop, User, Session)))
                                                                                    Line = Console.ReadLine()
                                                                                End While
                                                                            End Sub) With {.IsBackground = True}
                                         Reader.Start()
                                     End Sub
            Windows.Forms.Application.Run(Window)
        ElseIf Screen IsNot Nothing Then
            CallMembers(Screen, Args.Skip(3), Interop, User, Session)
        ElseIf Args.Length > 0 Then
            Console.WriteLine(Args(0) & ": " & Text(CallByName(Interop, Args(0), CallType.Method, Session)))
        End If
        Session.Dispose()
        User.Close()
        App.Close()
    End Sub

    Private Sub CallMembers(ByVal Screen As Object, ByVal Calls As IEnumerable(Of String), ByVal Interop As Object, ByVal User As Object, ByVal Session As Object)
        For Each C In Calls
            Dim Name = C.Split("="c)(0)
            Dim Values = If(C.Contains("="), C.Substring(Name.Length + 1).Split(";"c), New String() {})
            Dim Prop = Screen.GetType().GetProperty(Name)
            If Prop IsNot Nothing AndAlso Prop.CanWrite Then
                ' a property's value is text, or what the ComInterop factory named there makes
                Prop.SetValue(Screen, If(Interop.GetType().GetMethod(Values(0)) IsNot Nothing, CallMember(Interop, Values(0), Values.Skip(1).ToArray(), User, Session),
                    ComponentModel.TypeDescriptor.GetConverter(Prop.PropertyType).ConvertFromInvariantString(Values(0))))
            Else
                Console.WriteLine(Name & ": " & Text(CallMember(Screen, Name, Values, User, Session)))
            End If
        Next
    End Sub

    Private Function CallMember(ByVal Target As Object, ByVal Name As String, ByVal Values As String(), ByVal User As Object, ByVal Session As Object) As Object
        Dim Given = Function(P As Reflection.ParameterInfo) P.ParameterType.IsInstanceOfType(User) OrElse P.ParameterType.IsInstanceOfType(Session)
        Dim Method = Target.GetType().GetMethods().FirstOrDefault(Function(M) M.Name = Name AndAlso M.GetParameters().Count(Function(P) Not Given(P)) >= Values.Length AndAlso M.GetParameters().Count(Function(P) Not Given(P) AndAlso Not P.IsOptional) <= Values.Length)
        Dim Params = Method.GetParameters()
        Dim Arguments(Params.Length - 1) As Object
        Dim I As Integer = 0
        For J As Integer = 0 To Params.Length - 1
            If Given(Params(J)) Then
                Arguments(J) = If(Params(J).ParameterType.IsInstanceOfType(User), User, Session)
            ElseIf I < Values.Length Then
                ' an empty value passes no object
                If Values(I) <> "" OrElse Params(J).ParameterType Is GetType(String) Then Arguments(J) = ComponentModel.TypeDescriptor.GetConverter(Params(J).ParameterType).ConvertFromInvariantString(Values(I))
                I += 1
            ElseIf Params(J).IsOptional Then
                Arguments(J) = Params(J).DefaultValue
            End If
        Next
        Return Method.Invoke(Target, Arguments)
    End Function

    ' A result as text: a list an item a line, an item by its public fields and properties (an object
    ' among them that has no text of its own likewise, one level down). A line break within a value is
    ' shown as a space, so that an item stays on its one line.
    Private Function Text(ByVal Value As Object, Optional ByVal Level As Integer = 0) As String
        If TypeOf Value Is Collections.IEnumerable AndAlso Not TypeOf Value Is String Then Return String.Concat(CType(Value, Collections.IEnumerable).Cast(Of Object)().Select(Function(Item) vbLf & "  " & Text(Item, Level + 1)))
        If Value Is Nothing OrElse Level = 0 OrElse Level > 2 OrElse Value.GetType().GetMethod("ToString", Type.EmptyTypes).DeclaringType IsNot GetType(Object) Then Return String.Join(" ", Convert.ToString(Value).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)).Trim()
        Dim Members = Value.GetType().GetFields().Select(Function(F) F.Name & "=" & Text(F.GetValue(Value), Level + 1)).Concat(
            Value.GetType().GetProperties().Where(Function(P) P.GetIndexParameters().Length = 0).Select(Function(P) P.Name & "=" & Text(P.GetValue(Value), Level + 1)))
        Return If(Level > 1, "{", "") & String.Join(", ", Members) & If(Level > 1, "}", "")
    End Function

    ''' <summary>
    ''' CreateObject by ProgId: there is no COM registry under Mono, so the class is looked up in the
    ''' loaded assemblies by its ProgId attribute, its full name or its name.
    ''' </summary>
    Public Function CreateProgIdObject(ByVal ProgId As String, Optional ByVal Required As Boolean = True) As Object
        Try
            Return CreateObject(ProgId)
        Catch ex As Exception
        End Try
        Reflection.Assembly.Load("ACCTivateApp")
        Reflection.Assembly.Load("ValnoTix")
        For Each Asm In AppDomain.CurrentDomain.GetAssemblies()
            Dim Types As Type()
            Try
                Types = Asm.GetTypes()
            Catch ex As Reflection.ReflectionTypeLoadException
                Types = ex.Types.Where(Function(T) T IsNot Nothing).ToArray()
            End Try
            For Each T In Types
                Dim Attr = CType(Attribute.GetCustomAttribute(T, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                If (Attr IsNot Nothing AndAlso String.Equals(Attr.Value, ProgId, StringComparison.OrdinalIgnoreCase)) OrElse
                   String.Equals(T.FullName, ProgId, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(T.Name, ProgId, StringComparison.OrdinalIgnoreCase) Then
                    If T.IsClass AndAlso Not T.IsAbstract AndAlso T.GetConstructor(Type.EmptyTypes) IsNot Nothing Then Return Activator.CreateInstance(T)
                End If
            Next
        Next
        If Required Then Throw New TypeLoadException("No class with ProgId " & ProgId)
        Return Nothing
    End Function

End Module
