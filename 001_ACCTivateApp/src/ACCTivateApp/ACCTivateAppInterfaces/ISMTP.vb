Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' All server settings, including the password, are read-only. Send takes one IEmailMessage at
	''' a time, and Close is a separate call.
	''' </summary>
	Public Interface ISMTP
		ReadOnly Property SMTPServer As String
		ReadOnly Property SMTPPort As Integer
		ReadOnly Property UseTLS As Boolean
		ReadOnly Property UserName As String
		ReadOnly Property Password As String
		Sub Send(ByVal Message As IEmailMessage)
		Sub Close()
	End Interface
End Namespace
