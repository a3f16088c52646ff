Imports ArchiveUser

''' <summary>
''' Picks jdoe twice while the account is hidden. Pick impersonates jdoe, so these picks are of the
''' current account.
''' </summary>
Public Class DirectoryTests
    <Fact>
    Public Sub Add_AdmitsTheCurrentAccountOnce()
        Ui.Run(Sub(ui)
                   SetHidden("TRUE")
                   Dim form = ShowMainForm(ui)
                   Pick(form, ui, "jdoe", "No")
                   ' No answer is queued for this second pick. If it asked a question, Ui would
                   ' close that dialog after 30 seconds and the test would fail; Single below
                   ' fails if it added a row.
                   Pick(form, ui, "jdoe")
                   Dim row = form.ListView1.Items.Cast(Of ListViewItem).Single()
                   ' Columns 0 to 3 are checked as exact text. Columns 4 and 5 are full paths
                   ' under a root that depends on the machine, so only their ends are checked.
                   Assert.Equal("ldap://localhost/cn=jdoe,ou=Users,dc=example,dc=com", row.Tag)
                   Assert.Equal({"jdoe", "John Doe", "jdoe@example.com", "jdoe@example.com"}, row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(4).Select(Function(s) s.Text))
                   Assert.EndsWith("\profiles\jdoe", row.SubItems(4).Text)
                   Assert.EndsWith("\home\jdoe", row.SubItems(5).Text)
                   ' Answering "No" to the unhide question must leave the directory flag as it
                   ' was.
                   Assert.Equal("TRUE", Jdoe().Properties("msExchHideFromAddressLists").Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub Add_HiddenUser_IsUnhiddenWhenAsked()
        Ui.Run(Sub(ui)
                   SetHidden("TRUE")
                   Dim form = ShowMainForm(ui)
                   Pick(form, ui, "jdoe", "Yes")
                   ' Ui.Dialogs records the message of each dialog answered, so Last is the
                   ' hidden-user question answered "Yes".
                   Assert.StartsWith("The User John Doe (jdoe) is currently hidden", ui.Dialogs.Last())
                   Assert.Equal("FALSE", Jdoe().Properties("msExchHideFromAddressLists").Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub Add_InTrialMode_RefusesAnotherAccount()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   ' No SetHidden here, so the only question is the refusal. The current account
                   ' is jdoe and asmith is another account, so nothing may be added.
                   Pick(form, ui, "asmith", "OK")
                   Assert.Equal("In Trial-Mode, you can only progress yourself (jdoe)", ui.Dialogs.Last())
                   Assert.Empty(form.ListView1.Items)
               End Sub)
    End Sub

    <Fact>
    Public Sub Add_CancelledPicker_RestoresTheForm()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   ' Cancelling the input box makes ShowObjectPicker return Nothing, the same as
                   ' an empty answer.
                   ui.Answer("Cancel")
                   form.cmdAdd.PerformClick()
                   Assert.Empty(form.ListView1.Items)
                   ' Or evaluates both sides, so neither control may stay visible after the
                   ' cancelled pick.
                   Assert.False(form.lblPB.Visible Or form.pb.Visible)
                   Assert.True(form.ListView1.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub Lookups_FindTheHomeServer_AndGiveNothingForAnUnknownAccount()
        ' MAIL01 is the server folder under EXCHANGE_STORE that holds jdoe's mailbox. An unknown
        ' account must give an empty string from both lookups, not an exception.
        Assert.Equal("MAIL01", getExchangeServerBySamAcc("jdoe"))
        Assert.Equal("", getExchangeServerBySamAcc("nobody"))
        Assert.Equal("", resAD("nobody", "adspath", True, "user", ";", "SAMAccountName"))
    End Sub
End Class
