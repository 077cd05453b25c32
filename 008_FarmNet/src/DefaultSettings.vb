' Sets every group of the shared config_set object back to fixed starting values and defines the
' serializable structures that hold per-farm history-view choices, controller names and a site's
' controller list. Each Default sub overwrites one group in place and leaves the rest alone, and
' DefaultAll runs all eight of them. The structures share one pattern: initialize gives an empty
' or default shape, and copy_exist_set rebuilds that shape from a loaded instance, passing nested
' elements down to their own copy_exist_set. Copy errors are caught and written through
' WriteErrorToFile, so a failed copy leaves a partly filled target rather than throwing.
Imports DalnoMex

Public Class DefaultSettings

	''' <summary>
	''' Fills slots 0 to 5 of every colour array with one shared palette of packed ARGB Integers, so
	''' each array must already hold at least six entries or an IndexOutOfRangeException follows.
	''' </summary>
	Public Shared Sub DefaultColors()
		Dim k As Integer
		For k = 0 To 5
			config_set.AppColorsSettings.TableCaptionBackColor(k) = &HFF004080
			config_set.AppColorsSettings.TableCaptionForeColor(k) = &HFFFFFFFF
			config_set.AppColorsSettings.ColCaptionBackColor(k) = &HFF8080FF
			config_set.AppColorsSettings.ColCaptionForeColor(k) = &HFFFFFFFF
			config_set.AppColorsSettings.OddRowsBackColor(k) = &HFFFFFFFF
			config_set.AppColorsSettings.EvenRowsBackColor(k) = &HFFDFEAFD
			config_set.AppColorsSettings.OddRowsForeColor(k) = &HFF000000
			config_set.AppColorsSettings.EvenRowsForeColor(k) = &HFF000000
			config_set.AppColorsSettings.MainFirstBackColor(k) = &HFF827BD2
			config_set.AppColorsSettings.MainFirstForeColor(k) = &HFF000080
			config_set.AppColorsSettings.MainSecondBackColor(k) = &HFFFAFFE6
			config_set.AppColorsSettings.MainSecondForeColor(k) = &HFF000080
			config_set.AppColorsSettings.MainThirdBackColor(k) = &HFF4D9978
			config_set.AppColorsSettings.MainThirdForeColor(k) = &HFF000080
			config_set.AppColorsSettings.AlarmBackColor(k) = &HFFFF0000
			config_set.AppColorsSettings.AlarmForeColor(k) = &HFF000080
		Next
		' This must stay after the loop, because it replaces the loop's value for slot 3 only; run
		' before the loop, it would be overwritten.
		config_set.AppColorsSettings.MainFirstBackColor(3) = System.Drawing.Color.AliceBlue.ToArgb()
	End Sub

	Public Shared Sub DefaultCommSettings()
		config_set.comm_set.baud_rate = 9600
		config_set.comm_set.port_name = ""
		config_set.comm_set.conn_type = Utilities.TransportDevices.SerialPort
		config_set.comm_set.block_size = 256
		config_set.comm_set.LocalDeviceDelayTime = 2500
		config_set.comm_set.ModemDeviceDelayTime = 3500
		config_set.comm_set.InternetDeviceDelayTime = 6500
	End Sub

	''' <summary>
	''' Initialize runs first so the loop only has to overwrite the six per-slot entries it cares
	''' about.
	''' </summary>
	Public Shared Sub DefaultMainScreenSettings()
		Dim k As Integer
		Call config_set.main_screen_set.Initialize()
		For k = 0 To 5
			config_set.main_screen_set.cust_main_screen(k) = True
			config_set.main_screen_set.hidden_columns(k) = 0
			config_set.main_screen_set.FirstColor(k) = 11
			config_set.main_screen_set.SecondColor(k) = 7
			config_set.main_screen_set.ThirdColor(k) = 7
		Next
	End Sub

	''' <summary>
	''' Sets 63 column widths for each of the six width sets: column 0 gets 300 and every other
	''' column 82, so cols_width(4).col_width(0) is 300 and cols_width(4).col_width(62) is 82.
	''' </summary>
	Public Shared Sub DefaultColumnsWidth()
		Dim i, k, w As Integer
		For k = 0 To 62
			For i = 0 To 5
				w = 82
				If k = 0 Then w = 300
				config_set.cols_width(i).col_width(k) = w
			Next
		Next
	End Sub

	Public Shared Sub DefaultGlobalSettings()
		config_set.global_set.ActiveSiren = False
		config_set.global_set.languageIndex = Lang.eng
		config_set.global_set.LastFarmConnected_ID = "None"
		config_set.global_set.SamePassword = False
		config_set.global_set.VisionSetup = False
		config_set.global_set.StopWatchTimer = 10000
	End Sub

	Public Shared Sub DefaultFonts()
		Dim i As Integer
		For i = 0 To 5

			config_set.font_set.Main_Screen_FontSize(i) = 11
			config_set.font_set.Main_Screen_FontStyle(i) = FontStyle.Bold
			config_set.font_set.Main_Screen_FontName(i) = "Arial Unicode MS"

			config_set.font_set.Tables_FontSize(i) = 11
			config_set.font_set.Tables_FontStyle(i) = FontStyle.Regular
			config_set.font_set.Tables_FontName(i) = "Arial Unicode MS"

			config_set.font_set.Menus_FontSize(i) = 11
			config_set.font_set.Menus_FontStyle(i) = FontStyle.Regular
			config_set.font_set.Menus_FontName(i) = "Arial Unicode MS"

			config_set.font_set.TableCaption_FontSize(i) = 15
			config_set.font_set.TableCaption_FontStyle(i) = FontStyle.Bold
			config_set.font_set.TableCaption_FontName(i) = "Arial Unicode MS"

		Next
	End Sub

	''' <summary>
	''' With PrintAll on, the start and end column and row are all set to 1.
	''' </summary>
	Public Shared Sub Default_TablePrintSetup()
		config_set.TablesPrintSetup_set.PrintAll = True
		config_set.TablesPrintSetup_set.PrintAllColumn = False
		config_set.TablesPrintSetup_set.StartColumn = 1
		config_set.TablesPrintSetup_set.EndColumn = 1
		config_set.TablesPrintSetup_set.StartRow = 1
		config_set.TablesPrintSetup_set.EndRow = 1
	End Sub

	''' <summary>
	''' The default of -1 is passed through to Preferences.Initialize, where it falls to Case Else
	''' and is handed on to both comm_set and general_set, which General_Config_set treats as a full
	''' reset.
	''' </summary>
	Public Shared Sub Default_Preferences(Optional     ByVal Preferences_Part As Preferences_Parts = -1)
		config_set.Preferences_set.Initialize(Preferences_Part)
	End Sub

	''' <summary>
	''' Each of the eight Default subs in this class is called once.
	''' </summary>
	Public Shared Sub DefaultAll()
		Call DefaultColors()
		Call DefaultCommSettings()
		Call DefaultMainScreenSettings()
		Call DefaultGlobalSettings()
		Call DefaultFonts()
		Call DefaultColumnsWidth()
		Call Default_Preferences()
		Call Default_TablePrintSetup()
	End Sub
End Class

''' <summary>
''' Holds one SitesHistoryViewItemsSets per farm, each found by FarmName.
''' </summary>
<Serializable()>
	Public Structure HistoryViewItemsSet
	Public SitesHistoryViewItemsDefinitionSettings() As SitesHistoryViewItemsSets
	Public Sub initialize()
		ReDim SitesHistoryViewItemsDefinitionSettings(0)
	End Sub
	''' <summary>
	''' Resizes the array with ReDim Preserve on each pass, so it ends with exactly exist_set.Length
	''' entries; each entry is given its initialize shape before the copy. An empty source leaves
	''' the array as it was.
	''' </summary>
	Public Sub copy_exist_set(ByVal exist_set() As SitesHistoryViewItemsSets)
		If IsNothing(exist_set) Then Exit Sub
		Try
			Dim i As Int32
			If exist_set.Length > 0 Then
				For i = 0 To exist_set.Length - 1
					ReDim Preserve SitesHistoryViewItemsDefinitionSettings(i)
					Me.SitesHistoryViewItemsDefinitionSettings(i).initialize()
					Me.SitesHistoryViewItemsDefinitionSettings(i).copy_exist_set(exist_set(i))
				Next
			End If
		Catch ex As Exception
			WriteErrorToFile("clsXML", "HistoryViewItemsSet - copy_exit_set", 0, 0, ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Linear search that returns the first entry whose FarmName matches. With no match the result
	''' is a default structure (FarmName Nothing, DataExist False, no controller array). The array
	''' must have been set up by initialize or copy_exist_set, or the Length call throws.
	''' </summary>
	Public Function GetFarmHistoryViewItemsSet(ByVal FarmName As String) As SitesHistoryViewItemsSets
		Dim i As Integer
		For i = 0 To SitesHistoryViewItemsDefinitionSettings.Length - 1
			If SitesHistoryViewItemsDefinitionSettings(i).FarmName = FarmName Then
				Return SitesHistoryViewItemsDefinitionSettings(i)
			End If
		Next

		Return Nothing
	End Function
End Structure

Public Structure SitesHistoryViewItemsSets
	Public FarmName As String
	Public DataExist As Boolean
	Public SiteControllersHistoryViewItemsDefinition() As SiteControllersHistoryViewItemsDefinition

	Public Sub initialize()
		Me.DataExist = False
		ReDim SiteControllersHistoryViewItemsDefinition(0)
		Me.SiteControllersHistoryViewItemsDefinition(0).initialize()
	End Sub
	''' <summary>
	''' FarmName and DataExist are copied before the Nothing check, so they transfer even when the
	''' source has no controller array.
	''' </summary>
	Public Sub copy_exist_set(ByVal exist_set As SitesHistoryViewItemsSets)
		Me.FarmName = exist_set.FarmName
		Me.DataExist = exist_set.DataExist
		If IsNothing(exist_set.SiteControllersHistoryViewItemsDefinition) Then Exit Sub
		Try
			Dim i As Int32
			If exist_set.SiteControllersHistoryViewItemsDefinition.Length > 0 Then
				For i = 0 To exist_set.SiteControllersHistoryViewItemsDefinition.Length - 1
					ReDim Preserve SiteControllersHistoryViewItemsDefinition(i)
					Me.SiteControllersHistoryViewItemsDefinition(i).copy_exist_set(exist_set.SiteControllersHistoryViewItemsDefinition(i))
				Next
			End If
		Catch ex As Exception
			WriteErrorToFile("clsXML", "HistoryViewItemsSet - copy_exit_set", 0, 0, ex.ToString)
		End Try
	End Sub
End Structure

	Public Structure SiteControllersHistoryViewItemsDefinition
	Public HouseData As ControllerInfo
	Public DataExist As Boolean
	Public HistoryViewItemsDefinition() As HistoryViewItem

	Public Sub initialize()
		Me.DataExist = False
		Me.HouseData.initialize()
		ReDim HistoryViewItemsDefinition(0)
	End Sub
	''' <summary>
	''' The source item array must not be Nothing; an exception here reaches the Try in
	''' SitesHistoryViewItemsSets.copy_exist_set. An empty source array leaves the target array at
	''' its old size.
	''' </summary>
	Public Sub copy_exist_set(ByVal exist_set As SiteControllersHistoryViewItemsDefinition)
		Me.HouseData.copy_exist_set(exist_set.HouseData)
		For i As Int32 = 0 To exist_set.HistoryViewItemsDefinition.Length - 1
			ReDim Preserve HistoryViewItemsDefinition(i)
			HistoryViewItemsDefinition(i).copy_exist_set(exist_set.HistoryViewItemsDefinition(i))
		Next
	End Sub

	''' <summary>
	''' Returns a new list of the selected items in array order. Because HistoryViewItem is a
	''' structure, the list holds copies, so changing them does not touch the array.
	''' </summary>
	Public Function SelectedItems() As List(Of HistoryViewItem)
		Dim ItemsList As New List(Of HistoryViewItem)
		For i As Integer = 0 To HistoryViewItemsDefinition.Length - 1
			If (HistoryViewItemsDefinition(i).ItemSelected = True) Then
				ItemsList.Add(HistoryViewItemsDefinition(i))
			End If
		Next

		Return ItemsList
	End Function
End Structure

Public Structure HistoryViewItem
	Public ItemName As String
	Public ItemSelected As Boolean

	Public Sub initialize()
		Me.ItemName = ""
		Me.ItemSelected = True
	End Sub

	''' <summary>
	''' Each field is taken only when has_valid_value accepts it; otherwise the current value stays.
	''' </summary>
	Public Sub copy_exist_set(ByVal exist_set As HistoryViewItem)
		If has_valid_value(exist_set.ItemName, Nothing, "") Then
			Me.ItemName = exist_set.ItemName
		End If
		If has_valid_value(exist_set.ItemSelected, Nothing, False) Then
			Me.ItemSelected = exist_set.ItemSelected
		End If
	End Sub
End Structure

''' <summary>
''' Holds the display names of a site's controllers.
''' </summary>
<Serializable()>
Public Structure SiteControllersNames
	Public ControllersNames As List(Of String)

	''' <summary>
	''' Fills the list with the numbers 1 to MAXIMUM_CONTROLLER_NUM, turned into strings, so a limit
	''' of 3 gives "1", "2", "3".
	''' </summary>
	Public Sub Initialize()
		ControllersNames = New List(Of String)
		For i As Integer = 1 To MAXIMUM_CONTROLLER_NUM
			ControllersNames.Add(i)
		Next
	End Sub

	''' <summary>
	''' Initialize runs first, so a source with no list leaves the numbered defaults. Otherwise the
	''' names are copied into this structure's own list, not shared with the source.
	''' </summary>
	Public Sub copy_exist_set(ByVal exist_set As SiteControllersNames)
		Me.Initialize()
		If exist_set.ControllersNames Is Nothing Then Exit Sub
		Me.ControllersNames.Clear()
		Me.ControllersNames.AddRange(exist_set.ControllersNames.ToArray)
	End Sub
End Structure

''' <summary>
''' ControllersType and ControllersVersions are private lookup lists that only the first
''' copy_exist_set overload builds, from HousesControllersAttribute.
''' </summary>
<Serializable()>
Public Structure SiteImage_Setting
    Public NumberOfHousesToSearch As Byte
    Public HousesIDs As List(Of Byte)
    Public HousesControllersAttribute As List(Of ControllerInfo)
    Private ControllersType As List(Of ControllerType)
    Private ControllersVersions As List(Of String)

    Public Sub Initialize()
        HousesIDs = New List(Of Byte)
        HousesControllersAttribute = New List(Of ControllerInfo)
        ControllersType = New List(Of ControllerType)
        ControllersVersions = New List(Of String)
    End Sub
    ''' <summary>
    ''' If either source list is Nothing, it exits with empty lists after copying
    ''' NumberOfHousesToSearch.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As SiteImage_Setting)
        Try
            Initialize()
            If IsNothing(exist_set) Then Exit Sub

            If has_valid_value(exist_set.NumberOfHousesToSearch, 0, 1) Then
                NumberOfHousesToSearch = exist_set.NumberOfHousesToSearch
            End If
            If exist_set.HousesIDs Is Nothing Then Exit Sub
            If exist_set.HousesControllersAttribute Is Nothing Then Exit Sub
            Me.HousesIDs.AddRange(exist_set.HousesIDs.ToArray)
            Me.HousesControllersAttribute.AddRange(exist_set.HousesControllersAttribute.ToArray)


            For Each House As ControllerInfo In HousesControllersAttribute
                ' Enum.Parse throws when strControllerType is not a ControllerType name. The Catch
                ' logs it and leaves both lookup lists filled only up to that house.
                ControllersType.Add(System.Enum.Parse(GetType(ControllerType), House.strControllerType))
                ' The parts are joined with dots, e.g. 1, 2, 3 gives "1.2.3".
                ' ControllerVersionExistInImage must build the same form.
                ControllersVersions.Add(House.ControllerVersionMajor.ToString & "." & House.ControllerVersionMinor.ToString & "." & House.ControllerVersionRevision.ToString)
            Next
        Catch ex As Exception
            WriteErrorToFile("clsXML", "SiteImage_Setting", 0, 0, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills only the two public lists and leaves the lookup lists empty, so both ExistInImage
    ''' functions return False after this overload alone.
    ''' </summary>
    Public Sub copy_exist_set(ByVal HousesIDs As List(Of Byte), ByVal HousesControllersAttribute As List(Of ControllerInfo))
        Try
            Initialize()
            Me.HousesIDs.AddRange(HousesIDs.ToArray)
            Me.HousesControllersAttribute.AddRange(HousesControllersAttribute.ToArray)
        Catch ex As Exception
            WriteErrorToFile("clsXML", "SiteImage_Setting", 0, 0, ex.ToString)
        End Try
    End Sub
    Public Function ControllerTypeExistInImage(ByVal ControllerType As ControllerType) As Boolean
        Return Me.ControllersType.Contains(ControllerType)
    End Function
    ''' <summary>
    ''' Needs at least three elements and matches the joined string exactly: {4, 10, 0} gives
    ''' "4.10.0", which {4, 1, 0} does not match. The structure must have been initialized or copied
    ''' first, or ControllersVersions is Nothing.
    ''' </summary>
    Public Function ControllerVersionExistInImage(ByVal ControllerVersion As Integer()) As Boolean
        Dim ControllerVersionString As String = ControllerVersion(0).ToString & "." & ControllerVersion(1).ToString & "." & ControllerVersion(2).ToString
        Return Me.ControllersVersions.Contains(ControllerVersionString)
    End Function
End Structure
