' Holds the preference settings and resets them in parts chosen by a Preferences_Parts value,
' where -1 means everything. Preferences passes that value down to its communication and general
' sets, and copy_exist_set copies the general set before the communication set.
Imports DalnoMex

<Serializable()> Public Structure General_Config_set
	Public main_screen_params As MainScreen_Parameters
	Public CollectManagerThreadSleepTime As Integer
	Public CollectThreadSleepTime As Integer
#Region "Methods"
	''' <summary>
	''' MainScreenParameters resets only the main screen parameters; -1 also sets the sleep times to
	''' 100 and 5. Any other value changes nothing.
	''' </summary>
	Public Sub Initialize(Optional ByVal init_part As Preferences_Parts = -1)
		Select Case init_part
			Case Preferences_Parts.MainScreenParameters
				Call main_screen_params.Initialize()
			Case -1
				Call main_screen_params.Initialize()
				Me.CollectThreadSleepTime = 100
				Me.CollectManagerThreadSleepTime = 5
		End Select
	End Sub
	Public Sub copy_exist_set(ByVal exist_set As General_Config_set)
		Try
			main_screen_params.copy_exist_set(exist_set.main_screen_params)
			If has_valid_value(exist_set.CollectThreadSleepTime, 0, 100) Then
				CollectThreadSleepTime = exist_set.CollectThreadSleepTime
			End If
			If has_valid_value(exist_set.CollectManagerThreadSleepTime, 0, 5) Then
				CollectManagerThreadSleepTime = exist_set.CollectManagerThreadSleepTime
			End If
		Catch ex As Exception
			WriteErrorToFile("clsXML", "General_Config_set - copy_exit_set", 0, 0, ex.ToString)
		End Try
	End Sub
#End Region
End Structure
<Serializable()> Public Structure Preferences
#Region "Properties"
	Public comm_set As Communication_Config_set
	Public general_set As General_Config_set
#End Region
#Region "Methods"
	''' <summary>
	''' Communication_Settings and General_Settings reset only their own set, the latter fully
	''' through its default of -1. Any other value goes to both sets, so MainScreenParameters
	''' reaches the main screen parameters.
	''' </summary>
	Public Sub Initialize(Optional ByVal init_part As Preferences_Parts = -1)
		Select Case init_part
			Case Preferences_Parts.Communication_Settings
				comm_set.Initialize()
			Case Preferences_Parts.General_Settings
				general_set.Initialize()
			Case Else
				comm_set.Initialize(init_part)
				general_set.Initialize(init_part)
		End Select
	End Sub
	Public Sub copy_exist_set(ByVal exist_set As Preferences)
		Try
			general_set.copy_exist_set(exist_set.general_set)
			comm_set.copy_exist_set(exist_set.comm_set)
		Catch ex As Exception
			WriteErrorToFile("clsXML", "Preferences - copy_exit_set", 0, 0, ex.ToString)
		End Try
	End Sub
#End Region
End Structure
