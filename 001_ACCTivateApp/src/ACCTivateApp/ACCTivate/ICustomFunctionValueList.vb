Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' A custom filter function whose parameter takes one of a fixed list of values (comma separated).
    ''' </summary>
    Public Interface ICustomFunctionValueList
        ReadOnly Property ValueList As String
    End Interface
End Namespace
