''' <summary>
''' Captions that the controllers give by number (cControl_405 names its two extra feed bins with
''' caption 11), from the language file's COMMON_Global_Caption keys.
''' </summary>
Public Class ClsUtilities
    Public Shared Function GetGlobalCaption(ByVal CaptionIndex As Integer) As String
        Return CStr(Language("COMMON_Global_Caption" & CaptionIndex))
    End Function
End Class
