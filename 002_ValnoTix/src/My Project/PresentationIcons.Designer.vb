Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The resource manager of PresentationIcons.resx: XAML icons by name.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Class PresentationIcons

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ValnoTix.PresentationIcons", GetType(PresentationIcons).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
    End Class
End Namespace
