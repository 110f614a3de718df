' A 2-D single-precision vector; Normalize scales it in place to length 1, so (3, 4) becomes (0.6,
' 0.8).
Namespace ACCTivateApp.ACCTivate

Public Structure Vector2F
    Public X As Single
    Public Y As Single

    Public Sub New(ByVal X As Single, ByVal Y As Single)
        Me.X = X
        Me.Y = Y
    End Sub

    Public ReadOnly Property Length() As Single
        Get
            Return Math.Sqrt(Me.X * Me.X + Me.Y * Me.Y)
        End Get
    End Property

    Public Sub Normalize()
        Dim Length = Me.Length
        Me.X /= Length
        Me.Y /= Length
    End Sub
End Structure

End Namespace
