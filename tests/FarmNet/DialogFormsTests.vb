' Opens each dialog directly with Show, sets its inputs through public fields or named controls,
' clicks the named button, then checks what the dialog hands back. The rename and mail-address
' editor tests check the dialog alone: the value is returned on Save or OK and left unchanged on
' Cancel. The recipient-list tests drive the list window together with the editor it opens, then
' read the saved settings back through ProgramWindow.Restart. The message test pumps window
' messages until the form hides itself.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The small dialogs the main window and the mail settings open, used as their callers use them:
''' values in through the fields, the user's button, values back out.
''' </summary>
<Collection("WinForms")>
Public Class DialogFormsTests

    ''' <summary>
    ''' Looks up only the form's direct child controls by name; a missing name gives Nothing and the
    ''' click then throws, and a control that is not a Button fails the cast.
    ''' </summary>
    Private Shared Sub Click(ByVal form As Form, ByVal button As String)
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub RenameGivesTheNewNameOnlyWhenSaved()
        Using form As New FarmNet.frmRenameController With {.current_name = "House 1"}
            form.Show()
            ' The name is typed with spaces on both ends; the expected "Broilers A" below shows
            ' Save hands it back trimmed.
            CType(form.Controls("txtName"), TextBox).Text = " Broilers A "
            Click(form, "btnSave")
            ' The rename dialog reports its outcome through dialog_selection, not the form's
            ' DialogResult.
            Assert.Equal(DalnoMex.eFormDialogResult.Save, form.dialog_selection)
            Assert.Equal("Broilers A", form.new_name)
        End Using
        Using form As New FarmNet.frmRenameController With {.current_name = "House 1"}
            form.Show()
            CType(form.Controls("txtName"), TextBox).Text = "Other"
            Click(form, "btnCancel")
            ' Cancel is only checked as being anything but Save, so no particular value is
            ' required here.
            Assert.NotEqual(DalnoMex.eFormDialogResult.Save, form.dialog_selection)
        End Using
    End Sub

    <Fact>
    Public Sub MailAddressEditorReturnsTheEditedAddressAndCancelKeepsIt()
        Using form As New FarmNet.frmMailAddressEditor With {.MailAddress = "farm@example.org"}
            form.Show()
            ' MailAddress set before Show is what the text box starts with.
            Assert.Equal("farm@example.org", form.Controls("txtMailAddress").Text)
            form.Controls("txtMailAddress").Text = "office@example.org"
            Click(form, "btnOK")
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal("office@example.org", form.MailAddress)
        End Using
        Using form As New FarmNet.frmMailAddressEditor With {.MailAddress = "farm@example.org"}
            form.Show()
            form.Controls("txtMailAddress").Text = "office@example.org"
            Click(form, "btnCancel")
            Assert.Equal(DialogResult.Cancel, form.DialogResult)
            ' The field was edited, but after Cancel MailAddress still holds the value it was
            ' opened with.
            Assert.Equal("farm@example.org", form.MailAddress)
        End Using
    End Sub

    ''' <summary>
    ''' The recipient list as the upload setup opens it: New adds the edited address ticked for
    ''' sending, Save keeps the list in Config.xml.
    ''' </summary>
    <Fact>
    Public Sub ANewRecipientIsKeptTickedForSending()
        Using program As New ProgramWindow
            Using form As New FarmNet.frmMailAddress
                form.Show()
                ' The handler is registered before New is clicked, because New opens the editor
                ' and the handler has to fill and confirm it.
                ProgramWindow.WhenShown("frmMailAddressEditor", Sub(editor)
                                                                    editor.Controls("txtMailAddress").Text = "office@example.org"
                                                                    Click(editor, "btnOK")
                                                                End Sub)
                ProgramWindow.Find(Of Button)(form, "btnNew").PerformClick()
                ProgramWindow.Find(Of Button)(form, "btnSave").PerformClick()
            End Using
            ' Reading through Restart checks that the address outlived the form, not just the list
            ' shown in it.
            Assert.Equal({"office@example.org"}, ProgramWindow.Restart().EMail_Setting.AddressesSelectedForReceive())
        End Using
    End Sub

    ''' <summary>
    ''' Delete after New removes the recipient selected before, not the new one.
    ''' </summary>
    <Fact>
    Public Sub DeleteAfterANewRecipientRemovesTheSelectedOne()
        ' Both addresses start out ticked, so whichever one is deleted is the only one that drops
        ' out of the result.
        Using program As New ProgramWindow("<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><EMail_Setting><AddressesSetting>" &
                                           "<MailAddress_Setting><Address>farm@example.org</Address><SelectedForSendTo>true</SelectedForSendTo></MailAddress_Setting>" &
                                           "<MailAddress_Setting><Address>office@example.org</Address><SelectedForSendTo>true</SelectedForSendTo></MailAddress_Setting>" &
                                           "</AddressesSetting></EMail_Setting></Config>")
            Using form As New FarmNet.frmMailAddress
                form.Show()
                ' The first row is selected before New, which is the row Delete must still act on
                ' afterwards.
                ProgramWindow.Find(Of ListView)(form, "lstAddresses").Items(0).Selected = True
                ProgramWindow.WhenShown("frmMailAddressEditor", Sub(editor)
                                                                    editor.Controls("txtMailAddress").Text = "vet@example.org"
                                                                    Click(editor, "btnOK")
                                                                End Sub)
                ProgramWindow.Find(Of Button)(form, "btnNew").PerformClick()
                ProgramWindow.Find(Of Button)(form, "btnDelete").PerformClick()
                ProgramWindow.Find(Of Button)(form, "btnSave").PerformClick()
            End Using
            ' From farm, office plus new vet, only farm is gone, so the selection made before New
            ' survived the new entry.
            Assert.Equal({"office@example.org", "vet@example.org"}, ProgramWindow.Restart().EMail_Setting.AddressesSelectedForReceive())
        End Using
    End Sub

    <Fact>
    Public Sub TheUserMessageClosesAfterItsDisplayTime()
        Using form As New FarmNet.frmUserMessages
            ' The message is set before Show; a display time of 1 is meant to hide the form
            ' shortly after showing.
            form.Message("Receive data from house: 3", True, True, True)
            form.MessageDisplayTime = 1
            form.Show()
            Assert.Equal("Receive data from house: 3", form.Controls("lblMessage").Text)
            ' DoEvents lets the form's own close run on this thread; a display time of 1 against
            ' the 5-second ceiling leaves margin, and the ceiling stops a hang if the form never
            ' hides.
            Dim stopAt As Date = Now.AddSeconds(5)
            While form.Visible AndAlso Now < stopAt
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.False(form.Visible)
        End Using
    End Sub

End Class
