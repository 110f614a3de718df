' Defines a tree of exception types rooted at ACCTivateException, so a handler can catch a whole
' family by catching an ancestor. ACCTivateCriticalException is the parent of the authorization,
' authentication and licence families. The cancel and warning types derive straight from the base,
' so a critical handler lets them pass. Some constructors also set HResult on the exception; that
' is the only extra state any of these types carry. The enum at the end names codes for that
' HResult.
Namespace ACCTivateApp.ACCTivate

''' <summary>
''' Derives directly from ACCTivateException, not from the critical type, so a catch of
''' ACCTivateCriticalException does not stop a cancel.
''' </summary>
Public Class ACCTivateCancelException
	Inherits ACCTivateException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message, InnerException)
	End Sub
End Class

Public Class ACCTivateException : Inherits Exception
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	''' <summary>
	''' HResult is stored after the base constructor runs, so a catch block can test ex.HResult to
	''' tell failures apart without declaring a new type.
	''' </summary>
	Public Sub New(ByVal Message As String, ByVal HResult As Int32)
		MyBase.New(Message)
		MyBase.HResult = HResult
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message, InnerException)
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception, ByVal HResult As Int32)
		MyBase.New(Message, InnerException)
		MyBase.HResult = HResult
	End Sub
End Class

''' <summary>
''' Inherits from the critical type, so a handler for ACCTivateCriticalException also catches this
''' and its subclass ACCTivateAccessPermissionException.
''' </summary>
Public Class ACCTivateAuthorizationException : Inherits ACCTivateCriticalException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message, InnerException)
	End Sub
End Class

Public Class ACCTivateAccessPermissionException : Inherits ACCTivateAuthorizationException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message, InnerException)
	End Sub
End Class

Public Class ACCTivateAuthenticationException : Inherits ACCTivateCriticalException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message, InnerException)
	End Sub
End Class

''' <summary>
''' Catching this type catches the authorization, authentication and every licence exception, but
''' not cancel or warning exceptions, which sit directly under ACCTivateException.
''' </summary>
Public Class ACCTivateCriticalException : Inherits ACCTivateException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
		MyBase.New(Message, InnerException)
	End Sub
End Class

''' <summary>
''' A problem with one value that the user can correct; import logs record it as a warning.
''' </summary>
Public Class ACCTivateWarningException : Inherits ACCTivateException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

''' <summary>
''' Base of every licence failure, so one handler for this type catches all of them.
''' </summary>
Public Class ACCTivateLicenseException : Inherits ACCTivateCriticalException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	''' <summary>
	''' Sets HResult here so the application and user licence subclasses can pass a code up through
	''' MyBase.New(Message, HResult).
	''' </summary>
	Public Sub New(ByVal Message As String, ByVal HResult As Int32)
		MyBase.New(Message)
		MyBase.HResult = HResult
	End Sub
End Class

Public Class ACCTivateApplicationLicenseException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal HResult As Int32)
		MyBase.New(Message, HResult)
	End Sub
End Class

Public Class ACCTivateUserLicenseException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
	Public Sub New(ByVal Message As String, ByVal HResult As Int32)
		MyBase.New(Message, HResult)
	End Sub
End Class

''' <summary>
''' Two levels under the licence base, so it is caught by a handler for user licence failures, for
''' any licence failure, or for critical failures.
''' </summary>
Public Class ACCTivateMaxUserLimitReachedException : Inherits ACCTivateUserLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

Public Class ACCTivateLicenseRevokedException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

Public Class ACCTivateLicenseCheckFailedException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

Public Class ACCTivateNotLicensedForFeatureException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

Public Class ACCTivateCouldNotRegisterException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

Public Class ACCTivateCouldNotUnregisterException : Inherits ACCTivateLicenseException
	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub
End Class

''' <summary>
''' HResult codes that callers pass to ACCTivateException so a handler can tell these failures apart.
''' </summary>
Public Enum ACCTivateExceptionTypes As Integer
	ErrorAccessingDatabase = &H80040201
	DBUpgradeException = &H80040202
End Enum

End Namespace
