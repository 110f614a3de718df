' Contract for uploading shipment tracking numbers as one batch.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IUploadShipments
		Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers)
	End Interface
End Namespace
