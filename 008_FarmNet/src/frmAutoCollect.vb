' A settings dialog that edits config_set.AutoCollect_set: whether auto collect is active, how
' often it runs and the daily collect time. On load it fills the localized texts and the interval
' list, then shows the stored values. The checkbox and combo events all end in
' HandleResulotionSelect, which decides whether the time controls or the interval note are
' visible. The spinner does not hold a value of its own: each step moves m_objTempTime by one hour
' and writes it back as "HH:00". Save writes the settings only when an interval has been picked.
Imports DalnoMex

Public Class frmAutoCollect
    ''' <summary>
    ''' Counts spinner steps since the last reset; at 25 the spinner is put back to 1.
    ''' </summary>
    Dim m_intCounter As Integer = 1
    ''' <summary>
    ''' The collect time being edited, seeded from the stored "HH:mm" text; only its hour is ever
    ''' shown.
    ''' </summary>
    Dim m_objTempTime As DateTime
    ''' <summary>
    ''' Previous spinner value, compared with the new one to tell an up step from a down step.
    ''' </summary>
    Dim m_intLastValue As Integer
    Dim m_boolCountingEnable As Boolean = True
    ''' <summary>
    ''' The language texts must be loaded first, because LoadSetting and HandleResulotionSelect find
    ''' the selection by comparing against those localized strings.
    ''' </summary>
    Private Sub frmAutoCollect_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadLanguage()
        LoadSetting()
    End Sub
    Private Sub LoadLanguage()
        Me.Text = Language("COMMON_autocollect") & " " & Language("COMMON_Menu_Setup0")
        Me.lblCollectAt.Text = Language("COMMON_Collect_At")
        Me.btnClose.Text = Language("COMMON_Close")
        Me.btnSave.Text = Language("COMMON_Save")
        Me.btnCollectSetting.Text = Language("COMMON_CollectSetup")
        Me.lblResulotionNote.Text = Language("COMMON_AutoCollectResulotionNote")
        ' One item per enum value in order, so the item at index i stands for enum value i + 6
        ' when saving; only OnceADay, the last item, lacks the "Every" prefix.
        For intCnt As COLLECT_RESULOTION = COLLECT_RESULOTION.OnceHour To COLLECT_RESULOTION.OnceADay
            If Not intCnt = COLLECT_RESULOTION.OnceADay Then
                Me.cmbAutoCollectResulotion.Items.Add(Language("COMMON_Every") & " " & Language("COMMON_CollectResulotion_" & intCnt.ToString))
            Else
                Me.cmbAutoCollectResulotion.Items.Add(Language("COMMON_CollectResulotion_" & intCnt.ToString))
            End If
        Next
    End Sub
    Private Sub LoadSetting()
        chkActivate.Checked = config_set.AutoCollect_set.AutoCollectActive
        Me.txtOnceADayTime.Text = config_set.AutoCollect_set.CollectTime
        Me.cmbAutoCollectResulotion.Text = Language("COMMON_Select")
        If config_set.AutoCollect_set.TimeIntervals = COLLECT_RESULOTION.OnceADay Then
            Me.cmbAutoCollectResulotion.Text = Language("COMMON_CollectResulotion_" & _
                                                                       config_set.AutoCollect_set.TimeIntervals.ToString)
        Else
            Me.cmbAutoCollectResulotion.Text = Language("COMMON_Every") & " " & Language("COMMON_CollectResulotion_" & _
                                                                               config_set.AutoCollect_set.TimeIntervals.ToString)
        End If
        ' CollectTime must be at least five characters with hours at 0–1 and minutes at 3–4,
        ' otherwise Substring throws; for example "07:30" gives 07:30 today.
        m_objTempTime = New DateTime(Now.Year, Now.Month, Now.Day, Val(Me.txtOnceADayTime.Text.Substring(0, 2)), Val(Me.txtOnceADayTime.Text.Substring(3, 2)), 0)
        If Not chkActivate.Checked Then
            Me.cmbAutoCollectResulotion.Visible = False
            Me.lblIntervals.Visible = False
            Me.lblResulotionNote.Visible = False
            Me.NumericUpDown1.Visible = False
            Me.lblCollectAt.Visible = False
            Me.txtOnceADayTime.Visible = False
            ' Putting the text back to the Select prompt makes Save refuse until an interval is
            ' chosen again.
            Me.cmbAutoCollectResulotion.Text = Language("COMMON_Select")
        Else
            Me.cmbAutoCollectResulotion.Visible = True
            Me.lblIntervals.Visible = True
        End If
        ' Runs last so its visibility choices override the ones set above.
        HandleResulotionSelect()
    End Sub
    Private Sub NumericUpDown1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ' Ignores changes raised while the form is not yet shown.
        If Not Me.Visible Then Exit Sub
        If m_boolCountingEnable Then
            If m_intLastValue < Me.NumericUpDown1.Value Then
                ' Crossing midnight also changes the date, but only the hour is used: 23:00
                ' stepped up shows "00:00". Any minutes are dropped, so "07:30" stepped up becomes
                ' "08:00".
                m_objTempTime = DateAdd(DateInterval.Hour, 1, m_objTempTime)
            Else
                m_objTempTime = DateAdd(DateInterval.Hour, -1, m_objTempTime)
            End If
            m_intLastValue = Convert.ToInt32(Me.NumericUpDown1.Value)
            Me.txtOnceADayTime.Text = String.Format("{0:00}", m_objTempTime.TimeOfDay.Hours) & ":00"
            m_intCounter += 1
            If m_intCounter = 25 Then
                m_boolCountingEnable = False
                ' The flag is cleared first so the ValueChanged raised by this reset takes the
                ' Else branch and does not move the time; clearing m_intLastValue makes the next
                ' increase count as a step up.
                NumericUpDown1.Value = 1
                m_boolCountingEnable = True
                m_intLastValue = 0
                m_intCounter = 1
            End If
        Else
            m_boolCountingEnable = True
        End If
    End Sub
    Private Sub cmbAutoCollectResulotion_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAutoCollectResulotion.SelectedIndexChanged
        HandleResulotionSelect()
    End Sub
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        If Me.cmbAutoCollectResulotion.Text <> Language("COMMON_Select") Then
            config_set.AutoCollect_set.AutoCollectActive = Me.chkActivate.Checked
            ' Relies on the item order built in LoadLanguage: index 0 maps to enum value 6.
            config_set.AutoCollect_set.TimeIntervals = CType(Me.cmbAutoCollectResulotion.SelectedIndex + 6, COLLECT_RESULOTION)
            config_set.AutoCollect_set.CollectTime = Me.txtOnceADayTime.Text
            Me.Close()
        Else
            MessageBox.Show("You must Activate Auto Collect", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.cmbAutoCollectResulotion.Focus()
            Me.cmbAutoCollectResulotion.Select()

        End If
    End Sub
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub HandleResulotionSelect()
        ' Only the daily option needs a time of day, so the hour controls are shown just for it.
        If Me.cmbAutoCollectResulotion.Text = Language("COMMON_CollectResulotion_OnceADay") Then
            Me.lblCollectAt.Visible = True
            Me.txtOnceADayTime.Visible = True
            Me.NumericUpDown1.Visible = True
            Me.lblResulotionNote.Visible = False
        Else
            Me.lblCollectAt.Visible = False
            Me.txtOnceADayTime.Visible = False
            Me.NumericUpDown1.Visible = False
        End If

        ' The note appears only when collecting is active and a real interval other than the last
        ' item (OnceADay) is selected.
        If Me.cmbAutoCollectResulotion.Text <> Language("COMMON_Select") And Me.cmbAutoCollectResulotion.SelectedIndex >= 0 _
           And Me.cmbAutoCollectResulotion.SelectedIndex < Me.cmbAutoCollectResulotion.Items.Count - 1 _
           And chkActivate.Checked = True Then
            Me.lblResulotionNote.Visible = True
        Else
            Me.lblResulotionNote.Visible = False
        End If
    End Sub

    Private Sub chkActivate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkActivate.CheckedChanged
        If Me.chkActivate.Checked Then
            Me.cmbAutoCollectResulotion.Enabled = True
            Me.lblIntervals.Enabled = True
            Me.lblResulotionNote.Enabled = True

            Me.cmbAutoCollectResulotion.Visible = True
            Me.lblIntervals.Visible = True

            ' The time controls are hidden here; HandleResulotionSelect below shows them again if
            ' the daily option is still selected.
            Me.NumericUpDown1.Visible = False
            Me.lblCollectAt.Visible = False
        Else
            Me.cmbAutoCollectResulotion.Enabled = False
            Me.lblIntervals.Enabled = False
            Me.lblResulotionNote.Enabled = False
            Me.cmbAutoCollectResulotion.Visible = False
            Me.lblIntervals.Visible = False
            Me.lblResulotionNote.Visible = False

            Me.NumericUpDown1.Visible = False
            Me.lblCollectAt.Visible = False
            Me.txtOnceADayTime.Visible = False
        End If
        HandleResulotionSelect()
    End Sub

    Private Sub btnCollectSetting_Click(sender As System.Object, e As System.EventArgs) Handles btnCollectSetting.Click
        mySite.LoadCollectSettingForm(True)
    End Sub
End Class
