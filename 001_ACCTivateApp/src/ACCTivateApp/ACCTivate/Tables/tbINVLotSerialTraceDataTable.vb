Namespace ACCTivateApp.ACCTivate.Tables
    Partial Public Class tbINVLotSerialTraceDataTable

    End Class
End Namespace
