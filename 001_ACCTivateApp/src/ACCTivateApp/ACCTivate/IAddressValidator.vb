' Contract that validates an IAddressBase and returns an IAddressBase result.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
	Public Interface IAddressValidator
		Function ValidateAddress(Address As IAddressBase) As IAddressBase
	End Interface
End Namespace
