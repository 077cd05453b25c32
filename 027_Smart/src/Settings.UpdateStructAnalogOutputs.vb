' Copies values edited in a settings grid back into the in-memory settings structure
' m_structSettings, covering the analog-output groups and the other control groups in turn.
' UpdateStruct is the single entry point: it picks the flat or per-speed readers for the TRIAC and
' variable-fan groups from the table version and smart type, then calls the remaining group
' updaters in a fixed order. Each updater reads named grid cells through GetValueFromGridByName,
' handing it the field's current value, and stores the result in the matching field. The updaters
' share m_structSettings and the output-function list m_listEnumAnalogOutputsFunctions, and any
' exception is logged rather than passed to the caller.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class Settings
    Inherits cSmartTable

#Region "Variables"

#End Region

#Region "Constructors"


#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Table_Version 1 always takes the flat TRIAC and fan readers, whatever the smart type. Any
    ''' other version takes the per-speed readers only for the three vertical types listed and the
    ''' flat readers otherwise. For example, version 3 with eVERTICAL_SUPRA, ControllerVersionMinor
    ''' 6 and m_boolIsTriac False fills TriacSettingBySpeed, VarFanSettingBySpeed and
    ''' VarFan2SettingBySpeed. With minor version 5, the second fan is skipped. None of the updaters
    ''' in this file reads dg_display or AbortTransmit; both are only passed along.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            Select Case MyClass.Table_Version
                Case 1
                    UpdateTRIACStruct(dg_table, dg_display, AbortTransmit)
                    UpdateVarFanStruct(dg_table, dg_display, AbortTransmit)
                Case Else
                    Select Case m_enumSmartType
                        Case DalnoMex.SmartType.eVERTICAL_SUPRA _
                         , DalnoMex.SmartType.eVERTICAL_IMPULSE_3ANALOG _
                         , DalnoMex.SmartType.eVERTICAL_APOLLO7_SINGLE_TRIAC
                            UpdateTRIACStructBySpeed(dg_table, dg_display, AbortTransmit)
                            UpdateVarFanStructBySpeed(dg_table, dg_display, AbortTransmit)
                            ' The second variable fan is read only when both conditions hold:
                            ' minor version 6 or later, and m_boolIsTriac False.
                            If (MyClass.ControllerVersionMinor >= 6) And (Not m_boolIsTriac) Then
                                UpdateVarFan2StructBySpeed(dg_table, dg_display, AbortTransmit)
                            End If
                        Case Else
                            UpdateTRIACStruct(dg_table, dg_display, AbortTransmit)
                            UpdateVarFanStruct(dg_table, dg_display, AbortTransmit)
                    End Select
            End Select
            ' These updaters run for every version and smart type, after the fan-struct choice
            ' above, in this fixed order.
            UpdateInletStruct(dg_table, dg_display, AbortTransmit)
            UpdateVarHeatStruct(dg_table, dg_display, AbortTransmit)
            UpdateFloorHeatStruct(dg_table, dg_display, AbortTransmit)
            UpdateRoomHeatStruct(dg_table, dg_display, AbortTransmit)
            UpdateMVFanStruct(dg_table, dg_display, AbortTransmit)

            UpdateTimerStruct(dg_table, dg_display, AbortTransmit)
            UpdateCoolingStruct(dg_table, dg_display, AbortTransmit)
            UpdateOnOffFavStruct(dg_table, dg_display, AbortTransmit)

            ' Only versions 1 and 2 use the older curtain layout; every other version value,
            ' including 0, goes to UpdateCurtainStructVer3.
            Select Case MyClass.Table_Version
                Case 1, 2
                    UpdateCurtainStruct(dg_table, dg_display, AbortTransmit)
                Case Else
                    UpdateCurtainStructVer3(dg_table, dg_display, AbortTransmit)
            End Select
            UpdateNaturalStruct(dg_table, dg_display, AbortTransmit)
            UpdateLightStruct(dg_table, dg_display, AbortTransmit)

        Catch ex As Exception
            ' An exception in any updater stops the ones after it, but fields already assigned
            ' keep their new values, so the struct can end up partly updated. The error is written
            ' to file with the controller ID and table command ID, and UpdateStruct returns
            ' normally.
            WriteErrorToFile("", "", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Flat TRIAC reader, used for version 1 tables and for non-vertical types. It returns without
    ''' touching the struct when TRIAC is not among the configured output functions.
    ''' </summary>
    Private Sub UpdateTRIACStruct(ByRef dg_table As datagridTable, _
                                    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Not m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
            Exit Sub
        End If

        ' Only the three differential fields (Diff, Band_Width, MV_Off) pass through
        ' DiffToTransmit before being stored; the other fields keep the grid value as read.
        m_structSettings.TriacSetting.Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "TriacSetting.Diff", , , m_structSettings.TriacSetting.Diff))
        m_structSettings.TriacSetting.Band_Width = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "TriacSetting.Band_Width", , , m_structSettings.TriacSetting.Band_Width))
        m_structSettings.TriacSetting.MV_Off = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "TriacSetting.MV_Off", , , m_structSettings.TriacSetting.MV_Off))
        m_structSettings.TriacSetting.min = GetValueFromGridByName(dg_table, "TriacSetting.min", , , m_structSettings.TriacSetting.min)
        m_structSettings.TriacSetting.max = GetValueFromGridByName(dg_table, "TriacSetting.max", , , m_structSettings.TriacSetting.max)

        m_structSettings.TriacSetting.MV_FromDay = GetValueFromGridByName(dg_table, "TriacSetting.MV_FromDay", , , m_structSettings.TriacSetting.MV_FromDay)
        m_structSettings.TriacSetting.Volt_Min = GetValueFromGridByName(dg_table, "TriacSetting.Volt_Min", , , m_structSettings.TriacSetting.Volt_Min)
        m_structSettings.TriacSetting.Volt_Max = GetValueFromGridByName(dg_table, "TriacSetting.Volt_Max", , , m_structSettings.TriacSetting.Volt_Max)
    End Sub
    ''' <summary>
    ''' Per-speed TRIAC reader. It reads the same "TriacSetting.*" cell names as the flat reader but
    ''' writes TriacSettingBySpeed, where min and max are arrays rather than single values.
    ''' </summary>
    Private Sub UpdateTRIACStructBySpeed(ByRef dg_table As datagridTable, _
                                    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Not m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC) Then
            Exit Sub
        End If

        m_structSettings.TriacSettingBySpeed.Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "TriacSetting.Diff", , , m_structSettings.TriacSettingBySpeed.Diff))
        m_structSettings.TriacSettingBySpeed.Band_Width = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "TriacSetting.Band_Width", , , m_structSettings.TriacSettingBySpeed.Band_Width))
        m_structSettings.TriacSettingBySpeed.MV_Off = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "TriacSetting.MV_Off", , , m_structSettings.TriacSettingBySpeed.MV_Off))
        ' The index is appended to the cell name, so the cells read are "TriacSetting.min0",
        ' "TriacSetting.min1", and so on up to NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1. Each array slot
        ' gets its own cell and its own current value.
        For intC As Byte = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
            m_structSettings.TriacSettingBySpeed.min(intC) = GetValueFromGridByName(dg_table, "TriacSetting.min" & intC, , , m_structSettings.TriacSettingBySpeed.min(intC))
        Next
        ' The max entries follow the same naming pattern as min, giving "TriacSetting.max0"
        ' onward, over the same index range.
        For intC As Byte = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
            m_structSettings.TriacSettingBySpeed.max(intC) = GetValueFromGridByName(dg_table, "TriacSetting.max" & intC, , , m_structSettings.TriacSettingBySpeed.max(intC))
        Next
        m_structSettings.TriacSettingBySpeed.MV_FromDay = GetValueFromGridByName(dg_table, "TriacSetting.MV_FromDay", , , m_structSettings.TriacSettingBySpeed.MV_FromDay)
        m_structSettings.TriacSettingBySpeed.Volt_Min = GetValueFromGridByName(dg_table, "TriacSetting.Volt_Min", , , m_structSettings.TriacSettingBySpeed.Volt_Min)
        m_structSettings.TriacSettingBySpeed.Volt_Max = GetValueFromGridByName(dg_table, "TriacSetting.Volt_Max", , , m_structSettings.TriacSettingBySpeed.Volt_Max)
    End Sub

    ''' <summary>
    ''' Unlike the TRIAC and inlet readers, this one has no check against the output-function list,
    ''' so it runs whenever UpdateStruct reaches it.
    ''' </summary>
    Private Sub UpdateVarFanStruct(ByRef dg_table As datagridTable, _
                                    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' As with TRIAC, only Diff, Band_Width and MV_Off are passed through DiffToTransmit.
        m_structSettings.VarFanSetting.Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFanSetting.Diff", , , m_structSettings.VarFanSetting.Diff))
        m_structSettings.VarFanSetting.Band_Width = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFanSetting.Band_Width", , , m_structSettings.VarFanSetting.Band_Width))
        m_structSettings.VarFanSetting.MV_Off = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFanSetting.MV_Off", , , m_structSettings.VarFanSetting.MV_Off))
        m_structSettings.VarFanSetting.min = GetValueFromGridByName(dg_table, "VarFanSetting.min", , , m_structSettings.VarFanSetting.min)
        m_structSettings.VarFanSetting.max = GetValueFromGridByName(dg_table, "VarFanSetting.max", , , m_structSettings.VarFanSetting.max)

        m_structSettings.VarFanSetting.MV_FromDay = GetValueFromGridByName(dg_table, "VarFanSetting.MV_FromDay", , , m_structSettings.VarFanSetting.MV_FromDay)
        m_structSettings.VarFanSetting.Volt_Min = GetValueFromGridByName(dg_table, "VarFanSetting.Volt_Min", , , m_structSettings.VarFanSetting.Volt_Min)
        m_structSettings.VarFanSetting.Volt_Max = GetValueFromGridByName(dg_table, "VarFanSetting.Volt_Max", , , m_structSettings.VarFanSetting.Volt_Max)

    End Sub
    ''' <summary>
    ''' Per-speed variable-fan reader. It uses the flat "VarFanSetting.*" cell names, plus indexed
    ''' min/max cells such as "VarFanSetting.min0", and writes VarFanSettingBySpeed.
    ''' </summary>
    Private Sub UpdateVarFanStructBySpeed(ByRef dg_table As datagridTable, _
                                    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_structSettings.VarFanSettingBySpeed.Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFanSetting.Diff", , , m_structSettings.VarFanSettingBySpeed.Diff))
        m_structSettings.VarFanSettingBySpeed.Band_Width = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFanSetting.Band_Width", , , m_structSettings.VarFanSettingBySpeed.Band_Width))
        m_structSettings.VarFanSettingBySpeed.MV_Off = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFanSetting.MV_Off", , , m_structSettings.VarFanSettingBySpeed.MV_Off))
        ' The loop covers indices 0 to NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1, one grid cell per array
        ' slot.
        For intC As Byte = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
            m_structSettings.VarFanSettingBySpeed.min(intC) = GetValueFromGridByName(dg_table, "VarFanSetting.min" & intC, , , m_structSettings.VarFanSettingBySpeed.min(intC))
        Next
        For intC As Byte = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
            m_structSettings.VarFanSettingBySpeed.max(intC) = GetValueFromGridByName(dg_table, "VarFanSetting.max" & intC, , , m_structSettings.VarFanSettingBySpeed.max(intC))
        Next
        m_structSettings.VarFanSettingBySpeed.MV_FromDay = GetValueFromGridByName(dg_table, "VarFanSetting.MV_FromDay", , , m_structSettings.VarFanSettingBySpeed.MV_FromDay)
        m_structSettings.VarFanSettingBySpeed.Volt_Min = GetValueFromGridByName(dg_table, "VarFanSetting.Volt_Min", , , m_structSettings.VarFanSettingBySpeed.Volt_Min)
        m_structSettings.VarFanSettingBySpeed.Volt_Max = GetValueFromGridByName(dg_table, "VarFanSetting.Volt_Max", , , m_structSettings.VarFanSettingBySpeed.Volt_Max)

    End Sub

    ''' <summary>
    ''' Reads the second variable fan from its own "VarFan2Setting.*" cells. UpdateStruct calls it
    ''' only for the vertical types, with minor version 6 or later and m_boolIsTriac False.
    ''' </summary>
    Private Sub UpdateVarFan2StructBySpeed(ByRef dg_table As datagridTable, _
                                    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' This tests the entry at position 2 (the third) of the output-function list, not whether
        ' VAR_FAN appears anywhere in it. If that entry holds another function,
        ' VarFan2SettingBySpeed is left unchanged.
        If m_listEnumAnalogOutputsFunctions(2) = Analog_Outputs.VAR_FAN Then
            m_structSettings.VarFan2SettingBySpeed.Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFan2Setting.Diff", , , m_structSettings.VarFan2SettingBySpeed.Diff))
            m_structSettings.VarFan2SettingBySpeed.Band_Width = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFan2Setting.Band_Width", , , m_structSettings.VarFan2SettingBySpeed.Band_Width))
            m_structSettings.VarFan2SettingBySpeed.MV_Off = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "VarFan2Setting.MV_Off", , , m_structSettings.VarFan2SettingBySpeed.MV_Off))
            ' Indexed cells "VarFan2Setting.min0" onward fill the per-speed min array, followed by
            ' the max array in the next loop.
            For intC As Byte = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
                m_structSettings.VarFan2SettingBySpeed.min(intC) = GetValueFromGridByName(dg_table, "VarFan2Setting.min" & intC, , , m_structSettings.VarFan2SettingBySpeed.min(intC))
            Next
            For intC As Byte = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
                m_structSettings.VarFan2SettingBySpeed.max(intC) = GetValueFromGridByName(dg_table, "VarFan2Setting.max" & intC, , , m_structSettings.VarFan2SettingBySpeed.max(intC))
            Next
            m_structSettings.VarFan2SettingBySpeed.MV_FromDay = GetValueFromGridByName(dg_table, "VarFan2Setting.MV_FromDay", , , m_structSettings.VarFan2SettingBySpeed.MV_FromDay)
            m_structSettings.VarFan2SettingBySpeed.Volt_Min = GetValueFromGridByName(dg_table, "VarFan2Setting.Volt_Min", , , m_structSettings.VarFan2SettingBySpeed.Volt_Min)
            m_structSettings.VarFan2SettingBySpeed.Volt_Max = GetValueFromGridByName(dg_table, "VarFan2Setting.Volt_Max", , , m_structSettings.VarFan2SettingBySpeed.Volt_Max)
        End If
    End Sub


    ''' <summary>
    ''' Inlet reader, skipped when INLET is not among the configured output functions. None of its
    ''' fields passes through DiffToTransmit: opening limits, Fan2_Pos and the voltage range are all
    ''' stored as read from the grid.
    ''' </summary>
    Private Sub UpdateInletStruct(ByRef dg_table As datagridTable, _
                                    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Not m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.INLET) Then
            Exit Sub
        End If

        m_structSettings.InletSetting.Min_Open = GetValueFromGridByName(dg_table, "InletSetting.Min_Open", , , m_structSettings.InletSetting.Min_Open)
        m_structSettings.InletSetting.Max_Open = GetValueFromGridByName(dg_table, "InletSetting.Max_Open", , , m_structSettings.InletSetting.Max_Open)

        m_structSettings.InletSetting.Fan2_Pos = GetValueFromGridByName(dg_table, "InletSetting.Fan2_Pos", , , m_structSettings.InletSetting.Fan2_Pos)
        m_structSettings.InletSetting.Volt_Min = GetValueFromGridByName(dg_table, "InletSetting.Volt_Min", , , m_structSettings.InletSetting.Volt_Min)
        m_structSettings.InletSetting.Volt_Max = GetValueFromGridByName(dg_table, "InletSetting.Volt_Max", , , m_structSettings.InletSetting.Volt_Max)

    End Sub

#End Region

#Region "Private Functions"

#End Region


End Class
