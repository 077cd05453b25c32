''' <summary>
''' Shows one checkbox per controller ID, laid out in columns, and pre-checks a box when that house
''' is in the farm's collect list. It then reports back which boxes the user left checked. New
''' stores the IDs, and the Load event builds the boxes and then the Select All / Clear All radio
''' buttons. Every box change decides again whether OK may be pressed. OK and Close both copy the
''' check states into HousesSelectedForDownloadStatus before closing, so the caller reads that
''' property once the dialog has ended.
''' </summary>
Public Class frmHouseSelectionForSaveAndLoad
    Private m_listIntControllersIDsList As List(Of Integer)
    Private m_objCtrlCheckBox As CheckBox

    ''' <summary>
    ''' Filled only by Btn_Close_Save, so it stays empty if the form is closed any other way, such
    ''' as from the title bar.
    ''' </summary>
    Private m_listBoolHousesSelectedForDownloadStatus As New List(Of Boolean)
    Public Sub New(ByVal ControllersIDsList As List(Of Integer))
        InitializeComponent()
        ' The list must hold at least one ID, because LoadCheckBoxes reads index 0 without
        ' checking the count.
        m_listIntControllersIDsList = ControllersIDsList
    End Sub

    Public ReadOnly Property HousesSelectedForDownloadStatus As List(Of Boolean)
        Get
            Return m_listBoolHousesSelectedForDownloadStatus
        End Get
    End Property

    Private Sub frmHouseSelectionForSaveAndLoad_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Initialize()
    End Sub

    Private Sub Initialize()
        ' The checkboxes must exist before the loop below, and LoadCheckBoxes must widen the form
        ' before the buttons are centred on its width.
        LoadCheckBoxes()

        Dim chkselectAll As New RadioButton
        ' True only when every checkbox starts checked, and this picks which of the two radio
        ' buttons starts selected. RadioButton does not derive from CheckBox, so the radio buttons
        ' never count in this loop or in the other CheckBox loops.
        Dim testAll As Boolean = True
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is CheckBox Then
                If Not CType(ctrl, CheckBox).Checked Then
                    testAll = False
                    Exit For
                End If
            End If
        Next
        chkselectAll.Left = Me.Size.Width / 2 - 90
        chkselectAll.Top = BtnSave.Top - 50
        chkselectAll.Font = New Font("Arial Unicode MS", 8.25, FontStyle.Regular, GraphicsUnit.Point, 177)
        chkselectAll.Text = Language.Item("COMMON_Select_All")   'Select All Houses
        chkselectAll.Checked = testAll
        chkselectAll.Name = "chkselectAll"
        ' Handlers are attached after Checked is set, so the initial state does not run SelectAll.
        ' Click is hooked as well because clicking a radio button that is already selected raises
        ' no CheckedChanged, and the handler should still run then.
        AddHandler chkselectAll.CheckedChanged, AddressOf SelectAll
        AddHandler chkselectAll.Click, AddressOf SelectAll
        Me.Controls.Add(chkselectAll)
        chkselectAll = New RadioButton
        chkselectAll.Font = New Font("Arial Unicode MS", 8.25, FontStyle.Regular, GraphicsUnit.Point, 177)
        chkselectAll.Text = Language.Item("COMMON_Clear_All")
        ' Looks up the first radio button by the name given above, to place Clear All 5 px to its
        ' right on the same row.
        chkselectAll.Left = Me.Controls("chkselectAll").Left + Me.Controls("chkselectAll").Width + 5
        chkselectAll.Top = Me.Controls("chkselectAll").Top
        chkselectAll.Checked = Not testAll
        chkselectAll.Name = "UnchkselectAll"
        Me.Controls.Add(chkselectAll)
        AddHandler chkselectAll.CheckedChanged, AddressOf UnSelectAll
        AddHandler chkselectAll.Click, AddressOf UnSelectAll


        btnClose.Text = Language.Item("COMMON_Close")
        BtnSave.Text = Language.Item("COMMON_OK")

        ' Centres the two buttons with a 10 px gap: on a form 300 px wide, OK ends at 145 and
        ' Close starts at 155.
        BtnSave.Left = Me.Size.Width / 2 - 5 - BtnSave.Width
        btnClose.Left = Me.Size.Width / 2 + 5

        Me.Text = Language.Item("COMMON_SelectHouses")   'select houses to save\load
    End Sub
    Private Sub LoadCheckBoxes()
        Dim top As Integer = 15
        Dim left As Integer = 30
        ' indx equals i inside the loop, so the break after box 10 gives the first column 11 boxes
        ' (0 to 10) and each later column up to 10. For example, 25 IDs give the columns 0-10,
        ' 11-20 and 21-24 and widen the form by 300.
        Dim indx As Integer = 1
        Dim rowstotal As Integer = 1

        m_objCtrlCheckBox = New CheckBox()
        m_objCtrlCheckBox.Name = "CtrlCheckBox_0"

        m_objCtrlCheckBox.Left = left
        m_objCtrlCheckBox.Top = top
        m_objCtrlCheckBox.Font = New Font("Arial Unicode MS", 8.25, FontStyle.Regular, GraphicsUnit.Point, 177)

        Set_CheckBox_Properties(m_listIntControllersIDsList(0))
        Me.Controls.Add(m_objCtrlCheckBox)
        ' Each following box sits 19 px lower: the 18 px height set in Set_CheckBox_Properties
        ' plus 1 px of spacing.
        top = m_objCtrlCheckBox.Top + m_objCtrlCheckBox.Height + 1

        For i As Integer = 1 To m_listIntControllersIDsList.Count - 1
            m_objCtrlCheckBox = New CheckBox()
            m_objCtrlCheckBox.Name = "CtrlCheckBox_" + i.ToString()
            m_objCtrlCheckBox.Left = left
            m_objCtrlCheckBox.Top = top

            Set_CheckBox_Properties(m_listIntControllersIDsList(i))

            m_objCtrlCheckBox.Font = New Font("Arial Unicode MS", 8.25, FontStyle.Regular, GraphicsUnit.Point, 177)
            Me.Controls.Add(m_objCtrlCheckBox)
            ' After boxes 10, 20, 30 and so on, the next box goes 65 px to the right at the first
            ' row's top instead of below. rowstotal is at least 2 here, so every such break widens the
            ' form by 150.
            If (indx Mod 10 = 0) Then
                top = Me.Controls("CtrlCheckBox_0").Top
                left = m_objCtrlCheckBox.Left + 5 + m_objCtrlCheckBox.Width
                rowstotal = rowstotal + 1
                If rowstotal >= 2 Then
                    Me.Width += 150
                End If
            Else
                top = m_objCtrlCheckBox.Top + m_objCtrlCheckBox.Height + 1
            End If

            indx = indx + 1
        Next
    End Sub
    ''' <summary>
    ''' HouseNumber receives an Integer ID converted to text. That text is both the label and the
    ''' value looked up among the farm's houses marked for collect to set the initial check.
    ''' </summary>
    Private Sub Set_CheckBox_Properties(ByVal HouseNumber As String)
        m_objCtrlCheckBox.AutoSize = False
        m_objCtrlCheckBox.Height = 18
        m_objCtrlCheckBox.TextAlign = ContentAlignment.MiddleLeft
        m_objCtrlCheckBox.Text = HouseNumber
        m_objCtrlCheckBox.Width = 60
        m_objCtrlCheckBox.Checked = config_set.CollectSetting.GetHousesMarkedForCollect(mySite.FarmName).Contains(HouseNumber)
        m_objCtrlCheckBox.RightToLeft = Windows.Forms.RightToLeft.No
        ' Added after Checked is set, so the initial check state does not trigger
        ' chkbox_checkChange.
        AddHandler m_objCtrlCheckBox.CheckedChanged, AddressOf chkbox_checkChange
    End Sub
    Private Sub SelectAll(ByVal sender As Object, ByVal e As System.EventArgs)
        With sender
            ' This also runs when the button is unchecked because Clear All was chosen, and that
            ' transition is ignored. Each box set to True fires chkbox_checkChange, and the
            ' assignment after the loop leaves OK enabled.
            If Not DirectCast(sender, RadioButton).Checked Then Exit Sub
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is CheckBox Then
                    CType(ctrl, CheckBox).Checked = True
                End If
            Next
            BtnSave.Enabled = True
        End With
    End Sub


    Private Sub UnSelectAll(ByVal sender As Object, ByVal e As System.EventArgs)
        With sender
            If Not DirectCast(sender, RadioButton).Checked Then Exit Sub
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is CheckBox Then
                    CType(ctrl, CheckBox).Checked = False
                End If
            Next
            ' With no box checked, the dialog cannot be confirmed with OK.
            BtnSave.Enabled = False
        End With
    End Sub

    ''' <summary>
    ''' Enables OK when at least one checkbox is checked, scanning all boxes again on every change;
    ''' once test turns True it keeps that value. A change to a single box does not update the
    ''' Select All / Clear All radio buttons.
    ''' </summary>
    Private Sub chkbox_checkChange(ByVal sender As Object, ByVal e As EventArgs)

        Dim test As Boolean = False
        With sender
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is CheckBox Then
                    If Not test Then test = CType(ctrl, CheckBox).Checked
                End If
            Next
            If Not test Then
                BtnSave.Enabled = False
                Exit Sub
            Else
                BtnSave.Enabled = True
            End If
        End With
    End Sub
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Btn_Close_Save()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Close records the current check states exactly as OK does, so the property looks the same
    ''' whichever button ends the dialog.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Btn_Close_Save()
        Me.Close()
    End Sub

    Private Function Btn_Close_Save() As Boolean

        ' Cleared first so that repeated calls never append a second set. Me.Controls keeps
        ' insertion order, so entry i matches the ith ID passed to New, because LoadCheckBoxes
        ' added the boxes in that order.
        m_listBoolHousesSelectedForDownloadStatus.Clear()
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is CheckBox Then
                m_listBoolHousesSelectedForDownloadStatus.Add(CType(ctrl, CheckBox).Checked)
            End If
        Next
        Return True

    End Function

End Class
