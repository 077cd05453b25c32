' Checks edits to cooling and on/off-fan cells in a settings grid and keeps each temperature
' on/off pair at least 0.2 apart. Each validator sets the shared fields m_intMinValue and
' m_intMaxValue for the edited parameter. It then tests m_intValue against them with
' CheckMinMaxValue; m_intValue is read here but never assigned, so it must be set before these
' methods run. An accepted edit may move the partner cell, which the code expects one row below
' Temp_On or one row above Temp_Off, and each such write to dg_table is copied into help_array. A
' rejected edit is undone by copying the cell back from help_array.
Imports DalnoMex

Partial Public Class Settings
    Inherits cSmartTable
#Region "Defintions"

#End Region

#Region "Methods"
    ''' <summary>
    ''' For To_Hum, On_Sec and Off_Sec only the range fields are set; nothing is checked or written
    ''' here for them.
    ''' </summary>
    Private Sub ValidateCoolingSetting(ByVal structName As String, ByVal ParameterName As String, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As datagridTable)
        Select Case ParameterName
            Case "To_Hum"
                m_intMinValue = 0
                m_intMaxValue = 100
            Case "On_Sec", "Off_Sec"
                m_intMinValue = 0
                m_intMaxValue = 999
            Case "Temp_On"
                ' Bounds pass through DiffToView, while the 0.2 gap below is added to those
                ' converted values directly.
                m_intMinValue = DiffToView(0.0)
                m_intMaxValue = DiffToView(20.0)

                If CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) = True Then
                    ' If on would come within 0.2 of off, off is pushed down. For example, with
                    ' Temp_Off at 3.0, entering 3.1 gives 3.1 < 3.2, so off becomes 2.9 unless 3.1
                    ' is within 0.2 of the minimum.
                    If Val(m_intValue) < (Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_Off") + 0.2) Then
                        ' Near the minimum, off cannot drop below it, so off is pinned to the
                        ' minimum and on is forced up to the minimum plus 0.2, overwriting what
                        ' was typed.
                        If dg_table(RowIndex, columnIndex) <= (m_intMinValue + 0.2) Then
                            dg_table(RowIndex + 1, columnIndex) = m_intMinValue
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                            dg_table(RowIndex, columnIndex) = (m_intMinValue + 0.2)
                            help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex)
                        Else
                            dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex) - 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                        End If
                    Else
                        ' Even when the lookup passes, the row below is lowered if it still lies
                        ' above this cell minus 0.2.
                        If (dg_table(RowIndex, columnIndex) - 0.2) < dg_table(RowIndex + 1, columnIndex) Then
                            dg_table(RowIndex + 1, columnIndex) = (dg_table(RowIndex, columnIndex) - 0.2)
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                        End If
                    End If
                Else
                    ' An out-of-range entry is replaced by the last accepted value kept in
                    ' help_array, and no partner cell is touched.
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Return
                End If
            Case "Temp_Off"
                ' The range is Temp_On's range shifted down by 0.2, so the pair always fits with
                ' the required gap.
                m_intMinValue = DiffToView(-0.2)
                m_intMaxValue = DiffToView(19.8)

                If CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) = True Then
                    ' The entered value is compared with the grid's Temp_Off entry plus 0.2. When
                    ' it is larger, Temp_On in the row above is set to this cell plus 0.2, or
                    ' pinned to the maximum with this cell at the maximum minus 0.2.
                    If Val(m_intValue) > (Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_Off") + 0.2) Then
                        If dg_table(RowIndex, columnIndex) >= (m_intMaxValue - 0.2) Then
                            dg_table(RowIndex - 1, columnIndex) = m_intMaxValue
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex)
                            dg_table(RowIndex, columnIndex) = m_intMaxValue - 0.2
                            help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex)
                        Else
                            dg_table(RowIndex - 1, columnIndex) = (dg_table(RowIndex, columnIndex) + 0.2)
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex)
                        End If
                    Else
                        ' Otherwise Temp_On is raised only when it is less than 0.2 above this
                        ' cell.
                        If (dg_table(RowIndex, columnIndex) + 0.2) > dg_table(RowIndex - 1, columnIndex) Then
                            dg_table(RowIndex - 1, columnIndex) = (dg_table(RowIndex, columnIndex) + 0.2)
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex)
                        End If
                    End If
                Else
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Return
                End If
        End Select
    End Sub

    ''' <summary>
    ''' FanNumber selects the fan's pair in the grid through names such as structName &amp;
    ''' ".Temp_Off#" &amp; FanNumber.
    ''' </summary>
    Private Sub ValidateOnOffFanSetting(ByVal structName As String, ByVal ParameterName As String, ByVal FanNumber As Integer, ByVal RowIndex As Integer, ByVal columnIndex As Integer, ByRef dg_table As datagridTable)

        Select Case ParameterName

            Case "Temp_On"
                ' Both fan temperatures share one range from DiffToView(-9.9) to DiffToView(20.0),
                ' unlike the shifted cooling ranges.
                m_intMinValue = DiffToView(-9.9)
                m_intMaxValue = DiffToView(20.0)

                If CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) = True Then
                    ' This uses the same pushing rule as the cooling Temp_On, with the partner
                    ' looked up per fan.
                    If Val(m_intValue) < (Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_Off#" & FanNumber) + 0.2) Then
                        If dg_table(RowIndex, columnIndex) <= (m_intMinValue + 0.2) Then
                            dg_table(RowIndex + 1, columnIndex) = m_intMinValue
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                            dg_table(RowIndex, columnIndex) = (m_intMinValue + 0.2)
                            help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex)
                        Else
                            dg_table(RowIndex + 1, columnIndex) = dg_table(RowIndex, columnIndex) - 0.2
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                        End If
                    Else
                        If (dg_table(RowIndex, columnIndex) - 0.2) < dg_table(RowIndex + 1, columnIndex) Then
                            dg_table(RowIndex + 1, columnIndex) = (dg_table(RowIndex, columnIndex) - 0.2)
                            help_array(RowIndex + 1, columnIndex) = dg_table(RowIndex + 1, columnIndex)
                        End If
                    End If
                Else
                    ' A rejected value is restored from help_array before returning.
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Return
                End If

            Case "Temp_Off"
                m_intMinValue = DiffToView(-9.9)
                m_intMaxValue = DiffToView(20.0)

                If CheckMinMaxValue(m_intValue, m_intMinValue, m_intMaxValue) = True Then
                    ' When off comes within 0.2 of on, on is raised to off + 0.2. Near the
                    ' maximum, on is pinned to the maximum and off to the maximum minus 0.2.
                    If Val(m_intValue) > Utilities.GetValueFromGridByName(dg_table, structName & ".Temp_On#" & FanNumber) - 0.2 Then
                        ' For example, with Temp_On at 5.0, entering off 4.9 gives 4.9 > 4.8, so
                        ' on becomes 5.1. When off is already at least 0.2 below on, this case has
                        ' no other branch and nothing else changes.
                        If dg_table(RowIndex, columnIndex) >= (m_intMaxValue - 0.2) Then
                            dg_table(RowIndex - 1, columnIndex) = m_intMaxValue
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex)
                            dg_table(RowIndex, columnIndex) = (m_intMaxValue - 0.2)
                            help_array(RowIndex, columnIndex) = dg_table(RowIndex, columnIndex)
                        Else
                            dg_table(RowIndex - 1, columnIndex) = (dg_table(RowIndex, columnIndex) + 0.2)
                            help_array(RowIndex - 1, columnIndex) = dg_table(RowIndex - 1, columnIndex)
                        End If
                    End If
                Else
                    ' A rejected value is restored from help_array, leaving Temp_On as it was.
                    dg_table(RowIndex, columnIndex) = help_array(RowIndex, columnIndex)
                    Return
                End If
        End Select

    End Sub

#End Region



End Class
