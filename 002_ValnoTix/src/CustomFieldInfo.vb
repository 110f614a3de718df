''' <summary>
''' Carries a label, an untyped value and a field-type string together as one record.
''' </summary>
Public Class CustomFieldInfo
    Property Label As String
    Property Value As Object
    Property FieldType As String
End Class
