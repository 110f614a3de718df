' Adds a Name to the stand-alone Address. A subclass additionally records whether Parse has been
' called on it.
Namespace ACCTivateApp.ACCTivate
    Public Class IssueAddress
        Inherits Address
        Implements ACCTivateAppInterfaces.IAddressName

        Public Sub New(ByVal User As User)
            MyBase.New(User)
        End Sub
        Public Property Name() As String Implements ACCTivateAppInterfaces.IAddressName.Name
        ''' <summary>
        ''' Name is blanked before the base elements are cleared.
        ''' </summary>
        Public Overrides Sub Clear()
            Name = ""
            MyBase.Clear()
        End Sub
    End Class

    Public Class OverridableIssueAddress
        Inherits IssueAddress
        Implements ACCTivateAppInterfaces.IAddressOverridable
        Public Sub New(ByVal User As User)
            MyBase.New(User)
        End Sub
        ''' <summary>
        ''' Overridden is set in the Finally block, so it becomes True even when the base Parse
        ''' returns False or throws.
        ''' </summary>
        Public Overrides Function Parse(ByVal Address As String) As Boolean
            Try
                Return MyBase.Parse(Address)
            Finally
                Overridden = True
            End Try
        End Function
        Public Property Overridden() As Boolean Implements ACCTivateAppInterfaces.IAddressOverridable.Overridden
    End Class
End Namespace
