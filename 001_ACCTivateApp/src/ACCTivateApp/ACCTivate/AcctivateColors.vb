Namespace ACCTivateApp.ACCTivate
  ''' <summary>
  ''' The colours the screens share. Control and ButtonFace follow the button face colour the host
  ''' hands to CommandBarUtilities.Initialize; the others are the matching system colours.
  ''' </summary>
  Public Class AcctivateColors
    Private Shared m_ButtonFace As Color = SystemColors.ButtonFace

    Public Shared Sub ButtonFaceFromVB6(ByVal ButtonFace As Color)
      m_ButtonFace = ButtonFace
    End Sub

    Public Shared ReadOnly Property ButtonFace As Color
      Get
        Return m_ButtonFace
      End Get
    End Property

    Public Shared ReadOnly Property Control As Color
      Get
        Return m_ButtonFace
      End Get
    End Property

    Public Shared ReadOnly Property AcctivateBlue As Color
      Get
        Return SystemColors.Highlight
      End Get
    End Property

    Public Shared ReadOnly Property TextBoxBorder As Color
      Get
        Return SystemColors.ControlDark
      End Get
    End Property

    Public Shared ReadOnly Property DevExpressBorder As Color
      Get
        Return SystemColors.ControlDark
      End Get
    End Property

    Public Shared ReadOnly Property ThemeGridForeColorEven As Color
      Get
        Return SystemColors.Window
      End Get
    End Property

    Public Shared ReadOnly Property ThemeGridForeColorOdd As Color
      Get
        Return SystemColors.ControlLight
      End Get
    End Property
  End Class
End Namespace
