' Contract for sending a batch of order acknowledgments as one OrderAcknowledgments object.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IUploadOrderAcknowledgments
		Sub UploadOrderAcknowledgments(ByVal Acknowledgments As OrderAcknowledgments)
	End Interface
End Namespace
