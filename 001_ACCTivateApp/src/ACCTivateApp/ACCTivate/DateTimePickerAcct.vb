' Date-time picker whose only customization is creating its handle inside a theming scope.
Namespace ACCTivateApp.ACCTivate
  Public Class DateTimePickerAcct
    Inherits System.Windows.Forms.DateTimePicker

    Public Sub New()
      MyBase.New()
      Using New EnableThemingInScope(True)
        Me.CreateControl()
      End Using
    End Sub

  End Class
End Namespace
