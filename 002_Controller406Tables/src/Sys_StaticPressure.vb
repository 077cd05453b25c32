' Maps the stored second pressure fan code to a relay name and fills that setting's combo at row
' 10. Also declares the variable heater structure and a table with command ID 166 that serializes
' its two Single differences.
Imports DalnoMex

Public Class Sys_StaticPressure
    Inherits Controller_405_Tables.Sys_StaticPressure


Protected Overrides Function Get2ndPressureString() As String
    Dim Ans As Relays = Relays.NONE
    ' Code 0 stays NONE, and a nonzero code is an offset from RADIANT16IGNITION. For example, code
    ' 3 gives RADIANT16IGNITION plus 3.
    If m_structSysPressure.SecondPressureFan > 0 Then
        Ans = Relays.RADIANT16IGNITION
    End If

    Ans += Me.m_structSysPressure.SecondPressureFan

    Return (GetRelayLanguageString(Ans))
End Function

Protected Overrides Sub SetScondPressureDeviceCombo(ByRef dg_display As datagridDisplay)
    dg_display.ComboCellList(10, 1) = (GetRelayLanguageString(Relays.NONE))

    ' The combo lists NONE, then every relay from TUN_FAN1 through Watering_Fan in enum order.
    For i As Relays = Relays.TUN_FAN1 To Relays.Watering_Fan
        dg_display.ComboCellList(10, 1) = (GetRelayLanguageString(i))
    Next
End Sub

End Class

Public Structure Sys_VariableHeaters_Struct
    Dim Low_Output_Temp_Diff As Single
    Dim High_Output_Temp_Diff As Single
End Structure

Public Class Sys_VariabletHeaters
    Inherits SolnoLio.cPlatinumTable

    Public m_structVariableHeaters As Sys_VariableHeaters_Struct

    Public Sub New()
        m_intTableCommandID = 166
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        ' Serialization starts at buffer position 1, with the low difference written before the
        ' high one.
        i = 1
        ElementConverterA(conv_buf, Me.m_structVariableHeaters.Low_Output_Temp_Diff, data_direction, i)
        ElementConverterA(conv_buf, Me.m_structVariableHeaters.High_Output_Temp_Diff, data_direction, i)
    End Sub

End Class
