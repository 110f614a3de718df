' A COM-visible user control for testing XPath against XML: each edit builds a small XSLT
' stylesheet around the typed expressions, runs it over the typed XML and lists the results in a
' grid. Two tabs share one pipeline. The Tables tab copies the nodes that its select expression
' returns from the document root, and the Values tab gives the string value of its select
' expression for each node that its match pattern matches. Every TextChanged, tab switch and file
' load calls Go, which sends the work to GoTables or GoValues, and both of those bind the
' DataTable from GoGeneric to a grid. The rest of the class adapts events, colours and focus
' handling so the control behaves the same when hosted on VB6 forms.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate
<ComClass(XpathScratchpad.ClassId, XpathScratchpad.InterfaceId, XpathScratchpad.EventsId)>
<ComVisible(True)>
Public Class XpathScratchpad
    Inherits UserControlAcct

#Region " COM Registration "
    ''' <summary>
    ''' These identifiers are handed to the ComClass attribute on the class. They fix the COM class,
    ''' interface and event-interface identities, so changing them breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "6C7AC322-9F70-486F-8AC5-5B3052F33EF1"
    Public Const InterfaceId As String = "93519382-943F-4871-991B-3830C625F62C"
    Public Const EventsId As String = "3105726F-4AD2-424E-8D71-27C08CA10B0C"

    ''' <summary>
    ''' Registration tools call this when the assembly is registered for COM, and the work is handed
    ''' to ComRegistration.RegisterControl.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <ComRegisterFunction()>
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    ''' <summary>
    ''' Called when the assembly is unregistered, to undo what Register did.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <ComUnregisterFunction()>
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    ''' <summary>
    ''' These argument-less events shadow the .NET ones so that COM hosts see VB6-style Click and
    ''' DblClick events.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

#Region " ActiveX Interop Helpers "
    'IMPORTANT NOTE ABOUT INTEROP ISSUES:
    'For this user control to be compatible with old Visual Basic 6.0 forms, we have to 
    'do some funky stuff to make things consistent between VB6.0 and .NET. For instance
    '.NET treats Enabled and Visible as two distinct states, but Visual Basic 6.0 does not
    ' --- when VB6.0 sees that a control is Disabled it automatically makes it Invisible as
    ' well. If you don't do the following interop code to make .NET work like VB6, then when 
    'you use this control on a old VB6.0 form, your control will suddenly become visible when
    'you enable it ... which is wrong.  
    'Long story short: treat this area as a big scary mine field.  

    'This handler needed for Intellisense to pop-up events in other languages
    Private Sub InteropUserControl_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    'This handler needed for Intellisense to pop-up events in other languages
    Private Sub InteropUserControl_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    'We need to redefine the Visible, Enabled, foreColor, BackColor and BackgroundImage properties so that they are VB6/interop/COM consistent with .NET equivalents.
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get

        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get

        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' COM hosts exchange colours as OLE colour integers, so this converts between the integer and
    ''' ForeColor in both directions.
    ''' </summary>
    Public Shadows Property ForegroundColor As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get

        Set(value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Same OLE integer conversion as ForegroundColor, applied to BackColor.
    ''' </summary>
    Public Shadows Property BackgroundColor As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get

        Set(value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Always reads Nothing. Setting a non-null image shows a message, and the base image is
    ''' cleared either way.
    ''' </summary>
    Public Overrides Property BackgroundImage As Image
        Get
            Return Nothing
        End Get

        Set(value As Image)
            If Not (value Is Nothing) Then MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing

        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ' Certain ActiveX Controls like the XcRichText control can sometimes obtain focus from .NET without validation events firing
    ' We'll re-raise whatever .NET forgot to for the benefit of our ClientEvents 
    Private Sub UserControl_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

#End Region


    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Try


            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            TablesResultGridView.AutoGenerateColumns = False
            ' AutoGenerateColumns is off, so this single column is the only one shown. Its
            ' DataPropertyName "Result" matches the one column of the DataTable that GoGeneric
            ' returns.
            Dim TextBoxColumn As DataGridViewColumn = New DataGridViewTextBoxColumn()
            With TextBoxColumn
                .HeaderText = "Records"
                .Name = "Result"
                .DataPropertyName = "Result"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            TablesResultGridView.Columns.Add(TextBoxColumn)
            TablesResultGridView.RowHeadersVisible = False

            ' The Values grid is set up the same way and binds to the same "Result" column.
            ValuesResultGridView.AutoGenerateColumns = False
            TextBoxColumn = New DataGridViewTextBoxColumn()
            With TextBoxColumn
                .HeaderText = "Records"
                .Name = "Result"
                .DataPropertyName = "Result"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            ValuesResultGridView.Columns.Add(TextBoxColumn)
            ValuesResultGridView.RowHeadersVisible = False

            ' Fills the grid of the selected tab once at construction, before the user types
            ' anything.
            Go()

            CreateXPathCustomFunctionReference()

            OnCreateControl()


        Catch ex As Exception
            ' The failure is logged and then rethrown, so the host still sees construction fail.
            ErrorLog.MsgLog("XpathScratchpad.New", ex, "")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Builds the help text listing the extension functions available under prefix "a".
    ''' DeclaredOnly keeps inherited Object methods out of the list. For example, a method
    ''' Join(ParamArray parts As String()) As String becomes "a:Join(String...) as String", and
    ''' Pad(s As String) As String becomes "a:Pad(s as String) as String". A DescriptionAttribute
    ''' adds its text on the next line, and a blank line separates entries.
    ''' </summary>
    Private Sub CreateXPathCustomFunctionReference()
        Dim Builder = New StringBuilder()
        For Each mi As MethodInfo In GetType(CustomXPathFunctions).GetMethods(BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public)
            Builder.Append("a:")
            Builder.Append(mi.Name)
            Builder.Append("(")
            Dim Params As ParameterInfo() = mi.GetParameters()
            If Params.Length > 0 Then
                For i = 0 To Params.Length - 1
                    Dim pi = Params(i)
                    ' A ParamArray parameter is shown by its element type followed by "..." rather
                    ' than by its name and array type.
                    If Attribute.IsDefined(pi, GetType(ParamArrayAttribute)) Then
                        Builder.Append(pi.ParameterType.GetElementType().Name)
                        Builder.Append("...")
                    Else
                        Builder.Append(pi.Name)
                        Builder.Append(" as ")
                        Builder.Append(pi.ParameterType.Name)
                    End If
                    If i <> Params.Length - 1 Then
                        Builder.Append(", ")
                    End If
                Next
            End If
            Builder.Append(") as ")
            Builder.Append(mi.ReturnType.Name)
            Dim attr = DirectCast(Attribute.GetCustomAttribute(mi, GetType(DescriptionAttribute)), DescriptionAttribute)
            If attr IsNot Nothing Then
                Builder.AppendLine()
                Builder.Append(attr.Description)
            End If
            Builder.AppendLine()
            Builder.AppendLine()
        Next
        ReferenceText.Text = Builder.ToString
    End Sub


#Region "Custom Paint window procedure"
    <System.Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Protected Overrides Sub WndProc(ByRef m As Message)
        'WM_SETFOCUS = 7, WM_PARENTNOTIFY = 528, WM_LBUTTONDOWN = 513, WM_RBUTTONDOWN = 516, WM_DESTROY = 2
        If m.Msg = 7 Then
            OnEnter(New EventArgs())
        ElseIf m.Msg = 528 Then
            'Mouse clicks for certain ActiveX controls like the XcRichText sometimes swallow focus 
            'and activation and don't notify .NET; we'll detect the focus change via messages
            'from the control and raise whatever events .NET should have raised and forgot to raise.
            If (m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516) _
                AndAlso Me.ContainsFocus = False Then
                OnEnter(New EventArgs())
            End If
        ElseIf m.Msg = 2 Then
            'If we shutdown, run GC collection from here to clean up running COM components as soon as the Acct is closed
            If Me.IsDisposed = False AndAlso Me.Disposing = False Then
                Me.Dispose()
                GC.Collect()
            End If
        End If
        ' Every message, including those handled above, still goes to the base procedure.
        MyBase.WndProc(m)
    End Sub
#End Region

    ''' <summary>
    ''' Each child control added to this control is passed with ValidationHandler to
    ''' ActiveXControlHelpers.WireUpHandlers, which serves the focus and validation passthrough
    ''' below.
    ''' </summary>
    Private Sub InteropUserControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    'Handlers for events that need to be super-charged for Interop to pick up the events
    Friend Sub ValidationHandler(sender As Object, e As EventArgs)
        'Pass Through our validation event fires down to the ActiveX control for interop userControls
        If (Me.ContainsFocus = True) Then Exit Sub
        OnLeave(e)
        If (Me.CausesValidation = True) Then
            Dim myArgs As New CancelEventArgs()
            OnValidating(myArgs)
            ' If validation is cancelled and a child was active, focus is pushed back to it. If
            ' validation is cancelled but no child is active, the else branch still raises
            ' Validated.
            If myArgs.Cancel = True AndAlso (Me.ActiveControl IsNot Nothing) Then
                Me.ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the tab captioned "Values" uses the match/select pipeline. Any other selected tab runs
    ''' the Tables query.
    ''' </summary>
    Private Sub Go()
        If Tabs.SelectedTab.Text = "Values" Then
            GoValues()
        Else
            GoTables()
        End If
    End Sub

    Private Sub GoTables()
        ' The match is fixed at "/", so the template fires once for the document root. Results are
        ' copied nodes rather than strings, and the blank-match message can never appear here.
        TablesResultGridView.DataSource = GoGeneric("/", TablesSelectText.Text, TablesXmlText.Text, False, "", "select")
    End Sub

    ''' <summary>
    ''' Puts each result on a single line, because XPathNavigator.OuterXml indents by default.
    ''' Attribute and namespace nodes return OuterXml directly. Other nodes go through a writer with
    ''' Indent off, and ConformanceLevel.Auto lets a lone element or text node be written without a
    ''' document wrapper.
    ''' </summary>
    Private Function OuterXmlUnindented(Node As XPathNavigator) As String
        If Common.IsIn(Node.NodeType, {XPathNodeType.Attribute, XPathNodeType.Namespace}) Then
            Return Node.OuterXml
        Else
            Dim Builder = New StringWriter(Globalization.CultureInfo.InvariantCulture)
            Dim Settings = New XmlWriterSettings With {.Indent = False, .OmitXmlDeclaration = True, .ConformanceLevel = ConformanceLevel.Auto}
            Dim Writer = XmlWriter.Create(Builder, Settings)
            Try
                Writer.WriteNode(Node, True)
            Finally
                Writer.Close()
            End Try
            Return Builder.ToString
        End If
    End Function

    ''' <summary>
    ''' Writes each child node in turn with the same single-line settings as OuterXmlUnindented. The
    ''' navigator is cloned first so that moving to the children does not move the caller's
    ''' navigator.
    ''' </summary>
    Private Function InnerXmlUnindented(Node As XPathNavigator) As String
        If Common.IsIn(Node.NodeType, {XPathNodeType.Attribute, XPathNodeType.Namespace}) Then
            Return Node.InnerXml
        Else
            Dim Builder = New StringWriter(Globalization.CultureInfo.InvariantCulture)
            Dim Settings = New XmlWriterSettings With {.Indent = False, .OmitXmlDeclaration = True, .ConformanceLevel = ConformanceLevel.Auto}
            Dim Writer = XmlWriter.Create(Builder, Settings)
            Node = Node.Clone
            Try
                If Node.MoveToChild(XPathNodeType.All) Then
                    Do
                        Writer.WriteNode(Node, True)
                    Loop Until Not Node.MoveToNext(XPathNodeType.All)
                End If
            Finally
                Writer.Close()
            End Try
            Return Builder.ToString
        End If
    End Function

    Private Sub GoValues()
        ' Unlike Tables, the user supplies the match pattern and the results are string values
        ' (value-of).
        ValuesResultGridView.DataSource = GoGeneric(ValuesMatchText.Text, ValuesSelectText.Text, ValuesXmlText.Text, True, "match", "select")
    End Sub

    ''' <summary>
    ''' Builds, runs and unpacks a one-template XSLT transform. Errors never escape this function:
    ''' each is turned into a single row of message text. Because it runs on every keystroke,
    ''' half-typed expressions just show their parse error in the grid.
    ''' </summary>
    Private Function GoGeneric(MatchValue As String, SelectValue As String, XmlValue As String, ResultsAreValues As Boolean, MatchParamName As String, SelectParamName As String) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("Result", GetType(String))
        Try
            If MatchValue = "" And XmlValue = "" Then
                MatchValue = "/root"
                XmlValue = "<root />"
            End If
            If MatchValue = "" Then
                DT.Rows.Add("(" & MatchParamName & " statement is blank)")
                Return DT
            ElseIf SelectValue = "" Then
                DT.Rows.Add("(" & SelectParamName & " is blank)")
                Return DT
            ElseIf XmlValue = "" Then
                DT.Rows.Add("(xml is blank)")
                Return DT
            Else
                ' The template for the match pattern wraps each result in an a:match element,
                ' using copy-of for tables and value-of for values. The empty text() template
                ' stops the built-in templates from copying stray text from unmatched parts of the
                ' document into the output, so output is empty when nothing matches. The
                ' expressions pass through Common.EscapeHTML because they are spliced into
                ' double-quoted attribute values.
                Dim XsltToApply As String = "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"" xmlns:a=""http://www.inventory.example/xmlschema/"">" _
                 & "<xsl:output encoding=""UTF-8"" omit-xml-declaration=""yes"" />" _
                 & "<xsl:template match=""" & Common.EscapeHTML(MatchValue, False) & """>" _
                 & "<a:match><xsl:" & IIf(ResultsAreValues, "value", "copy") & "-of select=""" & Common.EscapeHTML(SelectValue, False) & """ />" _
                 & "</a:match>" _
                 & "</xsl:template>" _
                 & "<xsl:template match=""text()"" />" _
                 & "</xsl:stylesheet>"
                Dim TransformResult As String
                Using XslReader = New StringReader(XsltToApply)
                    Using XslParser = XmlReader.Create(XslReader)
                        Dim Utf8NoBom As UTF8Encoding = New UTF8Encoding(False)
                        Dim TheXslt As New XslCompiledTransform()
                        ' The two XsltSettings flags enable the document() function and embedded
                        ' script in the generated stylesheet.
                        Dim TheXsltSettings As XsltSettings = New XsltSettings(True, True)

                        TheXslt.Load(XslParser, TheXsltSettings, Nothing)
                        Dim ArgList As New XsltArgumentList
                        ' Binds an instance of CustomXPathFunctions to the same namespace URI as
                        ' prefix "a" in the stylesheet, so calls such as a:Name(...) in the user's
                        ' expressions reach its public methods.
                        ArgList.AddExtensionObject("http://www.inventory.example/xmlschema/", New CustomXPathFunctions)

                        Using ms As MemoryStream = New MemoryStream()
                            Using xmlRdr As StringReader = New StringReader(XmlValue)
                                Using Reader As XmlReader = XmlReader.Create(xmlRdr)
                                    ' The encoder writes no byte-order mark, so the decoded string
                                    ' does not start with a BOM character that would upset the
                                    ' later parse.
                                    Using Writer As XmlWriter = New XmlTextWriter(ms, Utf8NoBom)
                                        TheXslt.Transform(Reader, ArgList, Writer)
                                    End Using
                                    ' The bytes are read after the writer's Using block ends, so
                                    ' all output has been flushed. MemoryStream.ToArray still
                                    ' works after the writer closes the stream.
                                    TransformResult = Utf8NoBom.GetString(ms.ToArray())
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
                If TransformResult <> "" Then
                    Dim Parser = New XPathParser(TransformResult)
                    Parser.Namespaces.AddNamespace("a", "http://www.inventory.example/xmlschema/")
                    ' Each a:match element is one firing of the template. For example, Tables
                    ' select "//item" over "<r><item>1</item><item>2</item></r>" gives one a:match
                    ' holding both copies, and these become two rows, "<item>1</item>" and
                    ' "<item>2</item>".
                    Dim nlResult As XPathNodeIterator = Parser.Nav.Select("/a:match", Parser.Namespaces)
                    Do While nlResult.MoveNext
                        If ResultsAreValues Then
                            ' In values mode each match gives one row holding its text. Under XSLT
                            ' 1.0, value-of over a node-set takes only the first node, so select
                            ' "item" on that example gives "1".
                            DT.Rows.Add(nlResult.Current.Value)
                        Else
                            ' Only element children become rows. Text or attributes that copy-of
                            ' writes directly inside a:match are not listed.
                            Dim children As XPathNodeIterator = nlResult.Current.SelectChildren(XPathNodeType.Element)
                            Do While children.MoveNext
                                DT.Rows.Add(OuterXmlUnindented(children.Current))
                            Loop
                        End If
                    Loop
                Else
                    DT.Rows.Add("(no match found)")
                End If
            End If

        Catch ex As XsltException
            ' The XSLT compiler often wraps the XPath parse error, so the inner message is shown
            ' when there is one, as it is usually the more specific.
            If ex.InnerException IsNot Nothing Then
                DT.Rows.Add(ex.InnerException.Message)
            Else
                DT.Rows.Add(ex.Message)
            End If
        Catch ex As Exception
            DT.Rows.Add(ex.Message)
        End Try

        Return DT
    End Function

    ''' <summary>
    ''' Parses the text with ConformanceLevel.Fragment, so input with several top-level elements or
    ''' bare text is still accepted into the XPathDocument.
    ''' </summary>
    Private Shared Function NewXPathDocument(ByVal XmlValue As String) As XPathDocument
        Dim Settings As XmlReaderSettings = New XmlReaderSettings()
        Settings.ConformanceLevel = ConformanceLevel.Fragment
        Dim XmlRead As XmlReader = XmlReader.Create(New StringReader(XmlValue), Settings)

        Dim XPathDoc As New XPathDocument(XmlRead)
        Dim Nav = XPathDoc.CreateNavigator
        Dim Nodes = Nav.SelectChildren(XPathNodeType.All)
        Dim Children = Nav.SelectChildren(XPathNodeType.Element)
        Return XPathDoc
    End Function

    Private Sub ValuesMatchText_TextChanged(sender As Object, e As EventArgs) Handles ValuesMatchText.TextChanged
        Go()
    End Sub

    Private Sub ValuesSelectText_TextChanged(sender As Object, e As EventArgs) Handles ValuesSelectText.TextChanged
        Go()
    End Sub

    Private Sub ValuesXmlText_TextChanged(sender As Object, e As EventArgs) Handles ValuesXmlText.TextChanged
        Go()
    End Sub

    Private Sub TablesLoadButton_Click(sender As Object, e As EventArgs) Handles TablesLoadButton.Click
        ' The filter puts "*.xml" first and FilterIndex selects it. Any other file type can still
        ' be chosen through "All Files".
        Dim fileDialog As New OpenFileDialog
        fileDialog.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        fileDialog.FilterIndex = 1
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim XmlText As String
            Using XmlFile As New StreamReader(fileDialog.FileName, System.Text.Encoding.UTF8)
                XmlText = XmlFile.ReadToEnd()
            End Using
            Try
                ' The file is read as UTF-8 and pretty-printed for display. If PrettyPrint throws,
                ' the raw text is shown instead, so a malformed file can still be loaded and
                ' edited.
                TablesXmlText.Text = XPathParserBase.PrettyPrint(XmlText, False)
            Catch ex As Exception
                TablesXmlText.Text = XmlText
            End Try
            ' Setting Text already runs Go through TextChanged when the text differs. This call
            ' also covers reloading identical text, where no TextChanged fires.
            Go()
        End If
    End Sub

    Private Sub ValuesLoadButton_Click(sender As Object, e As EventArgs) Handles ValuesLoadButton.Click
        Dim fileDialog As New OpenFileDialog
        fileDialog.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        fileDialog.FilterIndex = 1
        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim XmlText As String
            Using XmlFile As New StreamReader(fileDialog.FileName, System.Text.Encoding.UTF8)
                XmlText = XmlFile.ReadToEnd()
            End Using
            Try
                ' Same load path as the Tables tab, feeding the Values XML box.
                ValuesXmlText.Text = XPathParserBase.PrettyPrint(XmlText, False)
            Catch ex As Exception
                ValuesXmlText.Text = XmlText
            End Try
            Go()
        End If
    End Sub

    Private Sub TablesSelectText_TextChanged(sender As Object, e As EventArgs) Handles TablesSelectText.TextChanged
        Go()
    End Sub

    Private Sub TablesXmlText_TextChanged(sender As Object, e As EventArgs) Handles TablesXmlText.TextChanged
        Go()
    End Sub

    ''' <summary>
    ''' Reruns the query for the newly selected tab so its grid reflects its current inputs.
    ''' </summary>
    Private Sub Tabs_Selected(sender As Object, e As TabControlEventArgs) Handles Tabs.Selected
        Go()
    End Sub

End Class
End Namespace
