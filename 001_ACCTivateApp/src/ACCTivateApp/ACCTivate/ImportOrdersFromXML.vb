' Fetches new shopping-cart orders as an XML string by sending a fixed import request to a remote
' web service chosen by name. Only the "AspDotNetStorefront" name is handled, and any other name
' raises an ACCTivateException.
Imports ACCTivateApp.ACCTivate.AspDotNetStorefront

Namespace ACCTivateApp.ACCTivate
Public Class ImportOrdersFromXML
    Public Shared Function GetXml(WebserviceName As String, Url As String, Username As String, Password As String) As String
        Dim xmlpkg As String

        Select Case WebserviceName
            Case "AspDotNetStorefront"
                Dim s As New AspDotNetStorefrontImportWebService
                s.Url = Url
                ' The request asks the Orders table for rows with IsNew=1, sorted oldest OrderDate
                ' first and rendered through the DumpOrder.xml.config package.
                xmlpkg = "<AspDotNetStorefrontImport Verbose=""false"">" +
                         "<Get Table=""Orders"" Name=""NewOrders"">" +
                         "<XmlPackage>DumpOrder.xml.config</XmlPackage>" +
                         "<OrderBy>OrderDate asc</OrderBy>" +
                         "<Criteria IsNew=""1""/>" +
                         "</Get>" +
                         "</AspDotNetStorefrontImport>"
                Return s.DoIt(Username, Password, xmlpkg)
            Case Else
                ' The rejected service name is put into the message so a misspelled setting shows
                ' up in the error.
                Throw New ACCTivateException("Unknown webservice shopping cart service '" + WebserviceName + "'")
        End Select
    End Function
End Class
End Namespace
