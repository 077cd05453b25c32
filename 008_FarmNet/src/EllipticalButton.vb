' Draws a button clipped to an ellipse, painting its outline arcs, text, an optional 16x16 image
' and a dotted focus ring itself. The mouse, keyboard and focus handlers only set three Boolean
' flags and call Invalidate. OnPaint then reads those flags and the chosen Style to pick pen
' colours and pixel offsets. A left mouse down sets the pressed state, and a left mouse up, a
' click or a Space key release clears it. The class declares its own MouseDown, MouseUp, KeyDown,
' MouseEnter, MouseLeave and click events and raises them from the overrides.
Imports System.ComponentModel

<System.Drawing.ToolboxBitmap(GetType(Button))>
Partial Public Class EllipticalButton

    ''' <summary>
    ''' Makes OnPaint swap the arc colours and shift the text and image down and right, so the
    ''' button looks pushed in.
    ''' </summary>
    Private mousePressed As Boolean = False
    ''' <summary>
    ''' Set and cleared by the focus overrides; while True, OnPaint adds the dotted inner ellipse.
    ''' </summary>
    Private MeGotFocus As Boolean = False
    ''' <summary>
    ''' Only the non-Standard branch of OnPaint reads this flag.
    ''' </summary>
    Private MouseOver As Boolean = False
    Private ButtonStyle As Style = Style.Standard
    Private ButtonImage As Image = Nothing

    Public Sub New()
        InitializeComponent()
        ' ResizeRedraw repaints the whole control on resize, and the ellipse depends on both
        ' dimensions. The UserPaint flags route all drawing through OnPaint into a double buffer.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
    End Sub

#Region "Properties"
    <Browsable(True), DefaultValue(GetType(Drawing.Image), Nothing), Category("Appearance")>
    Public Property Image() As Drawing.Image
        Get
            Return ButtonImage
        End Get
        Set(ByVal value As Drawing.Image)
            ButtonImage = value
            ' The image is drawn only in OnPaint, so a new value needs a repaint to appear.
            Invalidate()
        End Set
    End Property

    <Browsable(True)>
    Public Overloads Property BackgroundImage() As Image
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal value As Image)
            MyBase.BackgroundImage = value
        End Set
    End Property

    <Description("Gets or sets the text associated with this control.")>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' OnPaint measures and draws the text itself, so a change must trigger a repaint.
            Invalidate()
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Gets or sets the flat style appearance of the button control.")>
    Public Overridable Property FlatStyle() As Style
        Get
            Return ButtonStyle
        End Get
        Set(value As Style)
            ButtonStyle = value
            Invalidate()
        End Set
    End Property
#End Region

#Region "Draw Events"
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim gp As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
            Dim g As Graphics = e.Graphics
            Dim defaultBrush As SolidBrush = New SolidBrush(Drawing.Color.Transparent)
            Dim lightPen, darkPen As Pen
            Dim textBrush As SolidBrush = New SolidBrush(Me.ForeColor)
            Dim flatRect, buttonRect As RectangleF

            ' Angles run clockwise from the x-axis, so the sweep of -180 from 180 draws the bottom
            ' half and +180 draws the top half. When not pressed, the top is light and the bottom
            ' dark; pressing swaps them for a sunken look.
            If ButtonStyle = Style.Standard Then
                If mousePressed = True Then
                    lightPen = New Pen(SystemColors.ControlLightLight, 1.0F)
                    darkPen = New Pen(SystemColors.ControlDarkDark, 1.0F)
                Else
                    lightPen = New Pen(SystemColors.ControlDarkDark, 1.0F)
                    darkPen = New Pen(SystemColors.ControlLightLight, 1.0F)
                End If

                flatRect = New RectangleF(0, 0, Me.Width, Me.Height)
                ' The arcs are inset by one pixel so the 1px outline stays inside the elliptical
                ' region set from flatRect.
                buttonRect = New RectangleF(1, 1, Me.Width - 2, Me.Height - 2)

                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                gp.AddEllipse(flatRect)
                ' Clips both painting and mouse hit-testing to the ellipse, so the corners of the
                ' bounding box belong to whatever is behind the control.
                Me.Region = New Region(gp)
                g.DrawArc(lightPen, buttonRect, 180, -180)
                g.DrawArc(darkPen, buttonRect, 180, 180)

                Dim strSize As SizeF
                strSize = g.MeasureString(Me.Text, Me.Font)

                If mousePressed = True Then
                    If ButtonImage Is Nothing Then
                        ' The text is centred and then pushed 2px right and down. For Width 100,
                        ' Height 40 and text 40x15, that gives x = (103-40)/2+2 = 33.5 and y =
                        ' (42-15)/2+2 = 15.5.
                        g.DrawString(Me.Text, Me.Font, textBrush, ((Width + 3 - strSize.Width) / 2) + 2, ((Height + 2 - strSize.Height) / 2) + 2)
                    Else
                        ' The image sits about a twelfth of the width in from the left. For Width
                        ' 100 and Height 40, it lands at x = CInt(103/12+1) = 10 and y = 14, and
                        ' the text then starts at 10+16+3 = 29.
                        Dim imagePoint As New Point(CInt((Width + 3) / 12 + 1), CInt((Height + 2 - 16) / 2 + 1))
                        Dim imageRec As New Rectangle(imagePoint, New Size(16, 16))
                        g.DrawImage(ButtonImage, imageRec)
                        g.DrawString(Me.Text, Me.Font, textBrush, imageRec.X + imageRec.Width + 3, ((Height + 2 - strSize.Height) / 2) + 2)
                    End If
                Else
                    If ButtonImage Is Nothing Then
                        g.DrawString(Me.Text, Me.Font, textBrush, ((Width + 3 - strSize.Width) / 2), ((Height + 2 - strSize.Height) / 2))
                    Else
                        Dim imagePoint As New Point(CInt((Width + 3) / 12), CInt((Height + 2 - 16) / 2))
                        Dim imageRec As New Rectangle(imagePoint, New Size(16, 16))
                        g.DrawImage(ButtonImage, imageRec)
                        g.DrawString(Me.Text, Me.Font, textBrush, imageRec.X + imageRec.Width + 3, ((Height + 2 - strSize.Height) / 2))
                    End If
                End If
            Else
                ' Away from the mouse, both arcs draw as a flat 1.5px ControlDark ring. On hover
                ' the raised colours appear, and pressing makes both arcs ControlDarkDark.
                If MouseOver = True Then
                    If mousePressed = True Then
                        lightPen = New Pen(SystemColors.ControlDarkDark, 1.0F)
                        darkPen = New Pen(SystemColors.ControlDarkDark, 1.0F)
                    Else
                        lightPen = New Pen(SystemColors.ControlDarkDark, 1.0F)
                        darkPen = New Pen(SystemColors.ControlLightLight, 1.0F)
                    End If
                Else
                    lightPen = New Pen(SystemColors.ControlDark, 1.5F)
                    darkPen = New Pen(SystemColors.ControlDark, 1.5F)
                End If

                flatRect = New RectangleF(0, 0, Me.Width, Me.Height)
                buttonRect = New RectangleF(1, 1, Me.Width - 2, Me.Height - 2)

                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                gp.AddEllipse(flatRect)
                Me.Region = New Region(gp)
                g.DrawArc(lightPen, buttonRect, 180, -180)
                g.DrawArc(darkPen, buttonRect, 180, 180)

                Dim strSize As SizeF
                strSize = g.MeasureString(Me.Text, Me.Font)

                If mousePressed = True Then
                    If ButtonImage Is Nothing Then
                        ' In this style, text without an image moves only 1px when pressed, while
                        ' the image path below still moves 2px.
                        g.DrawString(Me.Text, Me.Font, textBrush, ((Width + 3 - strSize.Width) / 2) + 1, ((Height + 2 - strSize.Height) / 2) + 1)
                    Else
                        Dim imagePoint As New Point(CInt((Width + 3) / 12 + 2), CInt((Height + 2 - 16) / 2 + 2))
                        Dim imageRec As New Rectangle(imagePoint, New Size(16, 16))
                        g.DrawImage(ButtonImage, imageRec)
                        g.DrawString(Me.Text, Me.Font, textBrush, imageRec.X + imageRec.Width + 3, ((Height + 2 - strSize.Height) / 2) + 2)
                    End If

                Else
                    If ButtonImage Is Nothing Then
                        g.DrawString(Me.Text, Me.Font, textBrush, ((Width + 3 - strSize.Width) / 2), ((Height + 2 - strSize.Height) / 2))
                    Else
                        Dim imagePoint As New Point(CInt((Width + 3) / 12), CInt((Height + 2 - 16) / 2))
                        Dim imageRec As New Rectangle(imagePoint, New Size(16, 16))
                        g.DrawImage(ButtonImage, imageRec)
                        g.DrawString(Me.Text, Me.Font, textBrush, imageRec.X + imageRec.Width + 3, ((Height + 2 - strSize.Height) / 2))
                    End If
                End If
            End If

            If MeGotFocus = True Then
                Dim focusRectangle As New Rectangle
                Dim focusPen As New Pen(Color.Black, 1.3F)
                focusPen.DashStyle = Drawing2D.DashStyle.Dot
                focusPen.DashCap = Drawing2D.DashCap.Round

                ' Inset by 4px on each side, so the dotted ring sits inside the outline. Width 100
                ' and Height 40 give a 92x32 ellipse.
                focusRectangle = New Rectangle(4, 4, Width - 8, Height - 8)
                g.DrawEllipse(focusPen, focusRectangle)
                focusPen.Dispose()
            End If

            defaultBrush.Dispose()
            ' Every branch of both styles assigns both pens, so they are always set by this point.
            lightPen.Dispose()
            darkPen.Dispose()
            textBrush.Dispose()
            gp.Dispose()
        Catch ex As Exception
            ' Paint errors are shown to the user instead of propagating out of OnPaint.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Protected Overrides Sub OnResize(e As System.EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
    End Sub
#End Region

#Region "Mouse Events"
    Public Event MouseDown(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' MyBase.OnMouseDown is not called, so this class's own MouseDown event is raised instead.
    ''' Only the left button changes state. Focus() fires OnGotFocus, which makes the focus ring
    ''' appear.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RaiseEvent MouseDown(Me, e)

            mousePressed = True
            Me.Focus()
            Me.Invalidate()
        End If
    End Sub

    Public Event MouseUp(ByVal sender As Object, ByVal e As EventArgs)
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        ' Other buttons are ignored, so releasing a right button does not clear a press made with
        ' the left one.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RaiseEvent MouseUp(Me, e)

            mousePressed = False
            Me.Invalidate()
        End If
    End Sub
#End Region

#Region "Focus Events"
    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MeGotFocus = True
        Me.Invalidate()
        MyBase.OnGotFocus(e)
    End Sub
    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        MeGotFocus = False
        Me.Invalidate()
        MyBase.OnLostFocus(e)
    End Sub
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' No pressed state is set here, so holding Space gives no pushed-in look before the
        ' release.
        RaiseEvent KeyDown(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Releasing Space acts as a click and passes the KeyEventArgs as the EventArgs of click.
        If e.KeyCode = Keys.Space Then
            mousePressed = False
            Me.Invalidate()
            RaiseEvent click(Me, e)
        End If
    End Sub
#End Region

#Region "Mouse Move"
    Public Event MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
    Protected Overrides Sub OnMouseEnter(e As System.EventArgs)
        ' Hover changes the drawing only in non-Standard styles, but every enter and leave still
        ' repaints.
        MouseOver = True
        RaiseEvent MouseEnter(Me, e)
        Me.Invalidate()
    End Sub

    Public Event MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
    Protected Overrides Sub OnMouseLeave(e As System.EventArgs)
        MouseOver = False
        RaiseEvent MouseLeave(Me, e)
        Me.Invalidate()
    End Sub
#End Region

#Region "Events"
    Public Shadows Event click(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Clears any pressed look left over and raises this class's click event without calling
    ''' MyBase.OnClick.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        mousePressed = False
        Me.Invalidate()
        RaiseEvent click(Me, e)
    End Sub
#End Region

End Class
