Imports System.DirectoryServices
Imports System.Security.Principal
Imports ArchiveUser

''' <summary>
''' The sample domain of the stand-in directory, and the ways the tests reach the program's forms.
''' </summary>
Friend Module Sample
    ''' <summary>jdoe's mailbox in the stand-in mail store.</summary>
    Friend ReadOnly Mailbox As String = Path.Combine(Environment.GetEnvironmentVariable("EXCHANGE_STORE"), "MAIL01", "jdoe")

    ''' <summary>jdoe's entry, found as the program finds it.</summary>
    Function Jdoe() As DirectoryEntry
        Return New DirectoryEntry(resAD("jdoe", "adspath", True, "user", ";", "SAMAccountName"))
    End Function

    Sub SetHidden(ByVal value As String)
        Dim entry = Jdoe()
        entry.Properties("msExchHideFromAddressLists").Value = value
        entry.CommitChanges()
    End Sub

    ''' <summary>
    ''' Adds a message to jdoe's mailbox that never finishes arriving until something is written to
    ''' it, so the helper keeps copying; returns its path.
    ''' </summary>
    Function BlockingMessage() As String
        Dim message = Path.Combine(Directory.CreateDirectory(Path.Combine(Mailbox, "Waiting")).FullName, "0001.eml")
        Process.Start("mkfifo", message).WaitForExit()
        Return message
    End Function

    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>(Re)creates the row's profile folder with 3 MB and its home folder with 1 MB in a subfolder.</summary>
    Sub PrepareFolders(ByVal row As ListViewItem)
        For Each folder In {row.SubItems(4).Text, row.SubItems(5).Text}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        Directory.CreateDirectory(row.SubItems(4).Text)
        File.WriteAllBytes(row.SubItems(4).Text & "\ntuser.dat", New Byte(3 * 1048576 - 1) {})
        Directory.CreateDirectory(row.SubItems(5).Text & "\Documents")
        File.WriteAllBytes(row.SubItems(5).Text & "\Documents\notes.dat", New Byte(1048576 - 1) {})
    End Sub

    ''' <summary>Shows the main form as the program starts it, answering the trial message.</summary>
    Function ShowMainForm(ByVal ui As Ui) As frmUserSelection
        ui.Answer("OK")
        Dim form = ArchiveUser.My.MyProject.Forms.frmUserSelection
        form.Show()
        ' Without a window manager a form becomes the active form only once X gives it the focus.
        Process.Start("xdotool", "windowfocus --sync " & form.Handle.ToString()).WaitForExit()
        For i = 1 To 100
            Application.DoEvents()
            If Form.ActiveForm IsNot Nothing Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return form
    End Function

    ''' <summary>
    ''' Picks the account names with "+" while the current account is jdoe, answering the picker and
    ''' then each question with the given buttons.
    ''' </summary>
    Sub Pick(ByVal form As frmUserSelection, ByVal ui As Ui, ByVal names As String, ByVal ParamArray answers() As String)
        ui.Answer("OK", names)
        For Each answer In answers
            ui.Answer(answer)
        Next
        Using New WindowsIdentity("EXAMPLE\jdoe").Impersonate()
            form.cmdAdd.PerformClick()
        End Using
    End Sub

    ''' <summary>Picks jdoe, unhidden beforehand so that no question comes, and checks the row.</summary>
    Function PickJdoe(ByVal form As frmUserSelection, ByVal ui As Ui) As ListViewItem
        SetHidden("FALSE")
        Pick(form, ui, "jdoe")
        form.ListView1.Items(0).Checked = True
        Return form.ListView1.Items(0)
    End Function
End Module
