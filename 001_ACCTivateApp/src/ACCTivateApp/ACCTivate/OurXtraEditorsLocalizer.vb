' Supplies its own wording for six DevExpress filter-editor captions, group joins and the equal
' and not-equal clauses, and hands every other string id to the base localizer unchanged.
Imports DevExpress.XtraEditors.Controls

Namespace ACCTivateApp.ACCTivate
Public Class OurXtraEditorsLocalizer
    Inherits DevExpress.XtraEditors.Controls.Localizer
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraEditors.Controls.StringId) As String

        ' Only these ids are replaced; all others fall through.
        Select Case (id)
            Case StringId.FilterGroupAndAll
                Return "Matches all"
            Case StringId.FilterGroupOrAll
                Return "Matches any"
            Case StringId.FilterGroupNotAndAll
                Return "Does not match all"
            Case StringId.FilterGroupNotOrAll
                Return "Does not match any"
            Case StringId.FilterClauseEqual
                Return "Is"
            Case StringId.FilterClauseNotEqual
                Return "Is not"
        End Select

        'default the rest
        Return MyBase.GetLocalizedString(id)
    End Function
End Class

End Namespace
