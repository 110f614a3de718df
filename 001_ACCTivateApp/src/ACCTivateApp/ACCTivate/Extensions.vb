' List helpers for the warehouse layout code: deep copies of arrow config lists, constant-time
' unordered removal, and element swaps.
Imports System.Runtime.CompilerServices
Imports ACCTivateApp.ACCTivate.WarehouseLayoutCalculator
Namespace ACCTivateApp.ACCTivate
Public Module Extensions

    <Extension()>
    Public Function CloneElements(Configs As List(Of Arrow.Config)) As List(Of Arrow.Config)
        ' Nothing in gives Nothing out; otherwise each element is copied with Clone.
        If Configs Is Nothing Then Return Nothing

        Dim objList As New List(Of Arrow.Config)
        For Each objElement As Arrow.Config In Configs
            objList.Add(objElement.Clone())
        Next
        Return objList
    End Function

    <Extension()>
    Public Sub QuickRemoveAt(Arrows As List(Of Arrow), Index As Integer)
        ' Moves the last element into Index and drops the last slot, so order is not kept:
        ' removing index 1 from [a,b,c,d] gives [a,d,c].
        Arrows(Index) = Arrows(Arrows.Count - 1)
        Arrows.RemoveAt(Arrows.Count - 1)
    End Sub

    <Extension()>
    Public Sub QuickRemoveAt(Vertices As List(Of Integer), Index As Integer)
        Vertices(Index) = Vertices(Vertices.Count - 1)
        Vertices.RemoveAt(Vertices.Count - 1)
    End Sub

    <Extension()>
    Public Sub Swap(List As List(Of Integer), Index1 As Integer, Index2 As Integer)
        Dim Temp As Integer = List(Index1)
        List(Index1) = List(Index2)
        List(Index2) = Temp
    End Sub

    <Extension()>
    Public Sub Swap(List() As Integer, Index1 As Integer, Index2 As Integer)
        Dim Temp As Integer = List(Index1)
        List(Index1) = List(Index2)
        List(Index2) = Temp
    End Sub

End Module
End Namespace
