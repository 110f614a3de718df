Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' The columns of a sort, in order, from a comma-separated list such as "Name, Date DESC".
    ''' </summary>
    Public Class ColumnSortList
        Inherits List(Of String)
        Implements IColumnSortList

        Public Sub New(ByVal Columns As String)
            MyBase.New(From Column In If(Columns, "").Split(","c) Where Column.Trim <> "" Select Column.Trim)
        End Sub

    End Class

End Namespace
