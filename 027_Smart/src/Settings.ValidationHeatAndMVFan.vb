' Validates edits to heating and MV fan parameters in a settings grid. Each routine selects on the
' parameter name and sets the allowed range in m_intMinValue and m_intMaxValue. For paired on/off
' values it also checks m_intValue against that range; on failure it reverts the cell from
' help_array, otherwise it moves the adjacent partner row so the pair keeps a 0.2 gap. Every cell
' written here is copied into help_array, so a later revert restores the last accepted value. The
' off value must sit directly below its on value in the grid.
Imports DalnoMex
Partial Public Class Settings
    Inherits cSmartTable

    Private Sub ValidateVariableHeatSetting(ByVal structName As String, ByVal ParameterName As String, _
                                            ByVal RowIndex As Integer, ByVal columnIndex As Integer, _
                                            ByRef dg_table As datagridTable)
        Select Case ParameterName
            Case "min"
                ' The upper bound of min is the struct's current max, so min can never be set
                ' above max; for min and max only the range fields are set here.
                m_intMaxValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".max", 0, 0, Nothing))
                m_intMinValue = 0


            Case "max"
                m_intMaxValue = 100
                ' Mirror of the min case: max may not drop below the struct's current min.
                m_intMinValue = CInt(Utilities.GetValueFromGridByName(dg_table, structName & ".min", 0, 0, Nothing))
            Case "Diff_On"
                m_intMinValue = DiffToView(-9.9F)
                m_intMaxValue = DiffToView(19.8F)

                ' When the value is out of range the else branch restores the cell from help_array
                ' and leaves without touching the partner row.
                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' Diff_Off is expected in the row directly below. Example: Diff_Off is 2.0 and
                    ' the cell is edited to 1.9; 1.9 > 1.8, so the row below becomes Format(1.9 +
                    ' 0.2, "0.0"), which is "2.1".
                    If (Val(m_intValue) > Utilities.GetValueFromGridByName(dg_table, structName & ".Diff_Off", 0, 0, Nothing) - 0.2) Then
                        'in this point u need to change the down gap
                        dg_table(RowIndex + 1, columnIndex, -1) = Format((dg_table(RowIndex, columnIndex, -1) + 0.2), "0.0")
                        ' Keep help_array in step with the grid so a later out-of-range edit of
                        ' that row reverts to this value.
                        help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                    End If
                Else
                    ' Revert to the last accepted value; Exit Sub skips the rest of the method.
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If
            Case "Diff_Off"
                m_intMinValue = DiffToView(-9.7F)
                m_intMaxValue = DiffToView(20.0F)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' Diff_Off is expected directly below Diff_On, so the partner is RowIndex - 1.
                    ' Example: Diff_On is 2.0 and Diff_Off is edited to 2.1; 2.1 < 2.2, so Diff_On
                    ' is pushed down to 2.1 - 0.2.
                    If (Val(m_intValue) < Utilities.GetValueFromGridByName(dg_table, structName & ".Diff_On", 0, 0, Nothing) + 0.2) Then
                        'in this point u need to change the down gap
                        dg_table(RowIndex - 1, columnIndex, -1) = Format((dg_table(RowIndex, columnIndex, -1) - 0.2), "0.0")
                        help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                    End If
                Else
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If

            ' These parameters only get fixed ranges; no partner row is adjusted.
            Case "Band_Width"
                m_intMaxValue = 20
                m_intMinValue = 0
            Case "Volt_Min", "Volt_Max"
                m_intMaxValue = 10
                m_intMinValue = 0
        End Select
    End Sub

    Private Sub ValidateFloorHeatSetting(ByVal structName As String, ByVal ParameterName As String, _
                                            ByVal RowIndex As Integer, ByVal columnIndex As Integer, _
                                            ByRef dg_table As datagridTable)
        Select Case ParameterName
            Case "Temp_On"
                m_intMinValue = DiffToView(-9.9F)
                m_intMaxValue = DiffToView(9.7F)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' The gap is enforced in one of two ways. If the row below is already at or
                    ' under the new value + 0.2, it is set to exactly m_intValue + 0.2; otherwise
                    ' it is set from the cell + 0.2. Example: Temp_Off is 3.0 and Temp_On is
                    ' edited to 2.9; 2.9 > 2.8 and 3.0 <= 3.1, so Temp_Off becomes 3.1.
                    If (Val(m_intValue) > Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_Off", 0, 0, Nothing) - 0.2) Then
                        If dg_table(RowIndex + 1, columnIndex, -1) <= m_intValue + 0.2 Then
                            dg_table(RowIndex + 1, columnIndex, -1) = m_intValue + 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                        Else
                            'in this point u need to change the down gap
                            dg_table(RowIndex + 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) + 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                        End If

                    End If
                Else
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If
            Case "Temp_Off"
                m_intMinValue = DiffToView(-9.7F)
                m_intMaxValue = DiffToView(9.9F)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' Uses <= where the Temp_On case uses >, so equality at exactly the 0.2 gap
                    ' also pushes the partner. Example: Temp_On is 3.0 and Temp_Off is edited to
                    ' 3.2; 3.2 <= 3.2, so Temp_On becomes 3.0.
                    If (Val(m_intValue) <= Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_On", 0, 0, Nothing) + 0.2) Then
                        'in this point u need to change the down gap
                        If dg_table(RowIndex - 1, columnIndex, -1) >= m_intValue - 0.2 Then
                            dg_table(RowIndex - 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) - 0.2
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                        Else
                            dg_table(RowIndex - 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) - 0.2
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)

                        End If

                    End If
                Else
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If
        End Select
    End Sub

    Private Sub ValidateRoomHeatSetting(ByVal structName As String, ByVal ParameterName As String, _
                                            ByVal RowIndex As Integer, ByVal columnIndex As Integer, _
                                            ByRef dg_table As datagridTable)

        Select Case ParameterName
            Case "Temp_On"
                m_intMinValue = DiffToView(-9.9F)
                m_intMaxValue = DiffToView(9.7F)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' Same rule as the floor heat Temp_On case: the Temp_Off row below is raised
                    ' so it stays at least 0.2 above Temp_On.
                    If (Val(m_intValue) > Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_Off", 0, 0, Nothing) - 0.2) Then
                        If dg_table(RowIndex + 1, columnIndex, -1) <= m_intValue + 0.2 Then
                            dg_table(RowIndex + 1, columnIndex, -1) = m_intValue + 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                        Else
                            'in this point u need to change the down gap
                            dg_table(RowIndex + 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) + 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                        End If
                    End If
                Else
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If
            Case "Temp_Off"
                m_intMinValue = DiffToView(-9.7F)
                m_intMaxValue = DiffToView(9.9F)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' Same rule as the floor heat Temp_Off case: Temp_On in the row above ends 0.2
                    ' under the new Temp_Off whenever the gap is 0.2 or less.
                    If (Val(m_intValue) <= Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_On", 0, 0, Nothing) + 0.2) Then
                        If dg_table(RowIndex - 1, columnIndex, -1) >= m_intValue - 0.2 Then
                            'in this point u need to change the down gap
                            dg_table(RowIndex - 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) - 0.2
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                        Else
                            dg_table(RowIndex - 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) - 0.2
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                        End If
                    End If
                Else
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If
        End Select
    End Sub

    Private Sub ValidateMVFanSetting(ByVal structName As String, ByVal ParameterName As String, ByVal FanNumber As Integer, _
                                          ByVal RowIndex As Integer, ByVal columnIndex As Integer, _
                                          ByRef dg_table As datagridTable)

        Select Case ParameterName

            ' Only the range is set; 0 to 999 is a plain count with no partner row.
            Case "FromDay"
                m_intMinValue = 0
                m_intMaxValue = 999
            Case "MV_Off"
                m_intMinValue = DiffToView(-20)
                ' The upper bound is read from this fan's own TemperatureOff entry, found by
                ' appending "#" and FanNumber to the name.
                m_intMaxValue = Utilities.GetValueFromGridByName(dg_table, structName & ".TemperatureOff#" & FanNumber, 0, 0, Nothing)

            Case "TemperatureOn"
                m_intMinValue = DiffToView(-20)
                m_intMaxValue = DiffToView(20)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' Here the partner row below must end up at least 0.2 lower than
                    ' TemperatureOn. Example: TemperatureOff#n is 5.0 and TemperatureOn is edited
                    ' to 4.0; 4.0 < 5.2 and 4.0 is not near the bottom, so the row below becomes
                    ' 3.8.
                    If (Val(m_intValue) < Utilities.GetValueFromGridByName(dg_table, structName & ".TemperatureOff#" & FanNumber, 0, 0, Nothing) + 0.2) Then
                        ' Near the lower limit there is no room for a partner 0.2 below. The
                        ' partner is pinned to m_intMinValue and TemperatureOn is lifted to
                        ' m_intMinValue + 0.2 instead.
                        If (dg_table(RowIndex, columnIndex, -1) <= m_intMinValue + 0.2) Then

                            dg_table(RowIndex + 1, columnIndex, -1) = m_intMinValue
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                            dg_table(RowIndex, columnIndex, -1) = m_intMinValue + 0.2
                            help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex, -1)
                        Else
                            dg_table(RowIndex + 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) - 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                        End If
                    Else
                        ' The new value is already above the partner + 0.2 per the stored name,
                        ' but the grid row below is still checked directly and pulled down if it
                        ' sits within 0.2.
                        If (dg_table(RowIndex, columnIndex, -1) - 0.2 < dg_table(RowIndex + 1, columnIndex, -1)) Then

                            dg_table(RowIndex + 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) - 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex, -1)
                        End If
                    End If
                Else
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)

                    Exit Sub

                End If
            Case "TemperatureOff"
                m_intMinValue = DiffToView(-20)
                m_intMaxValue = DiffToView(20)

                If Utilities.CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) Then
                    ' The row above (TemperatureOn) must end up at least 0.2 higher. Example:
                    ' TemperatureOn#n is 3.0 and TemperatureOff is edited to 3.5; 3.5 > 2.8, so
                    ' TemperatureOn becomes 3.7.
                    If (Val(m_intValue) > Utilities.GetValueFromGridByName(dg_table, structName & ".TemperatureOn#" & FanNumber, 0, 0, Nothing) - 0.2) Then
                        ' Near the upper limit TemperatureOn is pinned to m_intMaxValue and this
                        ' cell is lowered to m_intMaxValue - 0.2, keeping both values inside the
                        ' range.
                        If (dg_table(RowIndex, columnIndex, -1) >= m_intMaxValue - 0.2) Then

                            dg_table(RowIndex - 1, columnIndex, -1) = m_intMaxValue
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                            dg_table(RowIndex, columnIndex, -1) = m_intMaxValue - 0.2
                            help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex, -1)
                        Else
                            dg_table(RowIndex - 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) + 0.2
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                        End If
                    Else
                        ' Even when the named lookup shows enough room, the row above is raised if
                        ' it is within 0.2 of this cell.
                        If (dg_table(RowIndex, columnIndex, -1) + 0.2 > dg_table(RowIndex - 1, columnIndex, -1)) Then

                            dg_table(RowIndex - 1, columnIndex, -1) = dg_table(RowIndex, columnIndex, -1) + 0.2
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex, -1)
                        End If
                    End If

                Else
                    ' An out-of-range TemperatureOff is discarded in favour of the value stored in
                    ' help_array, and the partner row is left alone.
                    dg_table(RowIndex, columnIndex, -1) = help_array(RowIndex, columnIndex)


                    Exit Sub

                End If
        End Select
    End Sub

End Class
