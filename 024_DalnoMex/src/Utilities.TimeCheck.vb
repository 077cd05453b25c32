' Turns a typed time entry into HH:MM:SS text, and reads the clock as milliseconds since midnight
' or as a colon-joined string. The checker picks a layout from the entry's length, cuts it into
' two-digit or one-digit groups, and zero-pads each group into a field. If any group is out of
' range, a flag makes the checker put OldValue back and show a warning. A runtime error, such as
' CInt failing on a non-digit group, jumps to L0, which restores OldValue the same way. The two
' clock helpers share no state with the checker.
Imports System.Security
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports System.Drawing.Printing
Imports DocumentFormat.OpenXml
Imports TeldaRo

Partial Public Class Utilities


    ''' <summary>
    ''' Value is rewritten in place through ByRef and is also returned. Short entries fill from the
    ''' seconds end, so "32" becomes 00:00:32, "123456" becomes 12:34:56, and "12:34:56" keeps its
    ''' shape.
    ''' </summary>
    Public Shared Function Check_Time_HH_MM_SS(ByRef Value As Object, ByRef OldValue As Object) As Object

        'check time string (in textbox) value
        'transforms 32 to 00:00:32


        Dim ErrMsg As String = "Value must be in range 00:00:00 ... 23:59:59"
        ' Every runtime error from here to the Return ends at L0.
        On Error GoTo L0
        ' These are untyped and hold strings from Left, Mid and Right, so comparisons such as Hr >
        ' 59 depend on late-bound conversion to a number.
        Dim Hr, Min, Sec
        ' Once Flag is set, whatever string was built for Value is discarded for OldValue.
        Dim Flag As Boolean = False

        Select Case Len(Value)

            ' A single digit is read as seconds, so "7" becomes 00:00:07.
            Case 1

                Value = "00:00:" & String.Format("{0:00}", CInt(Value))

            Case 2

                ' A short entry containing a colon matches no layout and is rejected.
                If InStr(Value, ":") Then : Flag = True : Exit Select : End If

                If Value > 59 Then
                    Value = OldValue
                    Flag = True
                End If
                Value = "00:00:" & String.Format("{0:00}", CInt(Value))

            Case 3

                If InStr(Value, ":") Then : Flag = True : Exit Select : End If

                ' Despite the names, Hr fills the minutes field and Min the seconds field here, so
                ' "125" becomes 00:12:05.
                Hr = Left(Value, 2)
                Min = Right(Value, 1)

                If Hr > 59 Then
                    Hr = OldValue
                    Flag = True
                End If
                If Min > 9 Then
                    Min = OldValue
                    Flag = True
                End If
                Value = "00:" & String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min))

            Case 4

                If InStr(Value, ":") Then : Flag = True : Exit Select : End If

                ' Four digits are minutes then seconds, so "1234" becomes 00:12:34.
                Hr = Left(Value, 2)
                Min = Right(Value, 2)

                If Hr > 59 Then
                    Hr = OldValue
                    Flag = True
                End If
                If Min > 59 Then
                    Min = OldValue
                    Flag = True
                End If
                Value = "00:" & String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min))

            Case 5  '24:25

                ' The MM:SS form "12:34" becomes 00:12:34. An out-of-range part is zeroed, but it
                ' also sets Flag, so the entry is still rejected.
                If InStr(Value, ":") And Mid(Value, 3, 1) = ":" Then

                    Hr = Left(Value, 2)
                    Min = Right(Value, 2)
                    If Hr > 59 Then
                        Hr = "00"
                        Flag = True
                    End If
                    If Min > 59 Then
                        Min = "00"
                        Flag = True
                    End If
                    Value = "00:" & String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min))

                Else

                    If InStr(Value, ":") Then : Flag = True : Exit Select : End If

                    ' Five bare digits carry a one-digit hour, so "12345" becomes 01:23:45.
                    Hr = Left(Value, 1)
                    Min = Mid(Value, 2, 2)
                    Sec = Right(Value, 2)

                    If Min > 59 Then
                        Min = "00"
                        Flag = True
                    End If
                    If Sec > 59 Then
                        Sec = "00"
                        Flag = True
                    End If
                    Value = String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min)) & ":" & String.Format("{0:00}", CInt(Sec))
                End If

            Case 6

                If InStr(Value, ":") Then : Flag = True : Exit Select : End If

                ' Six digits are HHMMSS, and only this layout and the full form cap the hour at
                ' 23; "123456" becomes 12:34:56.
                Hr = Left(Value, 2)
                Min = Mid(Value, 3, 2)
                Sec = Right(Value, 2)

                If Hr > 23 Then
                    Hr = "00"
                    Flag = True
                End If
                If Min > 59 Then
                    Min = "00"
                    Flag = True
                End If
                If Sec > 59 Then
                    Sec = "00"
                    Flag = True
                End If
                Value = String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min)) & ":" & String.Format("{0:00}", CInt(Sec))

            Case 7

                If InStr(Value, ":") And Mid(Value, 2, 1) = ":" Then

                    ' H:MM:SS with the colon at position 2, so "1:23:45" becomes 01:23:45. A
                    ' single-digit hour needs no range check.
                    Hr = Left(Value, 1)
                    Min = Mid(Value, 3, 2)
                    Sec = Right(Value, 2)


                    If Min > 59 Then
                        Min = "00"
                        Flag = True
                    End If
                    If Sec > 59 Then
                        Sec = "00"
                        Flag = True
                    End If
                    Value = String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min)) & ":" & String.Format("{0:00}", CInt(Sec))
                Else

                    If InStr(Value, ":") Then : Flag = True : Exit Select : End If

                    Hr = Left(Value, 1)
                    Min = Mid(2, 2)
                    Sec = Right(Value, 2)

                    If Hr > 23 Then
                        Hr = "00"
                        Flag = True
                    End If
                    If Min > 59 Then
                        Min = "00"
                        Flag = True
                    End If
                    If Sec > 59 Then
                        Sec = "00"
                        Flag = True
                    End If
                    Value = String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min)) & ":" & String.Format("{0:00}", CInt(Sec))
                End If


            Case 8

                ' This is the full HH:MM:SS form; any other eight-character entry is rejected.
                If InStr(Value, ":") And Mid(Value, 3, 1) = ":" And Mid(Value, 6, 1) = ":" Then

                    ' "23:59:59" passes unchanged, while "24:00:00" sets Flag and is rejected.
                    Hr = Left(Value, 2)
                    Min = Mid(Value, 4, 2)
                    Sec = Right(Value, 2)

                    If Hr > 23 Then
                        Hr = "00"
                        Flag = True
                    End If
                    If Min > 59 Then
                        Min = "00"
                        Flag = True
                    End If
                    If Sec > 59 Then
                        Sec = "00"
                        Flag = True
                    End If
                    Value = String.Format("{0:00}", CInt(Hr)) & ":" & String.Format("{0:00}", CInt(Min)) & ":" & String.Format("{0:00}", CInt(Sec))
                Else

                    Flag = True

                End If

            ' An empty entry or one longer than eight characters is rejected.
            Case Else

                Flag = True

        End Select

        If Flag Then
            Value = OldValue
            ' The warning comes after the Select, so every rejected layout shows the same message
            ' once.
            MessageBox.Show(ErrMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' This Return keeps the normal path from falling into the error handler below.
        Return Value

L0:
        ' This is reached only through On Error; it restores OldValue with its own message box.
        Value = OldValue
        MsgBox(ErrMsg)
        Return Value

    End Function


    Public Shared Function curr_time_in_mili() As Long
        Dim ms As Long

        ' Now is read once, so all four fields come from the same instant.
        Dim _Now As DateTime = Now
        ' For example, 13:05:07.250 gives 250 + 7000 + 300000 + 46800000 = 47107250. The largest
        ' value, 86399999, fits easily in Long.
        ms = _Now.Millisecond + _Now.Second * 1000 + _Now.Minute * 60000 + _Now.Hour * 60 * 60000
        Return ms
    End Function

    Public Shared Function curr_time_mili_resolution() As String
        Dim txt As String

        ' The parts are not zero-padded, so 9:05:07.042 gives "9:5:7:42".
        txt = Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
        Return txt
    End Function


End Class
