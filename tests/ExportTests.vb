Imports System.IO.Compression
Imports ArchiveUser

''' <summary>
''' Each test drives the main form on Ui's thread, usually with jdoe picked and checked. It presses
''' one button and then inspects the row's columns or the files written.
''' </summary>
Public Class ExportTests
    <Fact>
    Public Sub GetSizes_ShowsFolderAndMailboxSizes()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   Dim row = PickJdoe(form, ui)
                   PrepareFolders(row)
                   ' A row with empty profile and home paths, padded to six columns. The analysis
                   ' must fill in its sizes without failing on the missing paths.
                   Dim noPaths = form.ListView1.Items.Add("nobody")
                   For i = 1 To 5
                       noPaths.SubItems.Add("")
                   Next
                   form.cmdAnalyse.PerformClick()

                   ' Sums every file in every mail folder. RDOFolder.Fields reports only a
                   ' folder's own messages, so the mailbox column must add up the subfolders too.
                   Dim mailboxBytes = Directory.GetFiles(Mailbox, "*", SearchOption.AllDirectories).Sum(Function(f) New FileInfo(f).Length)
                   ' PrepareFolders writes 3 × 1048576 bytes to the profile and 1048576 to the
                   ' home folder, shown as whole megabytes.
                   Assert.Equal({"3 MB", "1 MB"}, {row.SubItems(6).Text, row.SubItems(7).Text})
                   ' Compared to 12 decimal places, so the column must carry the unrounded value.
                   ' For example, 1572864 bytes would read 1.5 MB.
                   Assert.Equal(mailboxBytes / 1024 / 1024, Double.Parse(row.SubItems(8).Text.Replace(" MB", "")), 12)
                   Assert.Equal({"3", "Ready"}, {row.SubItems(9).Text, row.SubItems(10).Text})
                   ' The row without paths gets empty folder sizes but a zero mailbox size and
                   ' count.
                   Assert.Equal({"", "", "0 MB", "0", "Ready"}, noPaths.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(6).Select(Function(s) s.Text))
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_RunsEveryActionForTheCheckedUser()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   Dim row = PickJdoe(form, ui)
                   PrepareFolders(row)
                   ' A fresh folder, so the backup found below can only come from this export.
                   Dim destination = NewFolder()
                   form.txtDestinationFolder.Text = destination
                   form.chkCompressPST.Checked = True
                   form.chkExportXML.Checked = True
                   form.chkMoveProfile.Checked = True
                   form.chkHomeDirectory.Checked = True
                   form.cmdExport.PerformClick()

                   Dim backup = Path.Combine(destination, "jdoe")
                   Dim nsBackup = Path.Combine(backup, "nsBackup")
                   ' With compression on, the PST is packed into mailboxBackup.zip under nsBackup,
                   ' and the loose PST must be gone afterwards.
                   Using zip = ZipFile.OpenRead(Path.Combine(nsBackup, "mailboxBackup.zip"))
                       Assert.True(zip.GetEntry("mailboxBackup.pst").Length > 0)
                   End Using
                   Assert.False(File.Exists(Path.Combine(backup, "mailboxBackup.pst")))
                   ' Profile and home folder are moved: the copies exist under the backup and the
                   ' originals listed in the row no longer exist.
                   Assert.True(File.Exists(Path.Combine(backup, "Profile", "ntuser.dat")))
                   Assert.True(File.Exists(Path.Combine(backup, "HomeDirectory", "Documents", "notes.dat")))
                   Assert.False(Directory.Exists(row.SubItems(4).Text) Or Directory.Exists(row.SubItems(5).Text))
                   ' The XML holds directory attributes, with multi-valued ones joined by ";".
                   Dim xml = XDocument.Load(Path.Combine(nsBackup, "jdoe_AD-Data.xml")).Root
                   Assert.Equal("top;person;organizationalPerson;user", xml.Element("objectclass").Value)
                   ' The user's log is kept in nsBackup and forwards its entries to the day's
                   ' export log under the program's logs folder.
                   Assert.Contains("Done for User jdoe", File.ReadAllText(Directory.GetFiles(nsBackup, "*_jdoe.log").Single()))
                   Assert.Contains("Done for User jdoe", File.ReadAllText(Directory.GetFiles(Path.Combine(Application.StartupPath, "logs"), "*_Export.log").Single()))
                   Assert.DoesNotContain("Error", ArchiveUser.My.MyProject.Forms.frmStatus.txtConsole.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub StatusWindow_OpensTheBackupFolderAndClosesBackToTheMainForm()
        Ui.Run(Sub(ui)
                   ' explorer.exe that records the folder it was asked to open
                   Dim bin = NewFolder()
                   ' A shell script named explorer.exe that writes its arguments to "opened". It
                   ' is put first on PATH, using ":" as the separator, so it is found before
                   ' anything else.
                   File.WriteAllText(Path.Combine(bin, "explorer.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$*"" > " & bin & "/opened" & vbLf)
                   Process.Start("chmod", "+x " & Path.Combine(bin, "explorer.exe")).WaitForExit()
                   Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))

                   Dim form = ShowMainForm(ui)
                   PickJdoe(form, ui)
                   Dim destination = NewFolder()
                   form.txtDestinationFolder.Text = destination
                   form.chkExportXML.Checked = True
                   form.cmdExport.PerformClick()
                   Dim status = ArchiveUser.My.MyProject.Forms.frmStatus
                   ' Once the export finishes, the status window shows Done and the main form
                   ' stays hidden until the status window is closed.
                   Assert.Equal("Done", status.txtCurrentAction.Text)
                   Assert.False(form.Visible)

                   status.cmdOpenFolder.PerformClick()
                   Dim opened = Path.Combine(bin, "opened")
                   ' The folder is opened by another process, so the test polls for up to 50 × 100
                   ' ms = 5 seconds.
                   For i = 1 To 50
                       If File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" Then Exit For
                       Threading.Thread.Sleep(100)
                   Next
                   ' The folder opened is the user's nsBackup folder, with a trailing backslash.
                   Assert.Equal(destination & "\jdoe\nsBackup\", File.ReadAllText(opened))

                   status.cmdClose.PerformClick()
                   Assert.True(form.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_WaitsForAPSTThatIsNotThereYet()
        ' The blocking message makes the helper wait mid-copy until something is written to it.
        Dim message = BlockingMessage()
        Try
            Ui.Run(Sub(ui)
                       Dim form = ShowMainForm(ui)
                       PickJdoe(form, ui)
                       Dim destination = NewFolder()
                       form.txtDestinationFolder.Text = destination
                       form.chkExport2PST.Checked = True
                       ' The PST goes while the helper waits for the message, which arrives after
                       ' _copyMailbox2PST's first look at the PST.
                       Dim pst = Path.Combine(destination, "jdoe", "mailboxBackup.pst")
                       ' AddPSTStore writes the file as soon as the store is added, so its
                       ' appearance means the helper is running. Save recreates the file with
                       ' FileMode.Create once the write frees the helper.
                       ui.WhenReady(Function() File.Exists(pst),
                                    Sub()
                                        File.Delete(pst)
                                        Threading.Tasks.Task.Run(Sub()
                                                                     Threading.Thread.Sleep(3000)
                                                                     File.WriteAllText(message, "x")
                                                                 End Sub)
                                    End Sub)
                       form.cmdExport.PerformClick()
                       Assert.True(File.Exists(pst))
                       Assert.DoesNotContain("Error", ArchiveUser.My.MyProject.Forms.frmStatus.txtConsole.Text)
                   End Sub)
        Finally
            ' The Waiting folder must go even on failure. Otherwise later tests that read the
            ' mailbox would block on it.
            Directory.Delete(Path.GetDirectoryName(message), True)
        End Try
    End Sub

    <Fact>
    Public Sub Cancel_WhileTheHelperRuns_StopsItAndReturns()
        Dim message = BlockingMessage()
        Try
            Ui.Run(Sub(ui)
                       Dim form = ShowMainForm(ui)
                       PickJdoe(form, ui)
                       form.txtDestinationFolder.Text = NewFolder()
                       form.chkExport2PST.Checked = True
                       ' The PID before the export, so a changed value shows that this export
                       ' started the helper.
                       Dim before = nsMB2PST_PID
                       Dim helperRuns = Function()
                                            Try
                                                ' GetProcessById throws ArgumentException once the
                                                ' process has exited and is gone, so that case
                                                ' counts as not running.
                                                Return nsMB2PST_PID <> before AndAlso Not Process.GetProcessById(nsMB2PST_PID).HasExited
                                            Catch ex As ArgumentException
                                                Return False
                                            End Try
                                        End Function
                       ' Steps are taken in queue order, so the "Yes" confirmation is only looked
                       ' for after Cancel has been clicked.
                       ui.WhenReady(helperRuns, Sub() ArchiveUser.My.MyProject.Forms.frmStatus.cmdCancel.PerformClick())
                       ui.Answer("Yes")
                       form.cmdExport.PerformClick()
                       ' The helper must be stopped, not left running after the export returns.
                       Assert.Throws(Of ArgumentException)(Sub() Process.GetProcessById(nsMB2PST_PID))
                       Assert.True(form.Visible)
                       Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmStatus AndAlso f.Visible)
                   End Sub)
        Finally
            Directory.Delete(Path.GetDirectoryName(message), True)
        End Try
    End Sub

    <Fact>
    Public Sub Start_SkipsTheMailboxOfAHiddenUser()
        Ui.Run(Sub(ui)
                   SetHidden("TRUE")
                   Dim form = ShowMainForm(ui)
                   Pick(form, ui, "jdoe", "No")
                   ' Pick does not check the row, so it is checked here. The "No" answer left jdoe
                   ' hidden.
                   form.ListView1.Items(0).Checked = True
                   Dim destination = NewFolder()
                   form.txtDestinationFolder.Text = destination
                   form.chkExport2PST.Checked = True
                   form.cmdExport.PerformClick()
                   Assert.False(File.Exists(Path.Combine(destination, "jdoe", "mailboxBackup.pst")))
                   Dim log = Directory.GetFiles(Path.Combine(destination, "jdoe", "nsBackup"), "*_jdoe.log").Single()
                   ' The hidden user's mailbox is skipped, and the reason is written to the user's
                   ' log instead of the PST.
                   Assert.Contains("Skipping PST Export: The User jdoe is hidden", File.ReadAllText(log))
               End Sub)
    End Sub

    <Fact>
    Public Sub Start_RefusesWithoutDestinationUserOrAction()
        Ui.Run(Sub(ui)
                   Dim form = ShowMainForm(ui)
                   ' Three presses, each refused with one message, in the order destination, user,
                   ' action. No action option is set, so the third press still fails.
                   form.txtDestinationFolder.Text = ""
                   ui.Answer("OK")
                   form.cmdExport.PerformClick()
                   form.txtDestinationFolder.Text = NewFolder()
                   ui.Answer("OK")
                   form.cmdExport.PerformClick()
                   form.ListView1.Items.Add("jdoe").Checked = True
                   ui.Answer("OK")
                   form.cmdExport.PerformClick()
                   ' Skip(1) drops the trial message answered by ShowMainForm.
                   Assert.Equal({"Please select Destination Folder.", "Please select at least one user to Backup.", "Please select at least one action to take."}, ui.Dialogs.Skip(1))
                   Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmStatus)
               End Sub)
    End Sub
End Class
