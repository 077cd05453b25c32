' Builds the tiles that each show one relay on a test screen, plus two emergency caption labels.
' RelayTestContainersPanel creates the shared children (name, relay number, current value, on/off
' picture, switch picture), and RefreshData repaints them. Each subclass constructor runs its base
' constructor first and then adds or rewrites controls, so the chain FirstRelayContainer,
' NOFirstRelayContainer, NOLastRelayContainer, WinchRelayContainer builds a tile one layer at a
' time. Every two-entry layout array is indexed by the ResolutionDisplay value, which therefore
' must be 0 or 1. Entry 0 holds the larger geometry and entry 1 the smaller.
Imports DalnoMex

''' <summary>
''' Base relay tile. The constructor sizes and places every child from the layout arrays. The image
''' lists passed in are kept by reference and read again on every RefreshData call.
''' </summary>
Public Class RelayTestContainersPanel
    Inherits Panel
    Protected m_lblDeviceName As New Label()
    Protected m_lblRelayCurrentValuesLabel As New Label()
    Protected m_lblRelayNumberLabel As New Label()
    Protected m_picRelayOnOffPic As New PictureBox()
    Protected m_picRelaySwitchStatePic As New PictureBox()
    Protected m_objSwitchImageList As New ImageList()
    Protected m_objOnOffImageList As New ImageList()
    ''' <summary>
    ''' Index 0 is 8 pt for the larger layout and index 1 is 6 pt for the smaller. All labels of a
    ''' tile take the entry chosen by ResolutionDisplay.
    ''' </summary>
    Protected lblFont() As Font = {
        New Font("Arial", CSng(8), FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte)),
        New Font("Arial", CSng(6), FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
    }
    Protected lblNameSize() As Size = {
        New System.Drawing.Size(96, 15), New Drawing.Size(80, 9)
    }
    Protected lblNameLocation() As Point = {
        New System.Drawing.Point(8, 16),
        New Drawing.Point(7, 10)
    }
    ''' <summary>
    ''' Whole-tile size is 116x162 in the larger layout and 97x117 in the smaller.
    ''' NOLastRelayContainer derives its right-hand column from this width.
    ''' </summary>
    Protected MySize() As Size = {
        New System.Drawing.Size(116, 162),
        New Drawing.Size(97, 117)
    }
    Protected OnOffPicLocation() As Point = {
        New Point(46, 37),
        New Point(42, 22)
    }
    Protected OnOffPicSize() As Size = {
        New Size(20, 18),
        New Size(11, 12)
        }
    Protected lblNumberSize() As Size = {
         New Size(19, 13),
        New Size(13, 10)
        }
    Protected lblNumberLocation() As Point = {
        New Point(8, 37),
        New Point(8, 22)
    }
    Protected lblCurrentLocation() As Point = {
        New Point(8, 139),
        New Point(7, 102)
    }
    Protected SwitchStatePicSize() As Size =
        {
        New Size(30, 45),
        New Size(25, 42)
        }
    Protected SwitchStatePicLocation() As Point = {
        New Point(41, 74),
        New Point(36, 47)
    }
    ''' <summary>
    ''' RefreshData indexes this by the NCState byte: 0 gives white and 1 gives yellow. Any other
    ''' value falls outside the array and throws IndexOutOfRangeException.
    ''' </summary>
    Protected lblNameBackColor() As Color = {
        Color.White, Color.Yellow
    }
    ''' <summary>
    ''' Every child is positioned relative to the panel, so only the panel's own Location ties the
    ''' tile to the form. Number appears only in control names and in the number label's text.
    ''' </summary>
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False,
                   Optional ByVal NCC As Byte = 0)
        MyBase.New()
        ' Names carry Number as a suffix, e.g. Number 3 gives RelayContainer3, picLight_3 and
        ' picSwitch_3.
        Name = "RelayContainer" + Number.ToString
        Visible = True
        Me.Location = New System.Drawing.Point(Location.X, Location.Y)
        m_objSwitchImageList = SwitchesImages
        m_objOnOffImageList = OnOffImageList
        ' Size is set before any subclass constructor body runs, which matters because
        ' NOLastRelayContainer reads Me.Width to place its labels.
        Me.Size = MySize(ResulotionSize)

        m_lblDeviceName.BackColor = lblNameBackColor(0)
        m_lblDeviceName.Cursor = System.Windows.Forms.Cursors.Default
        m_lblDeviceName.Font = lblFont(ResulotionSize)
        m_lblDeviceName.ForeColor = System.Drawing.SystemColors.ControlText
        m_lblDeviceName.Location = lblNameLocation(ResulotionSize)
        m_lblDeviceName.Name = "lblDeviceName_" & Number
        m_lblDeviceName.RightToLeft = System.Windows.Forms.RightToLeft.No
        m_lblDeviceName.Size = lblNameSize(ResulotionSize)
        m_lblDeviceName.TabIndex = 329
        m_lblDeviceName.Text = " "
        m_lblDeviceName.TextAlign = System.Drawing.ContentAlignment.TopCenter

        m_picRelayOnOffPic.Location = OnOffPicLocation(ResulotionSize)
        m_picRelayOnOffPic.Name = "picLight_" & Number
        m_picRelayOnOffPic.Size = OnOffPicSize(ResulotionSize)
        m_picRelayOnOffPic.TabIndex = 334
        m_picRelayOnOffPic.TabStop = False
        m_picRelayOnOffPic.Visible = True
        ' The tile starts on image 0 of the on/off list, so that list needs at least one image or
        ' the indexer throws.
        m_picRelayOnOffPic.Image = m_objOnOffImageList.Images(0)

        m_picRelaySwitchStatePic.Location = SwitchStatePicLocation(ResulotionSize)
        m_picRelaySwitchStatePic.Name = "picSwitch_" & Number
        m_picRelaySwitchStatePic.Size = SwitchStatePicSize(ResulotionSize)
        m_picRelaySwitchStatePic.TabIndex = 331
        m_picRelaySwitchStatePic.TabStop = False
        m_picRelaySwitchStatePic.Visible = True
        ' Index 2 is the value of SWITCH_STATE.SwitchDown, the same numbering RefreshData uses.
        ' The switch list therefore needs at least three images.
        m_picRelaySwitchStatePic.Image = m_objSwitchImageList.Images(2)

        m_lblRelayCurrentValuesLabel.BackColor = System.Drawing.Color.White
        m_lblRelayCurrentValuesLabel.Cursor = System.Windows.Forms.Cursors.Default
        m_lblRelayCurrentValuesLabel.Font = lblFont(ResulotionSize)
        m_lblRelayCurrentValuesLabel.ForeColor = System.Drawing.SystemColors.ControlText
        m_lblRelayCurrentValuesLabel.Location = lblCurrentLocation(ResulotionSize)
        m_lblRelayCurrentValuesLabel.Name = "lblCurrent_" & Number
        m_lblRelayCurrentValuesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        ' Shares the name label's size, e.g. 96x15 in the larger layout, so both labels have the
        ' same width.
        m_lblRelayCurrentValuesLabel.Size = lblNameSize(ResulotionSize)
        m_lblRelayCurrentValuesLabel.TabIndex = 336
        m_lblRelayCurrentValuesLabel.Text = " "
        m_lblRelayCurrentValuesLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        ' Hidden unless IsCurrent was passed; RefreshData still writes its text either way.
        m_lblRelayCurrentValuesLabel.Visible = IsCurrent

        ' With AutoSize on, the label fits itself to its text, so the lblNumberSize entry set
        ' below is replaced.
        m_lblRelayNumberLabel.AutoSize = True
        m_lblRelayNumberLabel.Font = lblFont(ResulotionSize)
        m_lblRelayNumberLabel.Location = lblNumberLocation(ResulotionSize)
        m_lblRelayNumberLabel.Name = "lblRelayNumber_" & Number
        m_lblRelayNumberLabel.Size = lblNumberSize(ResulotionSize)
        m_lblRelayNumberLabel.TabIndex = 335
        m_lblRelayNumberLabel.Text = Number.ToString()


        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(171, Byte), Integer))
        ' These children are added before any that subclass constructors add, so they come first
        ' in Controls, the collection ShiftControllers walks.
        Controls.AddRange({m_lblDeviceName, m_picRelayOnOffPic, m_picRelaySwitchStatePic, m_lblRelayCurrentValuesLabel, m_lblRelayNumberLabel})
    End Sub
    ''' <summary>
    ''' Repaints the tile from one reading. Enum and byte arguments are used directly as indices,
    ''' e.g. SwitchState 1 picks switch image 1. Image changes go through frmRelays.SetImage rather
    ''' than being assigned here.
    ''' </summary>
    Public Sub RefreshData(ByVal SwitchState As SWITCH_STATE, ByVal ActiveState As ON_OFF,
                           ByVal DisplayName As String, ByVal NCState As Byte, ByVal CurrentVal As Single, ByVal CurrentMinVal As Single, ByVal CurrentMaxVal As Single)
        m_lblDeviceName.BackColor = lblNameBackColor(NCState)
        m_lblDeviceName.Text = DisplayName
        ' The Single becomes text through the language's implicit conversion, which follows the
        ' current culture, e.g. 1.5 shows as "1.5" or "1,5".
        m_lblRelayCurrentValuesLabel.Text = CurrentVal
        ' The numeric value of ActiveState indexes the on/off list; an index past its last image
        ' throws.
        frmRelays.SetImage(m_picRelayOnOffPic, m_objOnOffImageList.Images(ActiveState))
        frmRelays.SetImage(m_picRelaySwitchStatePic, m_objSwitchImageList.Images(SwitchState))
    End Sub

End Class
''' <summary>
''' Builds on the right-column layout of NOLastRelayContainer. It hides the inherited On/Off/Auto
''' labels and adds two captions above and below the switch picture, whose texts depend on Number
''' Mod 5.
''' </summary>
Public Class WinchRelayContainer
    Inherits NOLastRelayContainer
    Protected m_lblManualUp As New Label()
    Protected m_lblManualDown As New Label()
    Protected lblUpSize() As Size = {
        New Size(41, 14),
        New Size(34, 9)}
    Protected lblUpLocation() As Point = {
        New Point(36, 58),
        New Point(31, 36)}
    Protected lblDownLocation() As Point = {
        New Point(36, 121),
        New Point(31, 90)}

    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False)
        ' IsEmergency is fixed to False, so the inherited labels keep their plain On/Off texts.
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent, False)
        ' Hides the three inherited labels first; the remainder-0 case below shows them again.
        ShowHideOnOffAutoLabels()
        m_lblManualUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        m_lblManualUp.Cursor = System.Windows.Forms.Cursors.Default
        m_lblManualUp.Font = lblFont(ResulotionSize)
        m_lblManualUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        m_lblManualUp.Location = lblUpLocation(ResulotionSize)
        m_lblManualUp.Name = "lblManualUp_" & Number
        m_lblManualUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        m_lblManualUp.Size = lblUpSize(ResulotionSize)
        m_lblManualUp.TabIndex = 332
        m_lblManualUp.Text = "Manual"
        m_lblManualUp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        m_lblManualUp.Visible = True
        m_lblManualUp.BringToFront()
        ' Remainder 0 hides this caption and restores the On/Off/Auto labels. Remainders 2 and 4
        ' turn the pair into Close/Open, and remainders 1 and 3 keep Manual/Auto. E.g. 10 gives 0,
        ' 7 gives Close, 6 keeps Manual. Mod keeps the sign of Number, so -2 also lands in the
        ' even branch.
        If (Number Mod 5) Mod 2 = 0 Then
            If Number Mod 5 = 0 Then
                m_lblManualUp.Visible = False
                ShowHideOnOffAutoLabels(True)
            Else
                m_lblManualUp.Text = "Close"
            End If
        Else
            If Number Mod 5 = 0 Then m_lblManualUp.Visible = False
        End If

        ' Styled like the upper caption; it also takes lblUpSize, so both captions share one size.
        m_lblManualDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        m_lblManualDown.Cursor = System.Windows.Forms.Cursors.Default
        m_lblManualDown.Font = lblFont(ResulotionSize)
        m_lblManualDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        m_lblManualDown.Location = lblDownLocation(ResulotionSize)
        m_lblManualDown.Name = "lblManualDown_" & Number
        m_lblManualDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        m_lblManualDown.Size = lblUpSize(ResulotionSize)
        m_lblManualDown.TabIndex = 333
        m_lblManualDown.Text = "Auto"
        m_lblManualDown.TextAlign = System.Drawing.ContentAlignment.TopCenter
        m_lblManualDown.Visible = True
        m_lblManualDown.BringToFront()
        ' Moves the switch picture to the back of the children present now. The captions are only
        ' appended to Controls after this call.
        m_picRelaySwitchStatePic.SendToBack()
        ' Mirrors the upper-caption rule: remainder 0 hides this caption, and 2 or 4 change Auto
        ' to Open.
        If (Number Mod 5) Mod 2 = 0 Then
            If Number Mod 5 = 0 Then
                m_lblManualDown.Visible = False
            Else
                m_lblManualDown.Text = "Open"
            End If
        Else
            If Number Mod 5 = 0 Then m_lblManualDown.Visible = False
        End If
        ' The captions join Controls only here, after the whole base chain has added its children.
        Controls.AddRange({m_lblManualUp, m_lblManualDown})
    End Sub
    ''' <summary>
    ''' Toggles the three labels declared in FirstRelayContainer together; the default False hides
    ''' them.
    ''' </summary>
    Protected Sub ShowHideOnOffAutoLabels(Optional ByVal Show As Boolean = False)
        m_lblAuto.Visible = Show
        m_lblOff.Visible = Show
        m_lblOn.Visible = Show
    End Sub


End Class
''' <summary>
''' Builds exactly the same tile as WinchRelayContainer; only the type differs.
''' </summary>
Public Class WinchFirstRelayContainer
    Inherits WinchRelayContainer
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False)
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent)
    End Sub
End Class



''' <summary>
''' Declares the On/Off/Auto labels and their geometry but neither styles nor adds them;
''' NOFirstRelayContainer does that.
''' </summary>
Public Class FirstRelayContainer
    Inherits RelayTestContainersPanel
    Protected m_lblOn As New Label()
    Protected m_lblOff As New Label()
    Protected m_lblAuto As New Label()
    ''' <summary>
    ''' ShiftControllers indexes this by SHIFT_CONTROLS: SHIFT_RIGHT (0) moves children 23 px right
    ''' and SHIFT_LEFT (1) moves them 23 px left.
    ''' </summary>
    Protected ControlOffset() As Short = {23, -23} ' First Col has 5 controls, the location changes for Display with more columns
    Protected lblsSize() As Size = {
        New Size(33, 17),
        New Size(27, 11)}
    ''' <summary>
    ''' The three labels are stacked 20 px apart in the larger layout (y 71, 91, 111) and about 18
    ''' px apart in the smaller one (52, 70, 89).
    ''' </summary>
    Protected lblOnLocation() As Point = {
        New Point(11, 71),
        New Point(0, 52)}
    Protected lblOffLocation() As Point = {
        New Point(11, 91),
        New Point(0, 70)}
    Protected lblAutoLocation() As Point = {
        New Point(11, 111),
    New Point(0, 89)}
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False)
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent)
    End Sub
End Class
''' <summary>
''' Left-column variant that styles the three mode labels at the left edge and adds them.
''' IsEmergency swaps the texts of the top two.
''' </summary>
Public Class NOFirstRelayContainer
    Inherits FirstRelayContainer
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False,
                   Optional ByVal IsEmergency As Boolean = False)
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent)

        m_lblAuto.BackColor = System.Drawing.SystemColors.AppWorkspace
        m_lblAuto.Cursor = System.Windows.Forms.Cursors.Default
        m_lblAuto.Font = lblFont(ResulotionSize)
        m_lblAuto.ForeColor = System.Drawing.SystemColors.ControlText
        m_lblAuto.Location = lblAutoLocation(ResulotionSize)
        m_lblAuto.Name = "lblAuto1"
        m_lblAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
        m_lblAuto.Size = lblsSize(ResulotionSize)
        m_lblAuto.TabIndex = 339
        m_lblAuto.Text = "Auto"
        m_lblAuto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        m_lblOff.BackColor = System.Drawing.SystemColors.AppWorkspace
        m_lblOff.Cursor = System.Windows.Forms.Cursors.Default
        m_lblOff.Font = lblFont(ResulotionSize)
        m_lblOff.ForeColor = System.Drawing.SystemColors.HighlightText
        m_lblOff.Location = lblOffLocation(ResulotionSize)
        m_lblOff.Name = "lblOff1"
        m_lblOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        m_lblOff.Size = lblsSize(ResulotionSize)
        m_lblOff.TabIndex = 338
        m_lblOff.Text = "Off"
        ' With IsEmergency, the middle label reads On and the top one reads Off, the same swap the
        ' NC tiles apply.
        If IsEmergency Then
            m_lblOff.Text = "On"
        End If
        m_lblOff.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        m_lblOn.BackColor = System.Drawing.SystemColors.AppWorkspace
        m_lblOn.Cursor = System.Windows.Forms.Cursors.Default
        m_lblOn.Font = lblFont(ResulotionSize)
        m_lblOn.ForeColor = System.Drawing.SystemColors.ControlText
        m_lblOn.Location = lblOnLocation(ResulotionSize)
        m_lblOn.Name = "lblOn1"
        m_lblOn.RightToLeft = System.Windows.Forms.RightToLeft.No
        m_lblOn.Size = lblsSize(ResulotionSize)
        m_lblOn.TabIndex = 337
        m_lblOn.Text = "On"
        If IsEmergency Then
            m_lblOn.Text = "Off"
        End If
        m_lblOn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        ' Added after the base children, so these come later in Controls than the base children.
        Controls.AddRange({m_lblOn, m_lblOff, m_lblAuto})
    End Sub
    ''' <summary>
    ''' Shifts each child in Controls at the time of the call, including any added by subclasses, by
    ''' one ControlOffset entry. E.g. SHIFT_RIGHT moves the on/off picture from x 46 to 69 in the
    ''' larger layout. Nothing records the offset, so a second call shifts again.
    ''' </summary>
    Protected Sub ShiftControllers(Optional ByVal LeftOrRight As SHIFT_CONTROLS = 0)
        For I As Integer = 0 To Me.Controls.Count - 1
            Me.Controls(I).Location = New Point(Me.Controls(I).Location.X + ControlOffset(LeftOrRight), Me.Controls(I).Location.Y)
        Next
    End Sub

End Class
''' <summary>
''' Right-column variant: the same mode labels, moved to the tile's right edge.
''' </summary>
Public Class NOLastRelayContainer
    Inherits NOFirstRelayContainer
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False,
                   Optional ByVal IsEmergency As Boolean = False)
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent, IsEmergency)
        ' Right-aligns the labels to the panel width set by the base, e.g. 116 - 33 = 83 in the
        ' larger layout and 97 - 27 = 70 in the smaller. For LowRes, a fixed 69 is used instead.
        Dim BoxOffset As Short = Me.Width - m_lblAuto.Width
        If ResulotionSize = ResolutionDisplay.LowRes Then
            BoxOffset = 69
        End If
        ' Only X changes; each Y comes from the same table NOFirstRelayContainer used.
        m_lblAuto.Location = New System.Drawing.Point(BoxOffset, lblAutoLocation(ResulotionSize).Y)
        m_lblOff.Location = New System.Drawing.Point(BoxOffset, lblOffLocation(ResulotionSize).Y)
        m_lblOn.Location = New System.Drawing.Point(BoxOffset, lblOnLocation(ResulotionSize).Y)
    End Sub
End Class
''' <summary>
''' Left-column tile whose top two labels read Off/On, the same result as passing IsEmergency True.
''' </summary>
Public Class NCFirstRelayContainer
    Inherits NOFirstRelayContainer
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
               ByVal Location As Point,
               ByVal Number As Short,
               ByVal DeviceName As String,
               ByVal SwitchesImages As ImageList,
               ByVal OnOffImageList As ImageList,
               Optional ByVal IsCurrent As Boolean = False)
        ' Passes IsEmergency False and then swaps the texts itself.
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent, False)
        m_lblOff.Text = "On"
        m_lblOn.Text = "Off"
    End Sub
End Class
''' <summary>
''' Right-column version of the same Off/On swap.
''' </summary>
Public Class NCLastRelayContainer
    Inherits NOLastRelayContainer
    Public Sub New(ByVal ResulotionSize As ResolutionDisplay,
                   ByVal Location As Point,
                   ByVal Number As Short,
                   ByVal DeviceName As String,
                   ByVal SwitchesImages As ImageList,
                   ByVal OnOffImageList As ImageList,
                   Optional ByVal IsCurrent As Boolean = False)
        MyBase.New(ResulotionSize, Location, Number, DeviceName, SwitchesImages, OnOffImageList, IsCurrent, False)
        m_lblOff.Text = "On"
        m_lblOn.Text = "Off"
    End Sub
End Class


''' <summary>
''' Standalone red caption with fixed geometry at (19, 228) and 78x14 that does not depend on
''' ResolutionDisplay.
''' </summary>
Public Class EmergencyLabel
    Inherits Label
    Public Sub New()
        MyBase.New()
        BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Cursor = System.Windows.Forms.Cursors.Default
        Font = New System.Drawing.Font("Arial", CSng(8), FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        ForeColor = System.Drawing.Color.Red
        Location = New System.Drawing.Point(19, 228)
        Name = "lblEmergency6"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        Size = New System.Drawing.Size(78, 14)
        TabIndex = 391
        Text = "Emergency"
        TextAlign = System.Drawing.ContentAlignment.TopCenter
    End Sub
End Class
''' <summary>
''' The base constructor runs first and then every property is set again here, so only the 6 pt font
''' and the 55x9 size differ; Location stays at (19, 228).
''' </summary>
Public Class SmallEmergencyLabel
    Inherits EmergencyLabel
    Public Sub New()
        MyBase.New()
        BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Cursor = System.Windows.Forms.Cursors.Default
        Font = New System.Drawing.Font("Arial", CSng(6), FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        ForeColor = System.Drawing.Color.Red
        Location = New System.Drawing.Point(19, 228)
        Name = "lblEmergency6"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        Size = New System.Drawing.Size(55, 9)
        TabIndex = 391
        Text = "Emergency"
        TextAlign = System.Drawing.ContentAlignment.TopCenter
    End Sub
End Class
