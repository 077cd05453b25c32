''' <summary>
''' Marked not in monitor; each Day carries an Operation and a Diff.
''' </summary>
Public Structure EmergencySetting_Struct 'Not In Monitor
    Public Day As Short
    Public Operation As Short
    Public Diff As Single
End Structure
