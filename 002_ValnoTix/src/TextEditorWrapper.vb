Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Lends a TextBlock the selection and copy handling of WPF's text editor, which the framework
''' keeps internal: the editor type, its command registration and its properties are reached by
''' reflection.
''' </summary>
Friend Class TextEditorWrapper
    Private Const Internal As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
    ''' <summary>
    ''' Both types are found by name in the assembly that defines TextBox; if either is missing, the
    ''' GetProperty calls below run on Nothing in the type initializer, and every use of the class
    ''' then throws TypeInitializationException.
    ''' </summary>
    Private Shared ReadOnly TextEditorType As Type = GetType(TextBox).Assembly.GetType("System.Windows.Documents.TextEditor")
    Private Shared ReadOnly TextContainerType As Type = GetType(TextBox).Assembly.GetType("System.Windows.Documents.ITextContainer")
    Private Shared ReadOnly IsReadOnlyProp As PropertyInfo = TextEditorType.GetProperty("IsReadOnly", Internal)
    Private Shared ReadOnly TextViewProp As PropertyInfo = TextEditorType.GetProperty("TextView", Internal)
    Private Shared ReadOnly TextContainerTextViewProp As PropertyInfo = TextContainerType.GetProperty("TextView")
    Private Shared ReadOnly TextBlockTextContainerProp As PropertyInfo = GetType(TextBlock).GetProperty("TextContainer", Internal)

    Private ReadOnly _editor As Object

    ''' <summary>
    ''' The constructor is private, so instances come only from CreateFor; the arguments go by
    ''' position to the editor's non-public constructor, so their order must match the one that
    ''' constructor takes.
    ''' </summary>
    Private Sub New(TextContainer As Object, UiScope As FrameworkElement, IsUndoEnabled As Boolean)
        _editor = Activator.CreateInstance(TextEditorType, Internal Or BindingFlags.CreateInstance, Nothing, {TextContainer, UiScope, IsUndoEnabled}, Nothing)
    End Sub

    ''' <summary>
    ''' This method is shared and takes a Type, so it acts per control class rather than per
    ''' instance; GetMethod returns Nothing when no static method matches the exact (Type, Boolean,
    ''' Boolean, Boolean) signature, and Invoke then throws.
    ''' </summary>
    Public Shared Sub RegisterCommandHandlers(ControlType As Type, AcceptsRichContent As Boolean, [ReadOnly] As Boolean, RegisterEventListeners As Boolean)
        TextEditorType.GetMethod("RegisterCommandHandlers", BindingFlags.Static Or BindingFlags.NonPublic, Nothing, {GetType(Type), GetType(Boolean), GetType(Boolean), GetType(Boolean)}, Nothing) _
            .Invoke(Nothing, New Object() {ControlType, AcceptsRichContent, [ReadOnly], RegisterEventListeners})
    End Sub

    ''' <summary>
    ''' A read-only editor over the text block's own text.
    ''' </summary>
    Public Shared Function CreateFor(Block As TextBlock) As TextEditorWrapper
        ' The editor works on the block's own non-public text container, with the block as its UI
        ' scope and undo off.
        Dim TextContainer As Object = TextBlockTextContainerProp.GetValue(Block)
        Dim Wrapper As New TextEditorWrapper(TextContainer, Block, False)
        ' Read-only keeps the editor from changing the block's text; this and the text view are
        ' set after construction through the non-public properties held in the shared fields.
        IsReadOnlyProp.SetValue(Wrapper._editor, True)
        TextViewProp.SetValue(Wrapper._editor, TextContainerTextViewProp.GetValue(TextContainer))
        Return Wrapper
    End Function
End Class
