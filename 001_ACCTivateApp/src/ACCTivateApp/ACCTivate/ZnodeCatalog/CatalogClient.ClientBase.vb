Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
    End Class
    
End Namespace
