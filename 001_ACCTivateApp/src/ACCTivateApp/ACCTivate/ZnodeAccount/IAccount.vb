Namespace ACCTivateApp.ACCTivate.ZnodeAccount
    
    ''' <summary>
    ''' Every operation appears as a synchronous method plus a Begin/End pair with the same Action
    ''' and ReplyAction, so both forms send and expect the same messages. ConfigurationName must
    ''' match the contract named by the client endpoint in configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://middleware.znode.com", ConfigurationName:="ZnodeAccount.IAccount")>  _
    Friend Interface IAccount
        
        ''' <summary>
        ''' Parameter names become element names in the request message, so renaming accountId
        ''' changes what is sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IAccount/GetAccountById", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountByIdResponse")>  _
        Function GetAccountById(accountId As Integer) As Account
        
        ''' <summary>
        ''' AsyncPattern:=true makes the channel treat this Begin and the End method below as one
        ''' operation with the synchronous form, rather than as separate operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IAccount/GetAccountById", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountByIdResponse")>  _
        Function BeginGetAccountById(accountId As Integer, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' End carries no attribute because it pairs with Begin by name. Call it once per
        ''' IAsyncResult; faults from the call are thrown here.
        ''' </summary>
        Function EndGetAccountById(result As System.IAsyncResult) As Account
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IAccount/GetAccountByAccountNum", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountByAccountNumResponse")>  _
        Function GetAccountByAccountNum(accountNum As String) As Account
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IAccount/GetAccountByAccountNum", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountByAccountNumResponse")>  _
        Function BeginGetAccountByAccountNum(accountNum As String, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
        
        Function EndGetAccountByAccountNum(result As System.IAsyncResult) As Account
        
        ''' <summary>
        ''' The dates and portalId are nullable and the strings are references, so each filter can
        ''' be sent empty by passing Nothing. The order and names of these ten parameters are the
        ''' message layout.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IAccount/GetAccounts", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountsResponse")>  _
        Function GetAccounts(downloadFlag As AccountAccountDownloadFlag, beginDate As System.Nullable(Of Date), endDate As System.Nullable(Of Date), firstName As String, lastName As String, accountNumber As String, companyName As String, postalCode As String, phone As String, portalId As System.Nullable(Of Integer)) As AccountList
        
        ''' <summary>
        ''' Same ten parameters in the same order, followed by the callback and state.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IAccount/GetAccounts", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountsResponse")>  _
        Function BeginGetAccounts(downloadFlag As AccountAccountDownloadFlag, beginDate As System.Nullable(Of Date), endDate As System.Nullable(Of Date), firstName As String, lastName As String, accountNumber As String, companyName As String, postalCode As String, phone As String, portalId As System.Nullable(Of Integer), callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
        
        Function EndGetAccounts(result As System.IAsyncResult) As AccountList
        
        ''' <summary>
        ''' Takes the same download flag as GetAccounts but only the portal filter.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IAccount/GetAccountsByPortalID", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountsByPortalIDResponse")>  _
        Function GetAccountsByPortalID(downloadFlag As AccountAccountDownloadFlag, portalId As System.Nullable(Of Integer)) As AccountList
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IAccount/GetAccountsByPortalID", ReplyAction:="http://middleware.znode.com/IAccount/GetAccountsByPortalIDResponse")>  _
        Function BeginGetAccountsByPortalID(downloadFlag As AccountAccountDownloadFlag, portalId As System.Nullable(Of Integer), callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
        
        Function EndGetAccountsByPortalID(result As System.IAsyncResult) As AccountList
        
        ''' <summary>
        ''' Add and update both send a whole Account and answer with a Response.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IAccount/AddAccount", ReplyAction:="http://middleware.znode.com/IAccount/AddAccountResponse")>  _
        Function AddAccount(account As Account) As Response
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IAccount/AddAccount", ReplyAction:="http://middleware.znode.com/IAccount/AddAccountResponse")>  _
        Function BeginAddAccount(account As Account, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
        
        Function EndAddAccount(result As System.IAsyncResult) As Response
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IAccount/UpdateAccount", ReplyAction:="http://middleware.znode.com/IAccount/UpdateAccountResponse")>  _
        Function UpdateAccount(account As Account) As Response
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IAccount/UpdateAccount", ReplyAction:="http://middleware.znode.com/IAccount/UpdateAccountResponse")>  _
        Function BeginUpdateAccount(account As Account, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
        
        Function EndUpdateAccount(result As System.IAsyncResult) As Response
    End Interface
    
    ''' <summary>
    ''' The data contract name carries the dotted name of a nested type on the service side, so this
    ''' flat enum still serializes under that name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Account.AccountDownloadFlag", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Service")>  _
    Friend Enum AccountAccountDownloadFlag As Integer
        
        ''' <summary>
        ''' EnumMember with no Value serializes the member name, not the number, so renaming All,
        ''' New or Modified changes the message. New is bracketed because it is a keyword.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        All = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        [New] = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Modified = 2
    End Enum
    
    ''' <summary>
    ''' ZnodeCMS declares an enum with the same contract name and namespace. The two serialize alike
    ''' but are distinct types, so passing one where the other is expected needs a cast through
    ''' Integer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeLicenseType", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base")>  _
    Friend Enum ZNodeLicenseType As Integer
        
        ''' <summary>
        ''' 0 is the enum's default, so an unset field reads as Invalid.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Invalid = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Development = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Middleware = 2
    End Enum
    
End Namespace
