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
    RedrawGridAfterEvent
    Save
    SetEndEditEventFlagFalse
    Update_Text_Box
    UpdateCellsAndNotifyController
    UpdateData
    UpdateLowerGrid
    UpdateMonitorUserActivityLock
    UpdateSpecificGridCells
    DoNothing = None
    NO_ACTION = None
    NoAction = None
    [Nothing] = None
    ShowCalendar = ShowCalender
    UpdateGridWithData = UpdateGrid
End Enum
