''' <summary>
''' Stages numbered 0 to 7: Start is 7 rather than 0, and TRANSMIT_SET_DATA_TO_CONTROLLER equals
''' TRANSMITING_SET_POINT_DATA (3).
''' </summary>
Public Enum ReadingTableProcessStage As Integer
    READING_DATA = 0 ''Pull action
    TRANSMITING_DATA ''Push action
    READING_SET_POINT_DATA
    TRANSMITING_SET_POINT_DATA
    DISPLAY_TABLES_AFTER_COLLECTION
    ReadCurrentBL
    SET_FORM_STARTED
    Start
    TRANSMIT_SET_DATA_TO_CONTROLLER = TRANSMITING_SET_POINT_DATA
End Enum
