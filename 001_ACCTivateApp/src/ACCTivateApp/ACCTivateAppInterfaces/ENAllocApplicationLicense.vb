Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Enum ENAllocApplicationLicense
		ALLOCATION = 0
		''' <summary>
		''' Alias: AllocateLicense and ALLOCATION are the same value, 0.
		''' </summary>
		AllocateLicense = ALLOCATION
		NO_LICENSE_ALLOCATION = 1
		FORCE_ALLOCATION_IF_NONE = 2
		REGISTRATION_TRIAL_ONLY = 3
	End Enum
End Namespace
