Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Values that a Connections object keeps while a transaction is open, by key; cleared when
    ''' the outermost transaction ends.
    ''' </summary>
    Public Class Cache
        Inherits Dictionary(Of String, Object)
    End Class
End Namespace
