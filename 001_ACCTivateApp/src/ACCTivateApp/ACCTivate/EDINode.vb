' Holds one EDI entry as a tree node: its file path, partner and transaction identifiers, and an
' EDI.Summary of counts. The shadowing Text and ImageKey properties copy each assignment into the
' base TreeNode, so the tree shows what the node stores.
Namespace ACCTivateApp.ACCTivate
    Public Class EDINode
        Inherits TreeNode

        Private _Text As String = ""
        Private _File As String = ""
        Private _PartnerID As String = ""
        Private _TransactionID As String = ""
        Private _Tot As EDI.Summary

        Public Sub New()
            ' Assigning through the shadowing property sets both the normal and selected image, so
            ' the icon stays the same when the node is selected; the four-argument constructor
            ' sets no image.
            ImageKey = 10202.ToString
        End Sub


        Sub New(ByVal Text As String, ByVal File As String, ByVal PartnerID As String, ByVal TransactionID As String)
            Me.Text = Text
            _File = File
            _PartnerID = PartnerID
            _TransactionID = TransactionID
        End Sub
        ''' <summary>
        ''' Shadows rather than Overrides, so code holding the node as a TreeNode reads and writes
        ''' MyBase.Text directly and bypasses _Text.
        ''' </summary>
        Public Shadows Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
                MyBase.Text = Me.Text
            End Set
        End Property
        Public Property File() As String
            Get
                Return _File
            End Get
            Set(ByVal value As String)
                _File = value
            End Set
        End Property
        Public Shadows Property ImageKey As String
            Get
                Return MyBase.ImageKey
            End Get
            Set(value As String)
                MyBase.ImageKey = value
                MyBase.SelectedImageKey = value
            End Set
        End Property
        Public Property PartnerID As String
            Get
                Return _PartnerID
            End Get
            Set(value As String)
                _PartnerID = value
            End Set
        End Property
        Public Property TransactionID As String
            Get
                Return _TransactionID
            End Get
            Set(value As String)
                _TransactionID = value
            End Set
        End Property
        Public Property Totals As EDI.Summary
            Get
                Return _Tot
            End Get
            Set(value As EDI.Summary)
                _Tot = value
            End Set
        End Property
        ''' <summary>
        ''' True only when the summary has items and no errors or crashes; for example, ItemCount 3,
        ''' ErrorCount 0 and CrashCount 1 give False.
        ''' </summary>
        Public ReadOnly Property CanBeChecked As Boolean
            Get
                With _Tot
                    Return (.ItemCount > 0) AndAlso ((.ErrorCount + .CrashCount) = 0)
                End With
            End Get
        End Property


    End Class
End Namespace
