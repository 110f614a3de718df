#Region " Imports " 

#End Region

#Region "ICustomFieldViewModel"

''' <summary>
''' Interface exposed by custom fields and ViewModel
''' </summary>
Friend Interface ICustomFieldViewModel
    ''' <summary>
    ''' Read-only, so callers cannot replace the list itself.
    ''' </summary>
    ReadOnly Property CustomFields As List(Of CustomFieldInfo)
End Interface

#End Region
