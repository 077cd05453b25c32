''' <summary>
''' Keeps one relay-layout panel per house number in a dictionary and places the close-button strip
''' below the layout shown. AddPanel registers a layout and, on its first call only, sizes the form
''' to that panel and moves it to the top-left of the screen's working area. RefreshDisplay then
''' pushes relay readings into the named containers of a registered layout. Closing the form sets
''' the focused house's relay test status to off.
''' </summary>
Public Class frmRelaysLayout

    Private m_listLayouts As New Dictionary(Of Short, Panel)
    Private m_intCurrentDisplayedHouseLayout As Short
    Private m_objCurrentDisplayLayout As Panel
    ''' <summary>
    ''' Guards the one-time sizing in AddPanel; once True, later calls leave the form's size and
    ''' position unchanged.
    ''' </summary>
    Public b As Boolean = False

    Private Sub frmRelaysLayout_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        btnClose.Text = Language("COMMON_Close")
        lblReverse.Text = Language("COMMON_Reversed_Relay")
    End Sub

    Public Sub AddPanel(ByVal HouseNumber As Short, ByVal Layout As Panel)

        ' The current house number is updated even for a house already registered, but a duplicate
        ' key is not added again, so the earlier panel stays in place.
        m_intCurrentDisplayedHouseLayout = HouseNumber
        If Not (m_listLayouts.ContainsKey(HouseNumber)) Then
            m_listLayouts.Add(HouseNumber, Layout)
            '' set and save the last house that we are in its layout
            m_listLayouts(m_intCurrentDisplayedHouseLayout).Visible = True
            m_objCurrentDisplayLayout = m_listLayouts(m_intCurrentDisplayedHouseLayout)
            m_objCurrentDisplayLayout.BringToFront()
            Me.Controls.Add(m_objCurrentDisplayLayout)
        End If
        If b = False Then
            ''  update btn close
            pnlFormBtn.Size = New System.Drawing.Size(m_objCurrentDisplayLayout.Width, pnlFormBtn.Height)
            pnlFormBtn.Location = New System.Drawing.Point(m_objCurrentDisplayLayout.Location.X, m_objCurrentDisplayLayout.Location.Y + m_objCurrentDisplayLayout.Height)
            Me.Width = m_objCurrentDisplayLayout.Width
            Me.Size = New System.Drawing.Size(Me.Width, Me.pnlFormBtn.Location.Y + Me.pnlFormBtn.Height)
            ' Centres the control horizontally in the strip, e.g. strip width 400 and label width
            ' 100 give X = 200 - 50 = 150.
            Me.pnlFormBtn.Controls("lblBtnCloseBackround").Location = New Point(Me.pnlFormBtn.Width / 2 - Me.pnlFormBtn.Controls("lblBtnCloseBackround").Width / 2, 0)
            Me.pnlFormBtn.Controls("BtnClose").Location = New Point(Me.pnlFormBtn.Width / 2 - Me.pnlFormBtn.Controls("BtnClose").Width / 2, 0)
            Me.Location = New System.Drawing.Point(My.Computer.Screen.WorkingArea.Left, My.Computer.Screen.WorkingArea.Top)
            b = True
        End If
    End Sub

    Public Sub RefreshDisplay(ByVal HouseNumber As Short, ByVal RereshedData As SortedList(Of Short, PlatinumPro.modConsts.RelaysTestData))

        ' Unregistered house numbers are ignored without error.
        If Not (m_listLayouts.ContainsKey(HouseNumber)) Then Exit Sub
        m_objCurrentDisplayLayout = m_listLayouts(HouseNumber)
        For Each item As PlatinumPro.modConsts.RelaysTestData In RereshedData.Values
            Try
                ' Containers are found by name, e.g. relay 3 gives "RelayContainer3"; a missing or
                ' differently typed control throws, and the empty Catch lets the remaining relays
                ' still refresh.
                CType(m_objCurrentDisplayLayout.Controls("RelayContainer" & item.RelayNumber.ToString), RelayTestContainersPanel).RefreshData(item.ControllerData.SwitchAutoManualState, item.ControllerData.OnOffState, item.DeviceName, _
                                                               item.ControllerData.IsNC, item.ControllerData.CurrentValue, _
                                                              item.ControllerData.CurrentMinValue, item.ControllerData.CurrentMaxValue)
            Catch ex As Exception

            End Try
        Next
        Me.Invalidate()

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        mySite.m_objHouseInFocus.Value.RelayTestStatus = DalnoMex.RelayTestStaus.Is_Off
        Me.Close()
    End Sub

End Class
