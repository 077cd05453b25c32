' Writes a repeated banner message through WriteErrorToFile each time the application framework
' reports that network availability has changed, with one text for loss and another for recovery.
Imports DalnoMex.Utilities

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The application framework raises this on every change, and the handler only logs it.
        ''' </summary>
        Private Sub MyApplication_NetworkAvailabilityChanged(sender As Object, e As Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            If (Not e.IsNetworkAvailable) Then
                ' Only the message argument has content; the other arguments are passed as empty
                ' strings, zeros and False.
                WriteErrorToFile("", "", 0, 0, "**** NETWORK ERROR ****    **** NETWORK ERROR ****    **** NETWORK ERROR ****    **** NETWORK ERROR ****    **** NETWORK ERROR ****    **** NETWORK ERROR ****    **** NETWORK ERROR ****", 0, False, "", False)
            Else
                WriteErrorToFile("", "", 0, 0, "**** NETWORK RECOVERY ****    **** NETWORK RECOVERY ****    **** NETWORK RECOVERY ****    **** NETWORK RECOVERY ****    **** NETWORK RECOVERY ****    **** NETWORK RECOVERY ****    **** NETWORK ERROR", 0, False, "", False)
            End If
        End Sub
    End Class

End Namespace
