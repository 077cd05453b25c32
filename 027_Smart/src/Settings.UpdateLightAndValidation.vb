' Validates values a user types into the settings grid, and copies the five light periods from the
' grid into m_structSettings. ValueValidation reverts blank or non-numeric input from help_array,
' which holds the last accepted value of each cell. It splits the row's dotted name into a struct
' and a parameter, then hands off to a per-struct validator. That validator sets the shared bounds
' m_intMinValue and m_intMaxValue from the live m_intValue, and may also rewrite a related row.
' ValueValidation then checks the range and either reverts the cell or commits it to help_array.
Imports DalnoMex.Utilities
Imports DalnoMex

Partial Public Class Settings
    Inherits cSmartTable

    ''' <summary>
    ''' Reads the five light periods from the grid into m_structSettings, but only when the LIGHT device
    ''' group exists. Each time is looked up by its grid name, and the value currently stored is passed
    ''' along with the lookup.
    ''' </summary>
    Private Sub UpdateLightStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If m_objDeviceManager.DeviceGroupExist(DevicesGroups.LIGHT, -1) Then
            With m_structSettings
                ' Grid names carry one-based suffixes #1 to #5 that map to array slots 0 to 4, so
                ' each row name's number is one more than its LightSetting index.
                .LightSetting(0).FromTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.FromTime#1", 0, 0, .LightSetting(0).FromTime))
                .LightSetting(0).ToTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.ToTime#1", 0, 0, .LightSetting(0).ToTime))
                .LightSetting(1).FromTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.FromTime#2", 0, 0, .LightSetting(1).FromTime))
                .LightSetting(1).ToTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.ToTime#2", 0, 0, .LightSetting(1).ToTime))
                .LightSetting(2).FromTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.FromTime#3", 0, 0, .LightSetting(2).FromTime))
                .LightSetting(2).ToTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.ToTime#3", 0, 0, .LightSetting(2).ToTime))
                .LightSetting(3).FromTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.FromTime#4", 0, 0, .LightSetting(3).FromTime))
                .LightSetting(3).ToTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.ToTime#4", 0, 0, .LightSetting(3).ToTime))
                .LightSetting(4).FromTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.FromTime#5", 0, 0, .LightSetting(4).FromTime))
                .LightSetting(4).ToTime = FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "LightSetting.ToTime#5", 0, 0, .LightSetting(4).ToTime))

            End With
        End If
    End Sub
    ''' <summary>
    ''' The order is fixed: clear the bounds, reject bad input, parse the name, let a validator set
    ''' the bounds, then do the range check. Validators rely on m_intValue already holding the
    ''' edited cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim parameterIndex As Integer
        ' The bounds are reset on every call so none leak from an earlier cell. Parameters that no
        ' validator handles are checked against 0 to 0.
        m_intMinValue = 0
        m_intMaxValue = 0
        m_intValue = dg_table(RowIndex, columnIndex)

        ' Empty input is not an error here; the cell just gets back its last accepted value from
        ' help_array.
        If m_intValue.ToString = "" Then
            dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
            Exit Sub
        End If
        ' Combo rows leave before the numeric checks, so their help_array entry is not updated
        ' here.
        If row_is_combo(RowIndex, combo_rows) Then Exit Sub
        ' Failing either the minus check or the numeric check reverts the cell, the same way as
        ' empty input.
        If CheckMinus(m_intValue) = False Or IsNumeric(m_intValue) = False Then
            dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
            Exit Sub
        End If

        Dim paramName As String, structName As String
        ' Column 2 holds a dotted name. For example, "LightSetting.FromTime#3" gives structName
        ' "LightSetting" and paramName "FromTime#3". A name without a dot cannot supply element
        ' (1).
        structName = dg_table(RowIndex, 2).ToString.Split(".")(0)
        paramName = dg_table(RowIndex, 2).ToString.Split(".")(1)
        ' Only these five structs carry an indexed suffix: "FromTime#3" becomes parameterIndex 3
        ' and paramName "FromTime". For other structs, paramName keeps its full text.
        If structName = "MvFanSetting" OrElse structName = "OnOffFanSetting" OrElse structName = "CurtainSetting" OrElse structName = "LightSetting" OrElse structName = "TimerSetting" Then
            parameterIndex = CInt(paramName.Substring(paramName.IndexOf("#") + 1))
            paramName = paramName.Substring(0, paramName.IndexOf("#"))
        End If
        ' Structs not listed here set no bounds, so the later check runs against 0 to 0. Only the
        ' MvFan, OnOffFan and Curtain validators receive parameterIndex.
        Select Case structName
            Case "TriacSetting", "VarFanSetting", "VarFan2Setting"
                ValidateVarFanSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "VariableHeatsetting"
                ValidateVariableHeatSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "MvFanSetting"
                ValidateMVFanSetting(structName, paramName, parameterIndex, RowIndex, columnIndex, dg_table)
            Case "OnOffFanSetting"
                ValidateOnOffFanSetting(structName, paramName, parameterIndex, RowIndex, columnIndex, dg_table)
            Case "CoolingSetting"
                ValidateCoolingSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "Room_Heat"
                ValidateRoomHeatSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "FloorHeatSetting"
                ValidateFloorHeatSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "CurtainSetting"
                ValidateCurtainSetting(structName, paramName, parameterIndex, RowIndex, columnIndex, dg_table)
            Case "Natural"
                ValidateNaturalSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "InletSetting"
                ValidateInletSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "TimerSetting"
                ValidateTimerSetting(structName, paramName, RowIndex, columnIndex, dg_table)
            Case "LightSetting"
                ValidateLightSetting(structName, paramName, RowIndex, columnIndex, dg_table)
        End Select

        ' Time parameters and TriacVarSpeedFrom skip the generic range check, so this method
        ' neither reverts them nor commits them to help_array.
        If paramName <> "FromTime" AndAlso paramName <> "ToTime" AndAlso paramName <> "Time" AndAlso paramName <> "TriacVarSpeedFrom" Then
            'Check Min Max
            If CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) = False Then
                ShowMinMaxMsg(Language("Smart_Msg0"), m_intMinValue, m_intMaxValue)
                dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
            Else
                ' Only values that pass the check become the new fallback for later reverts.
                help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the range limits for triac and variable-fan rows. Diff and MV_Off are kept in order by
    ''' copying a value between rows two apart, which assumes MV_Off sits two rows below Diff.
    ''' </summary>
    Private Sub ValidateVarFanSetting(ByVal structName As String, ByVal ParameterName As String, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case ParameterName
            Case "Diff"
                m_intMaxValue = DiffToView(20)
                m_intMinValue = DiffToView(-9.9)
                ' If the new Diff drops below the stored MV_Off, MV_Off is pulled down to match
                ' and committed. Example: Diff 3 with MV_Off 5 leaves both at 3.
                If GetValueFromGridByName(dg_table, structName & ".MV_Off", 0, 0, Nothing) > m_intValue Then
                    dg_table((RowIndex + 2), columnIndex) = dg_table(RowIndex, columnIndex)
                    help_array(RowIndex + 2, columnIndex) = dg_table(RowIndex + 2, columnIndex)
                End If
            Case "Band_Width"
                m_intMaxValue = 20
                m_intMinValue = 0
            Case "MV_Off"
                m_intMinValue = DiffToView(-20)
                ' The stored Diff is MV_Off's upper bound, so a change to Diff narrows what MV_Off
                ' will accept.
                m_intMaxValue = GetValueFromGridByName(dg_table, structName & ".diff", 0, 0, Nothing)
                ' When out of range, the cell is reverted and this method exits. ValueValidation's
                ' later range check sees the same unchanged m_intValue and bounds, so it still
                ' shows the range message.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) = True Then
                    If Val(m_intValue) > GetValueFromGridByName(dg_table, structName & ".Diff", 0, 0, Nothing) Then
                        ' If the value is above Diff, it is overwritten with the Diff row two rows
                        ' up and committed.
                        dg_table(RowIndex, columnIndex) = dg_table((RowIndex - 2), columnIndex)
                        help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex)
                    End If
                Else
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Exit Sub
                End If
            ' Each min is capped by its matching max, and each max (below) is floored by its min,
            ' so every pair stays ordered. Example: with max1 at 80, min1 accepts 0 to 80.
            Case "min"
                m_intMaxValue = CInt(GetValueFromGridByName(dg_table, structName & ".max", 0, 0, Nothing))
                m_intMinValue = 0
            Case "min0"
                m_intMaxValue = CInt(GetValueFromGridByName(dg_table, structName & ".max0", 0, 0, Nothing))
                m_intMinValue = 0
            Case "min1"
                m_intMaxValue = CInt(GetValueFromGridByName(dg_table, structName & ".max1", 0, 0, Nothing))
                m_intMinValue = 0
            Case "min2"
                m_intMaxValue = CInt(GetValueFromGridByName(dg_table, structName & ".max2", 0, 0, Nothing))
                m_intMinValue = 0
            Case "min3"
                m_intMaxValue = CInt(GetValueFromGridByName(dg_table, structName & ".max3", 0, 0, Nothing))
                m_intMinValue = 0
            Case "max"
                m_intMaxValue = 100
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".min", 0, 0, Nothing))
            Case "max0"
                m_intMaxValue = 100
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".min0", 0, 0, Nothing))
            Case "max1"
                m_intMaxValue = 100
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".min1", 0, 0, Nothing))
            Case "max2"
                m_intMaxValue = 100
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".min2", 0, 0, Nothing))
            Case "max3"
                m_intMaxValue = 100
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".min3", 0, 0, Nothing))
            ' MV_FromDay accepts 0 to 999; the volt limits below accept 0 to 10.
            Case "MV_FromDay"
                m_intMaxValue = 999
                m_intMinValue = 0
            Case "Volt_Min", "Volt_Max"
                m_intMaxValue = 10
                m_intMinValue = 0
        End Select
    End Sub

    ''' <summary>
    ''' Sets the range limits for inlet rows. Min_Open is capped at Max_Open, and Fan2_Pos must not
    ''' be below Max_Open.
    ''' </summary>
    Private Sub ValidateInletSetting(ByVal structName As String, ByVal ParameterName As String, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case ParameterName
            Case "Min_Open"
                m_intMaxValue = CInt(GetValueFromGridByName(dg_table, structName & ".Max_Open", 0, 0, Nothing))
                m_intMinValue = 0
            Case "Max_Open"
                m_intMaxValue = 100
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".Min_Open", 0, 0, Nothing))
                ' A valid Max_Open above Fan2_Pos raises Fan2_Pos, one row down, to the same value
                ' and commits it. Example: Max_Open 70 with Fan2_Pos 60 sets Fan2_Pos to 70.
                If CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    If Val(m_intValue) > CInt(GetValueFromGridByName(dg_table, structName & ".Fan2_Pos", 0, 0, Nothing)) Then
                        dg_table((RowIndex + 1), columnIndex) = m_intValue
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex)
                    End If
                End If
            Case "Fan2_Pos"
                m_intMaxValue = 100
                ' Fan2_Pos's lower bound is the stored Max_Open, the same ordering that the
                ' Max_Open case enforces from the other side.
                m_intMinValue = CInt(GetValueFromGridByName(dg_table, structName & ".Max_Open", 0, 0, Nothing))
            Case "Volt_Min", "Volt_Max"
                m_intMaxValue = 10
                m_intMinValue = 0
        End Select
    End Sub

End Class
