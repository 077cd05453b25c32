''' <summary>
''' Enums of the main window and the site.
''' </summary>
Public Module modEnums
    ''' <summary>
    ''' Index into the main window's blink arrays: BlinkOn shows the message, BlinkOff hides it.
    ''' </summary>
    Public Enum BlinkMsgState
        BlinkOn = 0
        BlinkOff = 1
    End Enum

    Public Enum enumUserMessage
        SHOW
        HIDE
    End Enum

    ''' <summary>
    ''' Passed where the logger takes a controller number: NONE is no controller.
    ''' </summary>
    Public Enum ERROR_RETURN_CODES As Byte
        NONE = 0
    End Enum

    ''' <summary>
    ''' The severity and level the internet connection form gives its log lines.
    ''' </summary>
    Public Enum ErrorSeverity As Byte
        Normal = 0
    End Enum

    Public Enum LogLevel
        Normal = 0
    End Enum
End Module
