<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmRelays
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblCurrent35 As Label
    Friend WithEvents lblCurrent34 As Label
    Friend WithEvents lblCurrent33 As Label
    Friend WithEvents lblCurrent32 As Label
    Friend WithEvents lblCurrent31 As Label
    Friend WithEvents lblCurrent30 As Label
    Friend WithEvents lblCurrent29 As Label
    Friend WithEvents lblCurrent28 As Label
    Friend WithEvents lblCurrent27 As Label
    Friend WithEvents lblCurrent26 As Label
    Friend WithEvents lblCurrent25 As Label
    Friend WithEvents lblCurrent24 As Label
    Friend WithEvents lblCurrent23 As Label
    Friend WithEvents lblCurrent22 As Label
    Friend WithEvents lblCurrent21 As Label
    Friend WithEvents lblCurrent20 As Label
    Friend WithEvents lblCurrent19 As Label
    Friend WithEvents lblCurrent18 As Label
    Friend WithEvents lblCurrent17 As Label
    Friend WithEvents lblCurrent16 As Label
    Friend WithEvents lblCurrent15 As Label
    Friend WithEvents lblCurrent14 As Label
    Friend WithEvents lblCurrent13 As Label
    Friend WithEvents lblCurrent12 As Label
    Friend WithEvents lblCurrent11 As Label
    Friend WithEvents lblCurrent10 As Label
    Friend WithEvents lblCurrent9 As Label
    Friend WithEvents lblCurrent8 As Label
    Friend WithEvents lblCurrent7 As Label
    Friend WithEvents lblCurrent6 As Label
    Friend WithEvents lblCurrent5 As Label
    Friend WithEvents lblCurrent4 As Label
    Friend WithEvents lblCurrent3 As Label
    Friend WithEvents lblCurrent2 As Label
    Friend WithEvents lblCurrent1 As Label
    Friend WithEvents lblEmergency6 As Label
    Friend WithEvents lblEmergency5 As Label
    Friend WithEvents lblEmergency4 As Label
    Friend WithEvents lblEmergency3 As Label
    Friend WithEvents lblEmergency2 As Label
    Friend WithEvents lblEmergency1 As Label

    ''' <summary>
    ''' This is Public and starts as False until some code sets it. Any code holding a reference to
    ''' the form can change it.
    ''' </summary>
    Public load_tabs As Boolean
    ''' <summary>
    ''' These start as (0,0) and False. As fields, they keep their values from one event to the next
    ''' until code overwrites them.
    ''' </summary>
    Private m_objMouseOffset As Point
    Private m_boolIsMouseDown As Boolean
    Private m_boolSelectingTab As Boolean

    Private Sub frmRelays_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With load_tabs the window offers the relays page and the relay extension page as tabs,
        ' opened on the page the controller reads now.
        TabControl1.Visible = load_tabs
        If load_tabs Then
            m_boolSelectingTab = True
            TabControl1.SelectedIndex = If(mySite.m_objHouseInFocus.Value.ReadRelayExtension, 1, 0)
            m_boolSelectingTab = False
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the emergency mark of a switch card; the cards of the relay extension
    ''' (9-16) use the marks of the cards 1-8 on the same places.
    ''' </summary>
    Public Sub ShowHideEmergencyLable(ByVal SwitchCard As Integer, ByVal Show As Boolean)
        Dim objFound() As Control = Me.Controls.Find("lblEmergency" & (((SwitchCard - 1) Mod 8) + 1), True)
        If objFound.Length > 0 Then objFound(0).Visible = Show
    End Sub

    ''' <summary>
    ''' The other page reads the other relays: the controller opens the relay test again for it.
    ''' </summary>
    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As TabControlEventArgs) Handles TabControl1.Selected
        If m_boolSelectingTab Then Exit Sub
        Dim boolExtension As Boolean = (e.TabPageIndex = 1)
        Me.BeginInvoke(New Action(Sub() mySite.m_objHouseInFocus.Value.LoadRelayTest(True, boolExtension)))
    End Sub

    ''' <summary>
    ''' The window is moved by dragging its panels.
    ''' </summary>
    Private Sub Panel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GroupBox1.MouseDown, GroupBox2.MouseDown, GroupBox3.MouseDown, GroupBox4.MouseDown, MainPanel.MouseDown, Shape2.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        m_objMouseOffset = New Point(Me.Left - Control.MousePosition.X, Me.Top - Control.MousePosition.Y)
        m_boolIsMouseDown = True
    End Sub

    Private Sub Panel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GroupBox1.MouseMove, GroupBox2.MouseMove, GroupBox3.MouseMove, GroupBox4.MouseMove, MainPanel.MouseMove, Shape2.MouseMove
        If Not m_boolIsMouseDown Then Exit Sub
        Dim objMousePosition As Point = Control.MousePosition
        objMousePosition.Offset(m_objMouseOffset.X, m_objMouseOffset.Y)
        Me.Location = objMousePosition
    End Sub

    Private Sub Panel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GroupBox1.MouseUp, GroupBox2.MouseUp, GroupBox3.MouseUp, GroupBox4.MouseUp, MainPanel.MouseUp, Shape2.MouseUp
        If e.Button = MouseButtons.Left Then m_boolIsMouseDown = False
    End Sub

    ''' <summary>
    ''' Shows the image in the box and disposes the image it replaces, here on the UI thread: each
    ''' ImageList.Images(i) is a new copy, and the replaced copies, left to the finalizer, were
    ''' freed by libgdiplus on that thread while the UI thread drew.
    ''' </summary>
    Friend Shared Sub SetImage(ByVal box As PictureBox, ByVal image As Image)
        Dim old As Image = box.Image
        box.Image = image
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
