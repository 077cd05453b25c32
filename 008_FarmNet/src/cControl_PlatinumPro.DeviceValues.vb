' Copies live device readings from the main-screen data object into this controller's main-screen
' parameter list. It covers temperature sensors, egg counters, silo levels and the humidity and
' CO2 status. Each update builds a map from a 1-based device index to a run of consecutive
' MainScreenParametersKeys, then pushes the value read for that index through
' UpdateItemValueByKey, tagged with m_intControllerNumber. The memory version and controller type
' decide which extra groups are read. Ammonia, feed-area and CO2 readings are kept in fields, with
' an empty reading shown as "- - -", and silo readings are also written into the configurator's
' FeedInventory list.
Option Explicit On

Imports [PlatinumTables]
Imports System.Windows.Forms.ListViewItem
Imports Microsoft.VisualBasic.CallType
Imports [ProjectsDAL]
Imports [C2000_Broiler_Tables]
Imports DalnoMex
Imports SolnoLio
Imports RSW2_Tables
Imports AC2000_Broiler
Imports RRS

Partial Public Class cControl_PlatinumPro

    Inherits BasePlatinumController

#Region "Fields"

    ''' <summary>
    ''' Supplies the MaxDevicesInGroup counts that decide how many keys each map gets and how many
    ''' devices are read.
    ''' </summary>
    Private m_objDevicesGroupsManager As DevicesGroupsManager.cDevicesGroupsManager
    ''' <summary>
    ''' These fields hold the latest readings; AmoniaLevel, FeedAreaSensor and CO2Level are set to
    ''' "- - -" when the device returns an empty string.
    ''' </summary>
    Private AmoniaLevel As String
    Private FeedAreaSensor As String
    Private CO2Level As String
    Private CO2_Treatment As String
    Private Hum_Avg As String
    Private Hum_Treatment As String
#End Region

#Region "Update Devices Values"
    ''' <summary>
    ''' Update Temperatures Values
    ''' </summary>
    Private Sub UpdateTemperatureSensorsValue()
        ' Maps each 1-based sensor index to its key, starting at key 50; with 3 temperature
        ' sensors the map is 1→50, 2→51, 3→52, and with 0 sensors it stays empty so nothing is
        ' updated.
        Dim dicKeys As New Dictionary(Of Integer, MainScreenParametersKeys)
        Dim intListIndex As Integer = 1
        Dim intNumOfDevicesToRead As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("Temperature")
        For intCounter As MainScreenParametersKeys = 50 To 50 + intNumOfDevicesToRead - 1
            dicKeys.Add(intListIndex, intCounter)
            intListIndex += 1
        Next
        ' intListIndex is reused as the loop variable, so each key is paired with
        ' DeviceValue("Temperature", sameIndex).
        For Each intListIndex In dicKeys.Keys
            m_objMainScreenParametersManager.UpdateItemValueByKey(dicKeys(intListIndex), m_objMain_Screen.DeviceValue("Temperature", intListIndex), m_intControllerNumber)
        Next
        ' Memory versions 3.18 and 3.19 read egg counters only for breeder controllers; every
        ' other type reads only the first ammonia sensor.
        If CBool(m_objTablesConfigurator.MemoryVersion = Memory_Version.eAC2000_Platinum_3_18 OrElse m_objTablesConfigurator.MemoryVersion = Memory_Version.eAC2000_Platinum_3_19) Then
            'V 3.18 & V3.19
            Select Case m_enumControllerType
                Case ControllerType.AC2000_Breeder, ControllerType.PlatinumBreeder
                    Dim dicKeys_Eggs As New Dictionary(Of Integer, MainScreenParametersKeys)
                    intListIndex = 1
                    Dim intNumOfDevicesToRead_Eggs As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter")
                    ' Egg counter keys start at 109, so 2 counters map 1→109 and 2→110.
                    For intCounter As MainScreenParametersKeys = 109 To 109 + intNumOfDevicesToRead_Eggs - 1
                        dicKeys_Eggs.Add(intListIndex, intCounter)
                        intListIndex += 1
                    Next
                    For Each intListIndex In dicKeys_Eggs.Keys
                        m_objMainScreenParametersManager.UpdateItemValueByKey(dicKeys_Eggs(intListIndex), m_objMain_Screen.DeviceValue("EggCounter", intListIndex), m_intControllerNumber)
                    Next
                    DisposeObject(dicKeys_Eggs)
                    intListIndex = 1
                    ' The reset is needed because the For Each above leaves intListIndex at the
                    ' last key; only the first ammonia sensor is read.
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
                Case Else
                    intListIndex = 1
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
            End Select
        ElseIf CBool(m_objTablesConfigurator.MemoryVersion = Memory_Version.eAC2000_Platinum_3_20 OrElse m_objTablesConfigurator.MemoryVersion = Memory_Version.eAC2000_Platinum_3_21) Then
            'V 3.20 & V3.21
            Select Case m_enumControllerType
                ' Versions 3.20 and 3.21 handle breeders the same way as 3.18 and 3.19.
                Case ControllerType.AC2000_Breeder, ControllerType.PlatinumBreeder
                    Dim dicKeys_Eggs As New Dictionary(Of Integer, MainScreenParametersKeys)
                    intListIndex = 1
                    Dim intNumOfDevicesToRead_Eggs As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter")
                    For intCounter As MainScreenParametersKeys = 109 To 109 + intNumOfDevicesToRead_Eggs - 1
                        dicKeys_Eggs.Add(intListIndex, intCounter)
                        intListIndex += 1
                    Next
                    For Each intListIndex In dicKeys_Eggs.Keys
                        m_objMainScreenParametersManager.UpdateItemValueByKey(dicKeys_Eggs(intListIndex), m_objMain_Screen.DeviceValue("EggCounter", intListIndex), m_intControllerNumber)
                    Next
                    DisposeObject(dicKeys_Eggs)
                    intListIndex = 1
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
                ' Layer_LT and PlatinumPigs also read the first feed-area sensor here, but no egg
                ' counters.
                Case ControllerType.AC2000_Layer_LT, ControllerType.PlatinumPigs
                    intListIndex = 1
                    FeedAreaSensor = m_objMain_Screen.DeviceValue("FeedArea", intListIndex)
                    If FeedAreaSensor = "" Then FeedAreaSensor = "- - -"
                    intListIndex = 1
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
                Case Else
                    intListIndex = 1
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
            End Select
        Else
            'V 3.23 & higher
            Select Case m_enumControllerType
                ' From version 3.23, layers as well as breeders read egg counters before the
                ' ammonia sensor.
                Case ControllerType.AC2000_Layer_LT, ControllerType.AC2000_Breeder, ControllerType.PlatinumBreeder, CType(1113, ControllerType)
                    Dim dicKeys_Eggs As New Dictionary(Of Integer, MainScreenParametersKeys)
                    intListIndex = 1
                    Dim intNumOfDevicesToRead_Eggs As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter")
                    For intCounter As MainScreenParametersKeys = 109 To 109 + intNumOfDevicesToRead_Eggs - 1
                        dicKeys_Eggs.Add(intListIndex, intCounter)
                        intListIndex += 1
                    Next
                    For Each intListIndex In dicKeys_Eggs.Keys
                        m_objMainScreenParametersManager.UpdateItemValueByKey(dicKeys_Eggs(intListIndex), m_objMain_Screen.DeviceValue("EggCounter", intListIndex), m_intControllerNumber)
                    Next
                    DisposeObject(dicKeys_Eggs)
                    intListIndex = 1
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
                    ' The feed-area sensor is read only when the controller type is Layer_LT or
                    ' PlatinumPigs.
                    If m_enumControllerType = ControllerType.AC2000_Layer_LT Or m_enumControllerType = ControllerType.PlatinumPigs Then
                        intListIndex = 1
                        FeedAreaSensor = m_objMain_Screen.DeviceValue("FeedArea", intListIndex)
                        If FeedAreaSensor = "" Then FeedAreaSensor = "- - -"
                    End If
                Case Else
                    intListIndex = 1
                    AmoniaLevel = m_objMain_Screen.DeviceValue("Ammonia", intListIndex)
                    If AmoniaLevel = "" Then AmoniaLevel = "- - -"
            End Select
        End If
        ' dicKeys is released only after every branch, since all of them share the same local.
        DisposeObject(dicKeys)
    End Sub
    ''' <summary>
    ''' Pushes combined status strings in the form "treatment / average": treatment "On" with
    ''' average "65" becomes "On / 65". The CO2 line is built the same way from the treatment and
    ''' the first CO2 sensor's value.
    ''' </summary>
    Protected Sub ParseMainScreenStatusFlags()
        Dim intListIndex As Integer = 1
        intListIndex = 1
        Hum_Avg = m_objMain_Screen.Humidity_avg
        Hum_Treatment = m_objMain_Screen.HumidityTreatment
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Humidity_Treatment, Hum_Treatment & " / " & Hum_Avg, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cool_Pad_Flush, m_objMain_Screen.CoolPadFlush, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Nipple_Flush, m_objMain_Screen.NippleFlush, m_intControllerNumber)

        intListIndex = 1
        ' Only the first CO2 sensor feeds the display; an empty reading becomes "- - -" before it
        ' is joined with the treatment.
        CO2Level = m_objMain_Screen.DeviceValue("CO2", intListIndex)
        If CO2Level = "" Then CO2Level = "- - -"

        CO2_Treatment = m_objMain_Screen.CO2Treatment
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2_Treatment, CO2_Treatment & " / " & CO2Level, m_intControllerNumber)

    End Sub

    ''' <summary>
    ''' Update Feeders Values
    ''' </summary>
    Private Sub UpdateFeedersValue()
        ' Silo display keys start at 101. Advanced feed maps eight of them (101–108), while
        ' standard feed maps four (101–104) and also caps the silo count at 4, so dicKeys(index)
        ' below stays inside the map.
        Dim dicKeys As New Dictionary(Of Integer, MainScreenParametersKeys)
        Dim intListIndex As Integer = 1
        Dim strCurrentFeederValue As String
        Dim shtNumOfDevicesToRead As Short = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo")
        If m_objTablesConfigurator.AdvanceFeed = True Then
            For intCounter As MainScreenParametersKeys = 101 To 108
                dicKeys.Add(intListIndex, intCounter)
                intListIndex += 1
            Next
        Else
            For intCounter As MainScreenParametersKeys = 101 To 104
                dicKeys.Add(intListIndex, intCounter)
                intListIndex += 1
            Next
            If shtNumOfDevicesToRead > 4 Then
                shtNumOfDevicesToRead = 4
            End If
        End If
        ' FeedInventory is filled with zeros only when it is empty, sized to the silo count at
        ' that moment, so the indexed writes below have slots to write into.
        If m_objTablesConfigurator.FeedInventory.Count = 0 Then
            For i As Byte = 1 To shtNumOfDevicesToRead
                m_objTablesConfigurator.FeedInventory.add(0)
            Next
        End If

        ' Silo indexes are 1-based for SiloValue and dicKeys, while FeedInventory is 0-based,
        ' hence intSiloIndex - 1.
        For intSiloIndex As Byte = 1 To shtNumOfDevicesToRead
            ' The inventory receives the raw reading; only the displayed copy has "-1" replaced by
            ' "----".
            m_objTablesConfigurator.FeedInventory(intSiloIndex - 1) = m_objMain_Screen.SiloValue(intSiloIndex)
            strCurrentFeederValue = m_objMain_Screen.SiloValue(intSiloIndex)
            If strCurrentFeederValue = "-1" Then
                strCurrentFeederValue = "----"
            End If
            ' The Byte silo index is used as the Integer key, so silo 1 updates key 101.
            m_objMainScreenParametersManager.UpdateItemValueByKey(dicKeys(intSiloIndex), strCurrentFeederValue, m_intControllerNumber)
        Next
        ' The key map is released after every silo has been pushed.
        DisposeObject(dicKeys)
    End Sub

#End Region

End Class
