' Maps a settings table between the shared conversion buffer conv_buf and a settings structure,
' field by field, in a fixed order. CopyData stores the data direction and then calls the Copy
' helpers one after another. Each helper receives the same index by reference, so each one
' continues from where the previous one stopped. Table_Version, the smart type, the analog output
' functions and the controller minor version decide which Triac and variable fan layouts are
' included. InitializeTable builds the localized captions and sensor choices, and the constructor
' sets the table command and record size.
Imports System.Drawing.Printing
Imports Velvono
Imports Velvono.Common
Imports DalnoMex
Imports System.Drawing.Design
Imports System.Enum
Imports Velvono.Com

Partial Public Class Settings
    Inherits cSmartTable

    Private Const ParamNameColumn As Byte = 2
    ''' <summary>
    ''' Holds every value moved through conv_buf; each Copy helper reads or writes its own
    ''' sub-structure here.
    ''' </summary>
    Dim m_structSettings As New structSettings
    Dim m_dgt As datagridTable

    Protected header_rows() As Byte
    Protected header_rows_list As New List(Of Integer)
    Protected combo_rows As New List(Of Object)
    Protected Decimal_rows As New List(Of Object)
    ''' <summary>
    ''' Holds FromDeviceToTable until CopyData stores the caller's direction. The Copy helpers read
    ''' this field instead of taking a direction, so a helper called directly uses the last stored
    ''' direction.
    ''' </summary>
    Dim m_enumDataDirection As DataDirection = DataDirection.FromDeviceToTable
    Private m_intHeaderRowIndex As Integer
    Private m_intRowIndex As Integer = 0
    Private m_intDecimalRowIndex As Integer
    Private m_intMinValue, m_intMaxValue, m_intValue As Object
    ''' <summary>
    ''' Choices for the sensor selection combo. InitializeTable fills it with three entries, or four
    ''' when the third sensor works as a temperature sensor.
    ''' </summary>
    Private m_listStrSensor3Combo As New List(Of String)
    Private NUM_OF_ROW_FOR_CYCLE_AND_CURVE As Byte

    Public Sub New()
        ' Sets this table to command 26 with a record size of 1 and turns off enable_send_to.
        m_intTableCommandID = 26
        _ShowColumnsHeader = False '- Setting First Row as headers
        enable_send_to = False
        m_intRecordSize = 1
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Appends Average, Sensor 1 and Sensor 2 to whatever the list already holds, each built
        ' from a language lookup.
        m_listStrSensor3Combo.AddRange({CStr(Language("SM_Average")), CStr(Language("SM_Sensor") & " 1"), CStr(Language("SM_Sensor") & " 2")})
        ' A fourth choice, Sensor 3, is offered only when the third sensor is configured as a
        ' temperature sensor.
        If m_enumTemperatureSensor3Function = TemperatureSensor3Function.AsTemperatureSensor3 Then
            m_listStrSensor3Combo.Add(CType(Language("SM_Sensor") & " 3", String))
        End If
        ' Each caption joins two language lookups with a space, for example the temperature text
        ' followed by the on text.
        m_strTempOn = Language("SM_Temperature") & " " & Language("SM_On")
        m_strTempOff = (Language("SM_Temperature") & " " & Language("SM_Off"))
        m_strFromDay = Language("SM_From") & " " & Language("SM_Day")
        m_strToDay = Language("SM_To") & " " & Language("SM_Day")
        m_strFromTime = Language("SM_From") & " " & Language("SM_Time")
        m_strToTime = Language("SM_To") & " " & Language("SM_Time")
        ' Unit suffixes start with a space and are wrapped in parentheses so they can be appended
        ' to a caption, giving the caption, " (", the degree text and ")".
        m_strDegree = " (" & Language("SM_Degree") & ")"
        m_strSec = " (" & Language("SM_Sec") & ")"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The index starts at 1 and every helper shares it by reference. The order of the calls
        ' below is the buffer layout, so moving, adding or skipping a call shifts every later
        ' field.
        Dim index As Integer = 1
        m_enumDataDirection = data_direction
        ' Triac fields come first only when a TRIAC analog output is present. Otherwise, on the
        ' flat layout, CopyVarFanData passes them to ElementConverterB after the fan fields.
        If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then

            ' Version 1 tables use the flat Triac layout. Later versions use the four-speed layout
            ' for smart types 2, 6 and 8 and the flat layout for every other type.
            Select Case Table_Version
                Case Is = 1
                    CopyTriacData(index)
                Case Else
                    Select Case m_enumSmartType
                        Case 2, 6, 8
                            CopyTriacDataBySpeed(index)
                        Case Else
                            CopyTriacData(index)
                    End Select
            End Select
        End If

        Select Case Table_Version
            Case Is = 1
                CopyVarFanData(index)
            Case Else
                Select Case m_enumSmartType
                    Case 2, 6, 8
                        CopyVarFanDataBySpeed(index)
                        ' The second variable fan block is included only from minor version 5 and
                        ' when m_boolIsTriac is False. At minor 4, for example, the heat data
                        ' follows the first fan block directly. And does not short-circuit, so
                        ' both operands are evaluated.
                        If ControllerVersionMinor >= 5 And m_boolIsTriac = False Then 'a special case for Triac
                            CopyVarFan2DataBySpeed(index)
                        End If
                    Case Else
                        CopyVarFanData(index)
                End Select

        End Select

        ' The remaining blocks follow in the same order for every version and smart type.
        CopyVarHeatData(index)
        CopyMVFansData(index)
        CopyOnOffFansData(index)
        CopyCoolingData(index)
        CopyRoomHeatData(index)
        CopyFloorHeatData(index)
        CopyCurtainData(index)
        CopyNaturalData(index)
        CopyTimerData(index)
        CopyInletData(index)
        CopyLightData(index)

    End Sub

    ''' <summary>
    ''' Flat Triac layout: eight single fields, each converted in the stored direction, with the
    ''' shared index advancing after each one.
    ''' </summary>
    Public Sub CopyTriacData(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.Diff, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.Band_Width, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.MV_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.Volt_Min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.Volt_Max, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.max, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSetting.MV_FromDay, m_enumDataDirection, index)
    End Sub

    ''' <summary>
    ''' Uses the same field order as CopyTriacData, but min and max are four-element arrays, copied
    ''' as all mins and then all maxes. That gives 5 + 4 + 4 + 1 = 14 conversions instead of 8.
    ''' </summary>
    Public Sub CopyTriacDataBySpeed(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.Diff, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.Band_Width, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.MV_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.Volt_Min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.Volt_Max, m_enumDataDirection, index)
        ' Loops from 0 to 3 inclusive, covering four speed slots.
        For i As Byte = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.min(i), m_enumDataDirection, index)
        Next
        For i As Byte = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.max(i), m_enumDataDirection, index)
        Next
        Utilities.ElementConverterA(conv_buf, m_structSettings.TriacSettingBySpeed.MV_FromDay, m_enumDataDirection, index)
    End Sub

    ''' <summary>
    ''' Flat variable fan layout with the same eight-field order as the flat Triac block, applied to
    ''' VarFanSetting.
    ''' </summary>
    Public Sub CopyVarFanData(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.Diff, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.Band_Width, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.MV_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.Volt_Min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.Volt_Max, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.max, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSetting.MV_FromDay, m_enumDataDirection, index)
        ' When there is no TRIAC output, the Triac fields were not converted earlier. They are
        ' handed to ElementConverterB here, after the fan block, with the index but without
        ' conv_buf or the direction.
        If Not m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
            Utilities.ElementConverterB(m_structSettings.TriacSetting.Diff, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.Band_Width, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.MV_Off, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.Volt_Min, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.Volt_Max, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.min, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.max, index)
            Utilities.ElementConverterB(m_structSettings.TriacSetting.MV_FromDay, index)
        End If
    End Sub

    ''' <summary>
    ''' Four-speed variable fan layout with 14 conversions. It has no ElementConverterB step, so on
    ''' smart types 2, 6 and 8 the Triac fields are handled only when a TRIAC output exists.
    ''' </summary>
    Public Sub CopyVarFanDataBySpeed(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.Diff, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.Band_Width, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.MV_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.Volt_Min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.Volt_Max, m_enumDataDirection, index)
        For i As Byte = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.min(i), m_enumDataDirection, index)
        Next
        For i As Byte = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.max(i), m_enumDataDirection, index)
        Next
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFanSettingBySpeed.MV_FromDay, m_enumDataDirection, index)

    End Sub
    ''' <summary>
    ''' Second variable fan with the same 14-conversion layout as CopyVarFanDataBySpeed, applied to
    ''' its own sub-structure. CopyData calls it only right after the first by-speed fan block.
    ''' </summary>
    Public Sub CopyVarFan2DataBySpeed(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.Diff, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.Band_Width, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.MV_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.Volt_Min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.Volt_Max, m_enumDataDirection, index)
        For i As Byte = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.min(i), m_enumDataDirection, index)
        Next
        For i As Byte = 0 To 3
            Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.max(i), m_enumDataDirection, index)
        Next
        Utilities.ElementConverterA(conv_buf, m_structSettings.VarFan2SettingBySpeed.MV_FromDay, m_enumDataDirection, index)

    End Sub

    ''' <summary>
    ''' Variable heat has separate on and off differentials and places Sensor between the voltage
    ''' limits and min/max, for eight conversions in total.
    ''' </summary>
    Public Sub CopyVarHeatData(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.Diff_On, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.Diff_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.Band_Width, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.Volt_Min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.Volt_Max, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.Sensor, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.min, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.VariableHeatsetting.max, m_enumDataDirection, index)
    End Sub

    Public Sub CopyMVFansData(ByRef index As Integer)
        ' Two MV fans with four fields each, copied fan by fan: fan 0's four fields, then fan 1's,
        ' for eight conversions.
        For i = 0 To 1
            Utilities.ElementConverterA(conv_buf, m_structSettings.MvFanSetting(i).MV_Off, m_enumDataDirection, index)
            Utilities.ElementConverterA(conv_buf, m_structSettings.MvFanSetting(i).TemperatureOn, m_enumDataDirection, index)
            Utilities.ElementConverterA(conv_buf, m_structSettings.MvFanSetting(i).TemperatureOff, m_enumDataDirection, index)
            Utilities.ElementConverterA(conv_buf, m_structSettings.MvFanSetting(i).FromDay, m_enumDataDirection, index)
        Next
    End Sub

    Public Sub CopyOnOffFansData(ByRef index As Integer)
        ' Eight on/off fans with an on and an off temperature each, copied fan by fan, for 16
        ' conversions.
        For i = 0 To 7
            Utilities.ElementConverterA(conv_buf, m_structSettings.OnOffFanSetting(i).Temp_On, m_enumDataDirection, index)
            Utilities.ElementConverterA(conv_buf, m_structSettings.OnOffFanSetting(i).Temp_Off, m_enumDataDirection, index)
        Next
    End Sub

    ''' <summary>
    ''' Cooling has on and off temperatures, a humidity limit and on and off seconds, for five
    ''' conversions.
    ''' </summary>
    Public Sub CopyCoolingData(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.CoolingSetting.Temp_On, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.CoolingSetting.Temp_Off, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.CoolingSetting.To_Hum, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.CoolingSetting.On_Sec, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.CoolingSetting.Off_Sec, m_enumDataDirection, index)

    End Sub

    ''' <summary>
    ''' Room heat carries only an on and an off temperature, for two conversions.
    ''' </summary>
    Public Sub CopyRoomHeatData(ByRef index As Integer)
        Utilities.ElementConverterA(conv_buf, m_structSettings.RoomHeatSetting.Temp_On, m_enumDataDirection, index)
        Utilities.ElementConverterA(conv_buf, m_structSettings.RoomHeatSetting.Temp_Off, m_enumDataDirection, index)
    End Sub

End Class
