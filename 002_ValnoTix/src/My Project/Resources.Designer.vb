Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class for the entries of Resources.resx that the code reads.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ValnoTix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property C2QB_default() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("C2QB_default", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property C2QB_hover() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("C2QB_hover", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StringConnectingToQB() As String
            Get
                Return ResourceManager.GetString("StringConnectingToQB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StringConnectedToQB() As String
            Get
                Return ResourceManager.GetString("StringConnectedToQB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StringDisconnectFromQB() As String
            Get
                Return ResourceManager.GetString("StringDisconnectFromQB", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
