''' <summary>
''' Two Short fields, Begin_time and End_time, stored as one record.
''' </summary>
Friend Structure ScaleTimes_Struct
    Public Begin_time As Short
    Public End_time As Short
End Structure
