''' <summary>
''' Groups standard pressure settings, where MV_Struct has two-element target arrays and scalar
''' alarms, and STD_Pressure_Struct.init allocates only those MV arrays.
''' </summary>
<Serializable()> Structure MV_Struct
    Dim LowTarget() As Single
    Dim HighTarget() As Single
    Dim LowAlarm As Single
    Dim HighAlarm As Single
    Sub init()
        ReDim LowTarget(1)
        ReDim HighTarget(1)
    End Sub
End Structure
<Serializable()> Structure STD_Pressure_Struct
    Dim MV As MV_Struct
    Dim TUNNEL As Tunnel_Struct
    Dim ATTIC As Attic_Struct

    Sub init()
        MV.init()
    End Sub
End Structure
