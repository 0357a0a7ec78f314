Namespace My.Resources
	
    Partial Friend Class Strings
		
		Friend Shared ReadOnly Property TypeChangeCheck() As String
			Get
				Return ResourceManager.GetString("TypeChangeCheck", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Confirmation() As String
			Get
				Return ResourceManager.GetString("Confirmation", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property OKWait() As String
			Get
				Return ResourceManager.GetString("OKWait", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property FuncMenuInvTypeSet() As String
			Get
				Return ResourceManager.GetString("FuncMenuInvTypeSet", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeSelectTitle() As String
			Get
				Return ResourceManager.GetString("ModeSelectTitle", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeSelectNowMessage() As String
			Get
				Return ResourceManager.GetString("ModeSelectNowMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeSelectResultMessage() As String
			Get
				Return ResourceManager.GetString("ModeSelectResultMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property RatingModeSelectResultMessage() As String
			Get
				Return ResourceManager.GetString("RatingModeSelectResultMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property DeviceTypeCheck5_2() As String
			Get
				Return ResourceManager.GetString("DeviceTypeCheck5_2", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property DeviceTypeCheckTitle() As String
			Get
				Return ResourceManager.GetString("DeviceTypeCheckTitle", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property DeviceTypeDisagreement() As String
			Get
				Return ResourceManager.GetString("DeviceTypeDisagreement", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeChangeCheck() As String
			Get
				Return ResourceManager.GetString("ModeChangeCheck", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeChangeCheckSJP1() As String
			Get
				Return ResourceManager.GetString("ModeChangeCheckSJP1", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeChangeGuidMessage() As String
			Get
				Return ResourceManager.GetString("ModeChangeGuidMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeChangeGuidNoMessage() As String
			Get
				Return ResourceManager.GetString("ModeChangeGuidNoMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property ModeDifferentMessage() As String
			Get
				Return ResourceManager.GetString("ModeDifferentMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property RatingModeChangeGuidMessage() As String
			Get
				Return ResourceManager.GetString("RatingModeChangeGuidMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property RatingModeDifferentMessage() As String
			Get
				Return ResourceManager.GetString("RatingModeDifferentMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeTitle() As String
			Get
				Return ResourceManager.GetString("InvModeChangeTitle", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeCheckMessage() As String
			Get
				Return ResourceManager.GetString("InvModeChangeCheckMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeMessage() As String
			Get
				Return ResourceManager.GetString("InvModeChangeMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvRatingModeChangeMessage() As String
			Get
				Return ResourceManager.GetString("InvRatingModeChangeMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeSet0Message() As String
			Get
				Return ResourceManager.GetString("InvModeChangeSet0Message", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeSetNonMessage() As String
			Get
				Return ResourceManager.GetString("InvModeChangeSetNonMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeSuccess() As String
			Get
				Return ResourceManager.GetString("InvModeChangeSuccess", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InvModeChangeError() As String
			Get
				Return ResourceManager.GetString("InvModeChangeError", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property InverterInitializePCUnmachMessage() As String
			Get
				Return ResourceManager.GetString("InverterInitializePCUnmachMessage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property DeviceTypeChangeError() As String
			Get
				Return ResourceManager.GetString("DeviceTypeChangeError", resourceCulture)
			End Get
		End Property
		
	End Class
End Namespace
