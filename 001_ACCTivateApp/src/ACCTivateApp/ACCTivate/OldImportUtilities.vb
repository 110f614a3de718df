Namespace ACCTivateApp.ACCTivate
Public Class OldImportUtilities

    ''' <summary>
    ''' Records the field that failed, the offending value and a description of the problem.
    ''' </summary>
    Public Class ErrorObject

        Public Field As String
        Public Value As String
        Public Description As String

        Public Sub New(ByVal Field As String, ByVal Value As String, ByVal Description As String)
            Me.Field = Field
            Me.Value = Value
            Me.Description = Description
        End Sub

    End Class

    ''' <summary>
    ''' The three-argument constructor leaves GUIDOrder and OrderNumber as Nothing.
    ''' </summary>
    Public Class SalesOrderErrorObject : Inherits ErrorObject

        Public GUIDOrder, OrderNumber As String

        Public Sub New(ByVal Field As String, ByVal Value As String, ByVal Description As String)
            MyBase.New(Field, Value, Description)
        End Sub

        Public Sub New(ByVal Field As String, ByVal Value As String, ByVal Description As String, ByVal GUIDOrder As String, ByVal OrderNumber As String)
            MyBase.New(Field, Value, Description)
            Me.GUIDOrder = GUIDOrder
            Me.OrderNumber = OrderNumber
        End Sub

    End Class

    ''' <summary>
    ''' The Errors collection is created on the first real error, so a caller can pass Nothing and
    ''' afterwards treat Nothing as "no errors". A Nothing ErrorObj is ignored.
    ''' </summary>
    Public Shared Sub AddErrorObject(ByRef Errors As Collection, ByVal ErrorObj As ErrorObject)

        If ErrorObj IsNot Nothing Then
            If Errors Is Nothing Then Errors = New Collection
            Errors.Add(ErrorObj)
        End If

    End Sub

    ''' <summary>
    ''' Items are read by 1-based Collection index. Each item must be an ErrorObject, or the cast
    ''' throws.
    ''' </summary>
    Public Shared Sub AddErrorObjects(ByRef Errors As Collection, ByVal ErrorObjs As Collection)

        If ErrorObjs IsNot Nothing Then
            For a As Long = 1 To ErrorObjs.Count
                AddErrorObject(Errors, CType(ErrorObjs.Item(a), ErrorObject))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the created object so the caller can fill in more fields, such as the order fields
    ''' on the derived class.
    ''' </summary>
    Public Shared Function AddError(ByRef Errors As Collection, ByVal Field As String, ByVal Value As String, ByVal Description As String) As ErrorObject

        Dim Err As New ErrorObject(Field, Value, Description)
        AddErrorObject(Errors, Err)
        Return Err

    End Function

End Class
End Namespace
