Option Strict On
Option Explicit On


Namespace My
    
    ' The program's settings: the default address of the AspDotNetStorefront import web service, which
    ' its proxy reads on construction (the connector then points it at the template's URL).
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/")>  _
        Public ReadOnly Property ACCTivateApp_AspDotNetStorefront_AspDotNetStorefront_x0020_Import_x0020_WebService() As String
            Get
                Return CType(Me("ACCTivateApp_AspDotNetStorefront_AspDotNetStorefront_x0020_Import_x0020_WebService"),String)
            End Get
        End Property

        ' The Intacct XML gateway's address and the sender ID and password that every request carries.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.intacct.com/ia/xml/xmlgw.phtml")>  _
        Public ReadOnly Property IntacctGatewayURL() As String
            Get
                Return CType(Me("IntacctGatewayURL"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public ReadOnly Property IntacctSenderID() As String
            Get
                Return CType(Me("IntacctSenderID"),String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public ReadOnly Property IntacctSenderPassword() As String
            Get
                Return CType(Me("IntacctSenderPassword"),String)
            End Get
        End Property

        ' The 3dcart web service's address, to which the 3dcart connector posts every request.
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://api.3dcart.com/cart.asmx")>  _
        Public ReadOnly Property ThreeDCartServiceURL() As String
            Get
                Return CType(Me("ThreeDCartServiceURL"),String)
            End Get
        End Property
    End Class
End Namespace
