' Keeps the shortest tour seen so far. Length starts at Single.MaxValue, so the first finite
' candidate wins. Each CheckBest overload replaces the record only when the new length is strictly
' shorter, so on a tie the earlier tour stays.
Namespace ACCTivateApp.ACCTivate.Optimization
Public Class BestTour
    Public Length As Single = Single.MaxValue
    Public Tour() As Integer = Nothing

    Sub Clear()
        Length = Single.MaxValue
        Tour = Nothing
    End Sub

    ''' <summary>
    ''' Stores an array copy, so later edits to the caller's list do not change the record.
    ''' </summary>
    Function CheckBest(Length As Single, Tour As List(Of Integer)) As Boolean
        If Length < Me.Length Then
            Me.Length = Length
            Me.Tour = Tour.ToArray
            Return True
        Else
            Return False
        End If
    End Function

    Function CheckBest(Graph As IGraph, Tour As List(Of Integer)) As Boolean
        Dim NewLength As Single = Route.GetDistance(Graph, Tour)
        If NewLength < Me.Length Then
            Me.Length = NewLength
            Me.Tour = Tour.ToArray
            Return True
        Else
            Return False
        End If
    End Function

    Function CheckBest(Tour As BestTour) As Boolean
        If Tour.Length < Me.Length Then
            Me.Length = Tour.Length
            Me.Tour = DirectCast(Tour.Tour.Clone, Integer())
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
