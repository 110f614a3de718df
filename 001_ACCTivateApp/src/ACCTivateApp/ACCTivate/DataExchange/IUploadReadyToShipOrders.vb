' Uploads ready-to-ship orders, and takes a ProgressTracker so the caller can follow the batch.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Interface IUploadReadyToShipOrders
		Sub UploadReadyToShipOrders(ByVal Progress As ProgressTracker, ByVal Orders As OrdersReadyToShip)
	End Interface
End Namespace
