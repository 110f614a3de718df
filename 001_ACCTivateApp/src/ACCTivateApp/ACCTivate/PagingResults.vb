Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' One block of a paged query: the rows loaded from StartRow, and the count of all the query's
    ''' rows (final when CountComplete). Bound to a grid it lists the loaded rows.
    ''' </summary>
    Public Class PagingResults
        Implements System.ComponentModel.IListSource

        Public Sub New(ByVal Table As DataTable, ByVal StartRow As Integer, ByVal Count As Integer, ByVal CountComplete As Boolean)
            Me.Table = Table
            Me.StartRow = StartRow
            Me.Count = Count
            Me.CountComplete = CountComplete
        End Sub

        Public ReadOnly Property Table As DataTable
        Public ReadOnly Property StartRow As Integer
        Public ReadOnly Property Count As Integer
        Public ReadOnly Property CountComplete As Boolean

        ''' <summary> The row at this index of the whole query; Nothing outside the loaded block. </summary>
        Default Public ReadOnly Property Item(ByVal Row As Integer) As DataRow
            Get
                Dim Index As Integer = Row - StartRow
                Return If(Index >= 0 AndAlso Index < Table.Rows.Count, Table.Rows(Index), Nothing)
            End Get
        End Property

        Public ReadOnly Property ContainsListCollection As Boolean Implements System.ComponentModel.IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property

        Public Function GetList() As IList Implements System.ComponentModel.IListSource.GetList
            Return Table.DefaultView
        End Function
    End Class
End Namespace
