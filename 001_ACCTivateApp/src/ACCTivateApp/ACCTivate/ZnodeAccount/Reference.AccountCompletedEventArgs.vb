' Wraps the outcome of five asynchronous account operations so that completion handlers can read a
' typed result. Each class passes the error, cancellation flag and caller state to
' AsyncCompletedEventArgs and keeps the raw results array itself. Its Result property first lets
' the base class throw for a failed or cancelled call, then casts the first array element to that
' operation's type: Account, AccountList or Response. Handlers should check Error or Cancelled
' before reading Result.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeAccount
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetAccountByAccountNumCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values handed in for one completed call; only element 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base class exposes exception, cancelled and userState as Error, Cancelled and
        ''' UserState; the array is stored as given, unchecked.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Account
            Get
                ' Throws a TargetInvocationException wrapping Error when Error is set, or an
                ' InvalidOperationException when Cancelled is true, so a failed call never reaches
                ' the array.
                Me.RaiseExceptionIfNecessary
                ' Under Option Strict the Object element needs an explicit CType; a wrong type
                ' gives InvalidCastException, Nothing comes back as Nothing, and an empty array
                ' gives IndexOutOfRangeException.
                Return CType(Me.results(0),Account)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetAccountsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The same guard-then-cast sequence, but element 0 must be an AccountList.
        ''' </summary>
        Public ReadOnly Property Result() As AccountList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AccountList)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetAccountsByPortalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns the same AccountList type as GetAccountsCompletedEventArgs, read the same way
        ''' from element 0.
        ''' </summary>
        Public ReadOnly Property Result() As AccountList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AccountList)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class AddAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Response is also the result type of UpdateAccountCompletedEventArgs below.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class UpdateAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result after a cancelled update throws here before any cast.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
End Namespace
