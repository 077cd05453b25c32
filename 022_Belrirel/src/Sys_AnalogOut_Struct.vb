Friend Structure Sys_AnalogOut_Struct
  ''' <summary>
  ''' Bound 7 means eight elements, and Initialize must allocate them before use.
  ''' </summary>
  <VBFixedArray(7)> Public v_heat_min() As Byte

  Public Sub Initialize()
    ReDim v_heat_min(7)                       ' --30-- Heater 2 Min valve Pos
  End Sub

End Structure
