''' <summary>
''' Command numbers of the four history property tables (signatures and current index of the
''' alarm, event, history view and daily histories), which FarmNet reads before each history.
''' No file of the family gives them; they take free numbers after the last ones the Platinum Pro
''' tables use (166).
''' </summary>
Public Enum Tables_Commands As Short
    ALARM_PROP_REQUEST_COMMAND = 167
    EVENT_PROP_REQUEST_COMMAND = 168
    HISTORY_VIEW_PROP_REQUEST_COMMAND = 169
    DAILY_PROP_REQUEST_COMMAND = 170
End Enum
