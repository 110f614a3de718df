' Case-insensitive dictionary from field name to FieldValues, exposed to COM. The Add overloads
' replace an existing entry instead of throwing on duplicates, and the single-argument form
' defaults to values-only with an empty definition. Interface lookups return Nothing for unknown
' names.
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
	<ComClass("66885CEF-8776-4ACC-98E2-FDC92FF2FD45", "1AD1CA64-B38A-4526-A9E6-6CB5E47D64D7", "E452E036-15CF-438C-A5EB-1F43C4E24FDC")> _
	<ComVisible(True)> _
	Public Class FieldValueList
    Inherits Dictionary(Of String, FieldValues)
    Implements ACCTivateAppInterfaces.IFieldValueList

    ''' <summary>
    ''' Invariant-culture, case-insensitive comparison makes "Name" and "NAME" the same key.
    ''' </summary>
    Public Sub New()
      MyBase.New(StringComparer.InvariantCultureIgnoreCase)
    End Sub
    Public Shadows Sub Clear()
      MyBase.Clear()
    End Sub

    Public Shadows Sub Add(ByVal FieldName As String)
      Add(FieldName, FieldValueType.ValuesOnly, "")
    End Sub
    Public Shadows Sub Add(ByVal FieldName As String, ByVal FromSql As Boolean, ByVal Definition As String)
      ' FromSql selects SQLValuesOnly; otherwise ValuesOnly.
      Dim ValueType As FieldValueType = If(FromSql, FieldValueType.SQLValuesOnly, FieldValueType.ValuesOnly)

      Add(FieldName, ValueType, Definition)
    End Sub
    Public Shadows Sub Add(ByVal FieldName As String, ByVal ValueType As FieldValueType, ByVal Definition As String)
      ' A duplicate name gets a fresh FieldValues, discarding whatever the previous entry held.
      If ContainsKey(FieldName) Then
        MyBase.Item(FieldName) = New FieldValues(ValueType, Definition)
      Else
        MyBase.Add(FieldName, New FieldValues(ValueType, Definition))
      End If
    End Sub

    Private ReadOnly Property IFieldValueList_Count As Integer Implements ACCTivateAppInterfaces.IFieldValueList.Count
      Get
        Return MyBase.Count
      End Get
    End Property

    Public Function ContainsField(ByVal FieldName As String) As Boolean Implements ACCTivateAppInterfaces.IFieldValueList.ContainsField
      Return Me.ContainsKey(FieldName)
    End Function

    Private Function IFieldValueList_Item(ByVal FieldName As String) As ACCTivateAppInterfaces.IFieldValues Implements ACCTivateAppInterfaces.IFieldValueList.Item
      ' Returns Nothing instead of raising KeyNotFoundException for an unknown name.
      Return If(Me.ContainsKey(FieldName), MyBase.Item(FieldName), Nothing)
    End Function
  End Class
End Namespace
