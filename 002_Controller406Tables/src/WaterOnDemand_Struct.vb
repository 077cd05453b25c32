''' <summary>
''' Holds a valve, a day and a from/to time pair as four Short fields.
''' </summary>
Friend Structure WaterOnDemand_Struct
    Dim Valve As Short
    Dim Day As Short
    Dim FromTime As Short
    Dim ToTime As Short
End Structure
