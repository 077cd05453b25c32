''' <summary>
''' Takes and returns Object, so any conversion can be plugged in at run time.
''' </summary>
Public Delegate Function ValueConvertor(ByVal ValToConvert As Object) As Object 'Delegate Function

''' <summary>
''' Each date part is one Byte, so yy holds only 0 to 255.
''' </summary>
Public Structure WeekOfFlock_Struct 'New DataTime for Winter system semi float 
    Dim dd As Byte
    Dim MM As Byte
    Dim yy As Byte
    Dim Day_Of_Week As Byte
End Structure


Structure TunnelPressure_Struct
    Dim LowTarget As Single
    Dim HighTarget As Single
    Dim LowAlarm As Single
    Dim HighAlarm As Single
End Structure

Structure TimerSettings_Struct
    Dim P_On As Int16
    Dim Off As Int16
End Structure

Structure TestVersion_Struct
    Dim com As UInt32
    Dim software As UInt32
End Structure
''' <summary>
''' Same as TestVersion_Struct, but com is 16 bits wide.
''' </summary>
Structure TestVersion1_Struct
    Dim com As UInt16
    Dim software As UInt32
End Structure
