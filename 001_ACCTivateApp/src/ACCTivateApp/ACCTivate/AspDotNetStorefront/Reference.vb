' Declares the delegate types for the completion events of three asynchronous web service calls:
' DoIt, DoItUsernamePwd and DoItWSE3. Each handler receives the sender and that call's own
' completed-event arguments.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace ACCTivateApp.ACCTivate.AspDotNetStorefront
	
	''' <summary>
	''' The three delegates differ only in their event-args type, so a handler written for one
	''' call's event cannot be attached to another call's event.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
	Public Delegate Sub DoItCompletedEventHandler(ByVal sender As Object, ByVal e As DoItCompletedEventArgs)
	
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
	Public Delegate Sub DoItUsernamePwdCompletedEventHandler(ByVal sender As Object, ByVal e As DoItUsernamePwdCompletedEventArgs)
	
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
	Public Delegate Sub DoItWSE3CompletedEventHandler(ByVal sender As Object, ByVal e As DoItWSE3CompletedEventArgs)
	
End Namespace
