' Refreshes the relay test form for one bank of eight switch cards: cards 1–8 with relays 1–40, or
' cards 9–16 with relays 41–80. The outer loop sets each card's On/Off/Auto captions and emergency
' label. An inner loop fills five relay rows per card with number, name, current, state labels,
' picture and light. Controls are looked up by name, so their numeric suffixes must match the
' counters kept here.
Imports DalnoMex

Partial Public Class cControl2_23
    Inherits BasePlatinumController

    Public Overrides Sub UpdateRelays(Optional ByVal WithCurrentSense As Boolean = False)
        Dim RelayNo As Integer
        Dim SwCard As Integer
        Dim StartCell As Integer
        Dim EndCell As Integer
        Dim GroupBox As Integer
        Dim LinkCellNum As Integer
        Dim SwitchNo As Integer
        Dim GrpbxNo As Integer
        Dim CardNum As Integer
        Dim TextOn As String = "", TextOff As String = "", TextAuto As String = ""
        Dim PicBox As PictureBox

        Try

            ' The flag picks the bank; the extension view numbers relays from 41, right after the
            ' 40 relays of cards 1–8.
            If read_relay_extension = False Then
                LinkCellNum = 1
                StartCell = 1
                EndCell = 8
            Else
                LinkCellNum = 41
                StartCell = 9
                EndCell = 16
            End If

            ' GrpbxNo counts relay rows across all eight cards (1 to 40) and is never reset per
            ' group box, so a name such as lblName17 is unique on the form. CardNum is the card's
            ' position 1–8 within the bank.
            GrpbxNo = 1
            CardNum = 1


            For SwCard = StartCell To EndCell

                ' Two cards share one group box, giving the ceiling of CardNum/2: card 3 gives 3 \
                ' 2 + 1 = 2, and card 4 gives 4 \ 2 = 2.
                If CardNum Mod 2 = 0 Then GroupBox = CardNum \ 2 Else GroupBox = (CardNum \ 2) + 1
                ' The three captions start empty, and this call is the only step before they are
                ' written to the card's labels.
                g_objRelaysTest.SetCardLabels(SwCard, TextOn, TextOff, TextAuto)

                If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblOn" & CardNum).Text = TextOn
                If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblOff" & CardNum).Text = TextOff
                If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblAuto" & CardNum).Text = TextAuto

                SwitchNo = 1
                ' Each card has five relays, and LinkCellNum, GrpbxNo and SwitchNo all advance at
                ' the loop end, so card 2 of the standard bank covers relays 6–10.
                Do
                    ' Shows the relay number with two digits, so 7 becomes "07".
                    m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblSwitchNo" & GrpbxNo).Text = String.Format("{0:00}", LinkCellNum)
                    'if i relay has current sense media then show them else hide all lable i
                    If WithCurrentSense = True Then
                        m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblCurrent" & GrpbxNo).Visible = g_objRelaysTest.IsCurrentRelays(LinkCellNum)
                        m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblCurrent" & GrpbxNo).Text = g_objRelaysTest.RelayCurrent(LinkCellNum)
                        m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblCurrent" & GrpbxNo).BackColor = g_objRelaysTest.RelayCurrentBackround(LinkCellNum)
                    Else
                        m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblCurrent" & GrpbxNo).Visible = False
                    End If

                    If m_frmRelaysTestLayout IsNot Nothing Then
                        m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblName" & GrpbxNo).Text = g_objRelaysTest.RelayName(LinkCellNum)
                        ' Yellow marks a normally closed relay, and white marks any other.
                        If g_objRelaysTest.IsNormallyClosed(LinkCellNum) Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblName" & GrpbxNo).BackColor = Color.Yellow Else m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblName" & GrpbxNo).BackColor = Color.White
                    End If

                    If m_frmRelaysTestLayout IsNot Nothing Then g_objRelaysTest.SetRelayLabels(LinkCellNum, SwCard, m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblRelayDown" & GrpbxNo), m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("lblRelayUp" & GrpbxNo))

                    PicBox = Nothing
                    If m_frmRelaysTestLayout IsNot Nothing Then PicBox = m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("PB" & GrpbxNo)
                    ' RelayImage is 1-based and 0 means no image: 0 hides the picture, while 3
                    ' selects ImgListRelay item 2.
                    If g_objRelaysTest.RelayImage(LinkCellNum, SwCard) = 0 Then
                        If m_frmRelaysTestLayout IsNot Nothing Then PicBox.Visible = False
                    Else
                        If m_frmRelaysTestLayout IsNot Nothing Then PicBox.Visible = True
                        If m_frmRelaysTestLayout IsNot Nothing Then frmRelays.SetImage(PicBox, CType(m_frmRelaysTestLayout, frmRelays).ImgListRelay.Images.Item(g_objRelaysTest.RelayImage(LinkCellNum, SwCard) - 1))
                    End If

                    PicBox = Nothing
                    If m_frmRelaysTestLayout IsNot Nothing Then PicBox = m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBox).Controls("Light" & GrpbxNo)
                    ' Unlike the relay image, RelayLight is used directly as a 0-based
                    ' ImgListLight index.
                    If m_frmRelaysTestLayout IsNot Nothing Then frmRelays.SetImage(PicBox, CType(m_frmRelaysTestLayout, frmRelays).ImgListLight.Images.Item(g_objRelaysTest.RelayLight(LinkCellNum)))

                    LinkCellNum += 1
                    GrpbxNo += 1
                    SwitchNo += 1
                Loop Until SwitchNo > 5

                ' The emergency label is keyed by the absolute card number, so in the extension
                ' view it is 9–16.
                If g_objRelaysTest.SwitchCardType(SwCard) = RelayCardType.Emergency Then
                    If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.ShowHideEmergencyLable(SwCard, True)
                Else
                    If g_objRelaysTest.SwitchCardType(SwCard) <> RelayCardType.Emergency Then
                        If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.ShowHideEmergencyLable(SwCard, False)
                    End If
                End If
                CardNum += 1
            Next SwCard

        Catch ex As Exception

        End Try
        ' Runs whether or not the loops finished, because any exception above is caught and
        ' discarded.
        _RelayTestStatus = RelayTestStaus.Show

    End Sub

End Class
