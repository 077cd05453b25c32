''' <summary>
''' Holds minimum-ventilation pressure targets and alarm limits, grouped with tunnel and attic
''' settings; init must run first so the target arrays exist.
''' </summary>
Friend Structure MinimumVentilationPressure_Struct
    Dim LowTarget() As Single
    Dim HighTarget() As Single
    Dim LowAlarm As Single
    Dim HighAlarm As Single

    Sub init()
        ' ReDim with upper bound 1 gives two elements, indices 0 and 1.
        ReDim LowTarget(1)
        ReDim HighTarget(1)
    End Sub

End Structure

Friend Structure New_PressureStandard_Struct
    Dim mv_pressure As MinimumVentilationPressure_Struct
    Dim tunnel_pressure As TunnelPressure_Struct
    Dim attic_pressure As AtticPressure_Struct
    Sub init()
        mv_pressure.init()
    End Sub

End Structure
