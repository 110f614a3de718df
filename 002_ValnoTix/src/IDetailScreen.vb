#Region " Imports " 

#End Region

#Region "IDetailScreen"

''' <summary>
''' Interface exposed by screens to use on reload of detail screens 
''' </summary>
Public Interface IDetailScreen
    ''' <summary>
    ''' Implementers refresh their displayed data here, for example after the record changes.
    ''' </summary>
    Sub Reload()
    ''' <summary>
    ''' Typed Object, so each screen chooses its own key type.
    ''' </summary>
    Property DetailID() As Object
End Interface

#End Region
