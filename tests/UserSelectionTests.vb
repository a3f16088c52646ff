Imports System.Reflection
Imports ArchiveUser

Public Class UserSelectionTests
    <Fact>
    Public Sub Start_WithoutLicence_RunsInTrialModeAndRestoresTheDestination()
        Ui.Run(Sub(ui)
                   ' The setting is written before the form opens, so the form's start-up is what
                   ' copies it into txtDestinationFolder.
                   ArchiveUser.My.MySettings.Default("txtDestinationFolder") = "/tmp/restored"
                   Dim form = ShowMainForm(ui)
                   Assert.Equal("Archive Users 1.0 - Select Users to progress TRIAL: You can only process the current logged on user", form.Text)
                   Assert.False(form.chkDelete.Enabled)
                   Assert.Equal("/tmp/restored", form.txtDestinationFolder.Text)
                   ' Single() also asserts that the licence warning is the only dialog raised
                   ' during start-up.
                   Assert.StartsWith("License can not be found. Running in Trial-Mode!", ui.Dialogs.Single())
               End Sub)
    End Sub

    <Fact>
    Public Sub About_InTrialMode_ShowsTheTrialTexts()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   ' Registers a watcher that closes the About box as soon as it is visible, so
                   ' the PerformClick below returns instead of waiting on the box.
                   ui.WhenReady(Function() Application.OpenForms.OfType(Of AboutBox1).Any(Function(f) f.Visible),
                                Sub() Application.OpenForms.OfType(Of AboutBox1).Single().Close())
                   form.Button1.PerformClick()
                   ' The texts are read from the My.Forms default instance after it has closed, so
                   ' this checks the values the click wrote into it.
                   Dim about = ArchiveUser.My.MyProject.Forms.AboutBox1
                   Assert.Equal("Info Archive Users TRIAL", about.Text)
                   Assert.Equal("Archive Users TRIAL", about.LabelProductName.Text)
                   Assert.Equal("TRIAL", about.LabelVersion.Text)
                   Assert.Equal("TRIAL", about.TextBoxDescription.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DestinationFolder_ChosenInTheDialog_IsShownAndSaved()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   Dim folder = NewFolder()
                   ' The path is preset and the dialog's answer is queued as OK, so the browse
                   ' button takes the accepted branch without any user input.
                   form.FolderBrowserDialog.SelectedPath = folder
                   ui.Answer("OK")
                   form.cmdDestFoldBrowse.PerformClick()
                   Assert.Equal(folder, form.txtDestinationFolder.Text)
                   Assert.Equal(folder, ArchiveUser.My.MySettings.Default("txtDestinationFolder"))
               End Sub)
    End Sub

    <Fact>
    Public Sub RemoveAndSelectAll_ActOnTheCheckedRows()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   For Each name In {"a", "b", "c"}
                       form.ListView1.Items.Add(name)
                   Next
                   ' Checking rows 0 and 2 ("a" and "c") means Remove must leave only "b".
                   form.ListView1.Items(0).Checked = True
                   form.ListView1.Items(2).Checked = True
                   form.cmdRemove.PerformClick()
                   Assert.Equal({"b"}, form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

                   ' With "b" unchecked and "d" checked, Select yields {True, False}, so the
                   ' button flips each row's check state rather than checking every row.
                   form.ListView1.Items.Add("d").Checked = True
                   form.cmdSelect.PerformClick()
                   Assert.Equal({True, False}, form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked))
               End Sub)
    End Sub

    <Fact>
    Public Sub ColumnClick_SortsByTheColumnAndReversesOnTheSecondClick()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   For Each name In {"b", "c", "a"}
                       form.ListView1.Items.Add(name)
                   Next
                   ' OnColumnClick is protected, so it is reached through reflection to raise
                   ' ColumnClick the way a header click would.
                   Dim click = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
                   click.Invoke(form.ListView1, {New ColumnClickEventArgs(0)})
                   Assert.Equal({"a", "b", "c"}, form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                   ' A second click on the same column 0 reverses the order, from a-b-c to c-b-a.
                   click.Invoke(form.ListView1, {New ColumnClickEventArgs(0)})
                   Assert.Equal({"c", "b", "a"}, form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
               End Sub)
    End Sub

    <Fact>
    Public Sub CompressPST_NeedsTheExport()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   ' Turning on compression must also turn on the export, and clearing the export
                   ' must clear compression, so compression never stays checked on its own.
                   form.chkCompressPST.Checked = True
                   Assert.True(form.chkExport2PST.Checked)
                   form.chkExport2PST.Checked = False
                   Assert.False(form.chkCompressPST.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub AlternateAccount_FailsToLogOnHere_AndFolderSizesShowError()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   Dim row = PickJdoe(form, ui)
                   ' Granting permissions enables the credential fields and their labels, which
                   ' the assertion checks all at once with And.
                   form.chkGrantPermissions.Checked = True
                   Assert.True(form.txtUser.Enabled And form.txtPassword.Enabled And form.lblUser.Enabled And form.lblPassword.Enabled)
                   form.txtUser.Text = "EXAMPLE\admin"
                   form.txtPassword.Text = "secret"
                   ui.Answer("OK")
                   ' Moving focus from the password to the user field is what triggers the logon
                   ' attempt with these credentials. The queued OK dismisses the failure message
                   ' that is asserted next.
                   form.txtPassword.Focus()
                   form.txtUser.Focus()
                   Assert.Equal("Please proof given Credentials. Impersonation failed.", ui.Dialogs.Last())

                   ' Analyse fills sub-items 6 and 7 of the picked row, and after the failed logon
                   ' both are expected to read "Error".
                   form.cmdAnalyse.PerformClick()
                   Assert.Equal({"Error", "Error"}, {row.SubItems(6).Text, row.SubItems(7).Text})
               End Sub)
    End Sub
End Class
