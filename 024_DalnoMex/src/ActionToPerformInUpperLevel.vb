''' <summary>
''' None is 0, so an unset field of this type means no action.
''' </summary>
Public Enum ActionToPerformInUpperLevel
    None
    ShowCalender
    UpdateGrid
    AddNewRowToGridInForm_05
    CellValidationNeeded
    Click
    FireEvent
    Frost
    GetDataAndNotifyParent
    ReBuildDownGrid
    Save
    SetEndEditEventFlagFalse
    Update_Text_Box
    UpdateData
    UpdateLowerGrid
    UpdateMonitorUserActivityLock
    DoNothing = None
    NO_ACTION = None
    NoAction = None
    [Nothing] = None
    ShowCalendar = ShowCalender
    UpdateGridWithData = UpdateGrid
    UpdateSpecificGridCells = UpdateGrid
    RedrawGridAfterEvent = UpdateGrid
    UpdateCellsAndNotifyController = UpdateGrid
End Enum
