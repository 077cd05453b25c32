''' <summary>
''' Numbers the actions 0–2, 4 and 8–15. Every name after UpdateMonitorUserActivityLock is an alias
''' of None (0), ShowCalender (1) or UpdateGrid (2), so no comparison can tell an alias from its
''' base name.
''' </summary>
Public Enum ActionToPerformInUpperLevel
    None
    ShowCalender
    UpdateGrid
    CellValidationNeeded = 4
    GetDataAndNotifyParent = 8
    ReBuildDownGrid
    Save
    SetEndEditEventFlagFalse
    Update_Text_Box
    UpdateData
    UpdateLowerGrid
    UpdateMonitorUserActivityLock
    UpdateGridWithData = UpdateGrid
    DoNothing = None
    NO_ACTION = None
    NoAction = None
    [Nothing] = None
    ShowCalendar = ShowCalender
    UpdateSpecificGridCells = UpdateGrid
    RedrawGridAfterEvent = UpdateGrid
    UpdateCellsAndNotifyController = UpdateGrid
    AddNewRowToGridInForm_05 = UpdateGrid
    Click = UpdateGrid
    FireEvent = UpdateGrid
    Frost = UpdateGrid
End Enum
