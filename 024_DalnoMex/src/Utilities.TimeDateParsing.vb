' Converts between clock strings and numeric times, pulls single fields out of time and date
' strings, and normalizes typed time entries. The numeric conversions use two units.
' FromNumToTime_sec and FromTimeHHMMSS_ToNum treat the number as minutes with seconds as a
' fraction, while the New variants treat it as whole seconds, so callers must pair matching
' functions. ParseTimeString and ParseDateString dispatch to the single-field helpers. Check_Time
' rewrites a user entry as "HH:MM", or reverts it to the previous value and shows a message box.
Imports System.Windows.Forms

Partial Public Class Utilities

    ''' <summary>
    ''' Time is in minutes with seconds as a fraction, and any exception yields "00:00:00".
    ''' </summary>
    Public Shared Function FromNumToTime_sec(ByRef Time As Single) As String
        Try
            Dim SS As Integer
            Dim MM As Integer
            Dim HH As Integer
            HH = Fix(Time) \ 60
            MM = Time Mod 60
            ' Storing the Single remainder in an Integer rounds it, so a fraction of one half or
            ' more is removed first. For 90.7, HH is 1, MM is 90.2 Mod 60 = 30 rather than 31, and
            ' SS is CInt(5442) Mod 60 = 42, giving "01:30:42".
            If Time - Fix(Time) >= 0.5 Then MM = (Time - 0.5) Mod 60
            If MM = 60 Then MM = 0
            SS = CInt(Time * 60) Mod 60

            FromNumToTime_sec = Trim(String.Format("{0:00}", HH)) & ":" & Trim(String.Format("{0:00}", MM)) & ":" & Trim(String.Format("{0:00}", SS))
        Catch ex As Exception
            FromNumToTime_sec = "00:00:00"
        End Try

    End Function
    ''' <summary>
    ''' Time is in whole seconds. For 3725, HH is 1, MM is Fix(125/60) = 2 and SS is 125 Mod 60 = 5,
    ''' giving "01:02:05".
    ''' </summary>
    Public Shared Function FromNumToTimesecNew(ByRef Time As Single) As String
        Try
            Dim SS As Integer
            Dim MM As Integer
            Dim HH As Integer
            HH = Fix(Time) \ 3600
            MM = Fix((Time Mod 3600) / 60)
            If MM = 3600 Then
                MM = 0
            End If
            SS = Time Mod 3600 Mod 60

            FromNumToTimesecNew = Trim(String.Format("{0:00}", HH)) & ":" & Trim(String.Format("{0:00}", MM)) & ":" & Trim(String.Format("{0:00}", SS))
        Catch ex As Exception
            FromNumToTimesecNew = "00:00:00"
        End Try

    End Function


    ''' <summary>
    ''' Reads characters 1-2, 4-5 and the last two, and returns minutes with seconds as a fraction,
    ''' the inverse of FromNumToTime_sec. "01:30:30" gives 60 + 30 + 0.5 = 90.5.
    ''' </summary>
    Public Shared Function FromTimeHHMMSS_ToNum(ByRef Time As String) As Single
        If Val(Right(Time, 2)) > 0 Then
            FromTimeHHMMSS_ToNum = Val(Left(Time, 2)) * 60 + Val(Mid(Time, 4, 2)) + Val(Right(Time, 2)) / 60
        Else
            FromTimeHHMMSS_ToNum = Val(Left(Time, 2)) * 60 + Val(Mid(Time, 4, 2))

        End If
    End Function

    ''' <summary>
    ''' Reads the same positions but returns whole seconds, so "01:02:05" gives 3600 + 120 + 5 =
    ''' 3725.
    ''' </summary>
    Public Shared Function FromTimeHHMMSS_ToNumNew(ByRef Time As String) As Single
        FromTimeHHMMSS_ToNumNew = Val(Left(Time, 2)) * 3600 + Val(Mid(Time, 4, 2) * 60) + Val(Right(Time, 2))

    End Function


    ''' <summary>
    ''' Reads "HH:MM" as minutes, so "02:15" gives 135, and the result must fit a Short.
    ''' </summary>
    Public Shared Function FromTimeToNum(ByVal Time As String) As Short
        FromTimeToNum = Val(Left(Time, 2)) * 60 + Val(Right(Time, 2))
    End Function

    ''' <summary>
    ''' Nothing or empty text returns 0. A time_part not matched below also returns 0, the Byte
    ''' default.
    ''' </summary>
    Public Shared Function ParseTimeString(ByVal time As String, ByVal time_part As Time_Part) As Byte

        If time Is Nothing Then Return 0
        If time = "" Then Return 0

        Select Case time_part

            Case Time_Part.Hour
                Return FromTimeToHour(time)

            Case Time_Part.Minute
                Return FromTimeToMinute(time)

            Case Time_Part.Seconds
                Return FromTimeToSeconds(time)

        End Select

    End Function
    ''' <summary>
    ''' The field is converted to Byte implicitly, so non-numeric or out-of-range text throws.
    ''' </summary>
    Public Shared Function FromTimeToHour(ByVal Time As String) As Byte
        FromTimeToHour = Time.Split(":"c)(0)
    End Function

    Public Shared Function FromTimeToMinute(ByVal Time As String) As Byte
        FromTimeToMinute = Time.Split(":"c)(1)
    End Function

    ''' <summary>
    ''' A string without a seconds field, such as "12:30", leaves the result at 0.
    ''' </summary>
    Public Shared Function FromTimeToSeconds(ByVal Time As String) As Byte
        If Time.Split(":"c).Length = 3 Then
            FromTimeToSeconds = Time.Split(":"c)(2)
        Else
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Uses the same guards as ParseTimeString, and reads fields in month/day/year order.
    ''' </summary>
    Public Shared Function ParseDateString(ByVal date_str As String, ByVal date_part As Date_Part) As Byte

        If date_str Is Nothing Then Return 0
        If date_str = "" Then Return 0

        Select Case date_part

            Case Date_Part.Day
                Return FromDateToDay(date_str)

            Case Date_Part.Month
                Return FromDateToMonth(date_str)

            Case Date_Part.Year
                Return FromDateToYear(date_str)

        End Select

    End Function

    Public Shared Function FromDateToMonth(ByVal _Date As String) As Byte
        FromDateToMonth = _Date.Split("/"c)(0)
    End Function

    Public Shared Function FromDateToDay(ByVal _Date As String) As Byte
        FromDateToDay = _Date.Split("/"c)(1)
    End Function

    ''' <summary>
    ''' Only the last two characters of the year field are kept, so the value fits a Byte.
    ''' </summary>
    Public Shared Function FromDateToYear(ByVal _Date As String) As Byte
        FromDateToYear = Right(_Date.Split("/"c)(2), 2)
    End Function

    ''' <summary>
    ''' Value is ByRef, so the caller's variable receives the same result that is returned: a
    ''' normalized "HH:MM" string, or OldValue on rejection.
    ''' </summary>
    Public Shared Function Check_Time(ByRef Value As Object, ByRef OldValue As Object, Optional ByVal RangeMessage As String = "Value must be in range 00:00 ... 23:59")
        Dim ReturnBack As Boolean
        Dim x
        Dim y
        Dim i

        On Error GoTo L0
        ' A leading minus reverts silently, without a message.
        If Left(Value, 1) = "-" Then
            Value = OldValue
            Return Value
        Else
            ' Removes the first colon and pads a single-digit hour, so "9:30" becomes "0930"
            ' before the length checks.
            i = InStr(Value, ":")
            If i > 0 Then
                x = Mid(Value, 1, i - 1)
                If i = 2 Then x = "0" & x
                x = x & Mid(Value, i + 1)
                Value = x
            End If
            If Not IsNumeric(Value) And Value <> ":" Then
                Value = OldValue
                Return Value
            End If
            ' Length picks the reading. One or two digits are minutes after midnight ("7" gives
            ' "00:07"). Three are two hour digits and one minute digit ("123" gives "12:03"). Four
            ' are HHMM ("0930" gives "09:30"). Lengths above five are rejected.
            Select Case Len(Value)
                Case 1
                    Value = "00:" & String.Format("{0:00}", Convert.ToInt32(Value))
                Case 2
                    If Value > 59 Then
                        Value = OldValue
                        ReturnBack = True
                    End If

                    Value = "00:" & String.Format("{0:00}", Convert.ToInt32(Value))
                Case 3
                    x = Left(Value, 2)
                    y = Right(Value, 1)
                    If x > 23 Then
                        x = OldValue
                        ReturnBack = True
                    End If
                    If y > 9 Then
                        y = OldValue
                        ReturnBack = True
                    End If

                    Value = String.Format("{0:00}", Convert.ToInt32(x)) & ":" & String.Format("{0:00}", Convert.ToInt32(y))
                Case 4
                    If Mid(Value, 3, 1) = ":" Then
                        x = Left(Value, 2)
                        y = Right(Value, 1)
                    Else
                        x = Left(Value, 2)
                        y = Right(Value, 2)
                    End If
                    If x > 23 Then
                        x = "00"
                        ReturnBack = True
                    End If
                    If y > 59 Then
                        y = "00"
                        ReturnBack = True
                    End If

                    Value = String.Format("{0:00}", Convert.ToInt32(x)) & ":" & String.Format("{0:00}", Convert.ToInt32(y))
                Case 5
                    If (Mid(Value, 3, 1) = ":") Then
                        x = Left(Value, 2)
                        y = Right(Value, 2)
                    Else
                        Value = OldValue
                        MsgBox(RangeMessage)
                        Return Value
                    End If
                    If x > 23 Then
                        x = "00"
                        ReturnBack = True
                    End If
                    If y > 59 Then
                        y = "00"
                        ReturnBack = True
                    End If
                    Value = String.Format("{0:00}", Convert.ToInt32(x)) & ":" & String.Format("{0:00}", Convert.ToInt32(y))
                Case Else
                    ReturnBack = True
            End Select
            ' Any out-of-range field reverts the whole entry, overriding partial values built
            ' above.
            If ReturnBack Then
                Value = OldValue
                MessageBox.Show(RangeMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        Return Value

' A runtime error, such as a failed conversion, reverts to OldValue and shows the message without
' the warning icon.
L0:
        Value = OldValue
        MessageBox.Show(RangeMessage)
        Return Value
    End Function

End Class
