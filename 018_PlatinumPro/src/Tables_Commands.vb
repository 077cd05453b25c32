''' <summary>
''' Command numbers of the four history property tables (signatures and current index of the
''' alarm, event, history view and daily histories), which FarmNet reads before each history.
''' No file of the families gives them; they take free numbers after the last ones the Platinum and
''' 4.0x tables name (174: the 4.08's egg room takes 167 and 168).
''' </summary>
Public Enum Tables_Commands As Short
    ALARM_PROP_REQUEST_COMMAND = 175
    EVENT_PROP_REQUEST_COMMAND = 176
    HISTORY_VIEW_PROP_REQUEST_COMMAND = 177
    DAILY_PROP_REQUEST_COMMAND = 178
End Enum
