' Bundles the Graphics surface being painted with one display flag for the items' Draw methods;
' ShowPoints and ShowPointsOnPath both return that same flag, set at construction.
Namespace ACCTivateApp.ACCTivate

Public Class GraphicsContext
    Private m_Graphics As Graphics
    Private m_ShowPointsOnPath As Boolean

    Public Sub New(ByVal Graphics As Graphics, ByVal ShowPointsOnPath As Boolean)
        Me.m_Graphics = Graphics
        Me.m_ShowPointsOnPath = ShowPointsOnPath
    End Sub

    Public ReadOnly Property Graphics() As Graphics
        Get
            Return m_Graphics
        End Get
    End Property

    Public ReadOnly Property ShowPoints() As Boolean
        Get
            Return Me.m_ShowPointsOnPath
        End Get
    End Property

    Public ReadOnly Property ShowPointsOnPath() As Boolean
        Get
            Return Me.m_ShowPointsOnPath
        End Get
    End Property
End Class

End Namespace
