' Shows a standard Windows Forms message box that can close itself after a number of seconds. Show
' stores the text, caption and buttons and, when the countdown is positive, starts a one-second
' System.Timers.Timer before calling the blocking MessageBox.Show. On each Elapsed tick, which
' runs on a thread-pool thread, the handler finds the box by its caption with FindWindow and
' counts the stored seconds down. At zero, it posts WM_CLOSE to an OK box, or focus, activate and
' an Enter key-down to a box with other buttons. The countdown lives in message_time, so after a
' box times out, the instance's time stays 0 until it is set again.
Option Strict On
Option Explicit On 
Imports System.Timers
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DialogResult
Imports System.Windows.Forms

Public Class cVelvonoMessageBox
    ''' <summary>
    ''' Called with a null class name, FindWindow matches a top-level window by its exact title, so
    ''' message_title must equal the caption the box shows.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Integer
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, _
        ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Const WM_CLOSE = &H10
    Const WM_SETFOCUS = &H7
    Const WM_ACTIVATE = &H6
    Const WM_KEYDOWN = &H100
    Private message_text As String
    Private message_title As String
    ''' <summary>
    ''' One timer per instance, restarted by each Show.
    ''' </summary>
    Private WithEvents msg_timer As New Timers.Timer
    Private message_time As Integer
    Private message_buttons As MessageBoxButtons


    Property message() As String
        Get
            Return message_text
        End Get
        Set(value As String)
            message_text = value
        End Set
    End Property
    Property title() As String
        Get
            Return message_title
        End Get
        Set(value As String)
            message_title = value
        End Set
    End Property

    Property time() As Integer
        Get
            Return message_time
        End Get
        Set(value As Integer)
            message_time = value
        End Set
    End Property


    Sub New(default_msg_time As Integer)
        message_time = default_msg_time
        msg_timer.Stop()
    End Sub

    Sub New()
        message_time = 5
        msg_timer.Stop()
    End Sub

    Public Function Show(ByVal text As String, Optional message_display_time As Integer = -1, _
                Optional ByVal caption As String = " Message", _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, _
        Optional ByVal options As MessageBoxOptions = MessageBoxOptions.ServiceNotification _
               ) As DialogResult

        ' The product name is prepended. For example, product "App" with the default " Message"
        ' gives "App Message", which is also the title FindWindow searches for.
        caption = My.Application.Info.ProductName & caption
        ' The value is in seconds. The default -1 keeps the constructor's or property's value; 0
        ' disables the countdown.
        If message_display_time <> -1 Then message_time = message_display_time
        message_text = text
        message_title = caption
        message_buttons = buttons
        ' With an interval of 1000 ms, ticks count whole seconds. A time of 5 counts 5 down to 0
        ' over five ticks and closes the box on the sixth tick.
        If message_time > 0 Then
            msg_timer.Interval = 1000
            msg_timer.Start()
        End If
        ' MessageBox.Show blocks until the box closes, which is why the timer has to be started
        ' before this call.
        Return Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton)
    End Function

    Private Sub msg_timer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles msg_timer.Elapsed

        Dim msgBoxHWND As Integer
        msgBoxHWND = FindWindow(vbNullString, message_title)

        If msgBoxHWND = 0 Then
            ' Message box isn't displayed, stop countdown
            msg_timer.Stop()
            Exit Sub
        End If
        If message_time = 0 Then
            If message_buttons = MessageBoxButtons.OK Then 'handle different MsgBoxStyle types for the different buttons available
                PostMessage(msgBoxHWND, WM_CLOSE, 0, 0)
            Else
                PostMessage(msgBoxHWND, WM_SETFOCUS, 0, 0)
                PostMessage(msgBoxHWND, WM_ACTIVATE, 0, 0)
                ' Key code 13 is Enter, which presses the box's focused default button, so Show
                ' returns that button's result.
                PostMessage(msgBoxHWND, WM_KEYDOWN, 13, 0)
            End If
            msg_timer.Stop()
        Else
            ' Ticks before zero only count down; the box stays open.
            message_time -= 1
        End If
    End Sub


End Class
