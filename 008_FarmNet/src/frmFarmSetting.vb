''' <summary>
''' Fills a combo box with localized names for the seven communication options when the form loads,
''' and tracks the current wizard page so that the Next button can branch on it.
''' </summary>
Public Class frmFarmSetting
    Private Enum CommunicationOptions
        WiredOnly
        ModemOnly
        InternetOnly
        WiredAndModem
        WiredAndInternet
        ModemAndInternet
        All
    End Enum
    Private Enum WizradState
        FarmDefinition = 0
        WiredSetting
        ModemSetting
        InternetSetting
    End Enum
    '===============================================================================
    Private m_enumCurrentWizardState As WizradState = WizradState.FarmDefinition
    Private m_enumPreviosWizardState As WizradState = WizradState.FarmDefinition
    Private m_listStringCommunicationOptions As New List(Of String)
    '===============================================================================
    Private Sub frmFarmSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim enumCommOption As CommunicationOptions

        ' The enum members are numbered 0 to 6 in order, so this loop visits each option once, in
        ' declaration order; each member's name is the key passed to Language.
        For enumCommOption = CommunicationOptions.WiredOnly To CommunicationOptions.All
            m_listStringCommunicationOptions.Add(CStr(Language(enumCommOption.ToString)))
        Next

        ' ToArray hands the combo box a copy, so later additions to the list do not show in it.
        cmbCommOptions.DataSource = m_listStringCommunicationOptions.ToArray
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        ' The current page starts at FarmDefinition when the form is created.
        Select Case m_enumCurrentWizardState
            Case WizradState.FarmDefinition

            Case WizradState.WiredSetting

            Case WizradState.ModemSetting

            Case WizradState.InternetSetting

        End Select

    End Sub
End Class
