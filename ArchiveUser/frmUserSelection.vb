' Lets an operator pick Active Directory users into a list, optionally measure their folder and
' mailbox sizes, and then run chosen archive steps for each checked user: mailbox export to PST,
' export of the user object to XML, moving the profile and home folders, zipping the PST, and
' deleting the account. The list view is the shared state. Each row's Tag holds the user's LDAP
' path, and its first six columns hold SAMAccountName, display name, mail, UPN, profile path and
' home directory. Analyse appends size columns after these, and export reads the profile and home
' paths by index. Load must run first because it installs the column sorter and sets
' bLicFilePresent, which the add handler uses to enforce trial mode. Export hides this form,
' reports progress through frmStatus, and writes one run log plus a per-user log inside each
' user's backup folder.
Imports System.DirectoryServices
Imports System.IO
Imports System.Security.Principal
Imports nsLogPST
Imports nsLicense

Public Class frmUserSelection

    ''' <summary>
    ''' Created in Load and set as the list's ListViewItemSorter. ColumnClick changes its SortColumn
    ''' and Order and then re-sorts, so it must exist before any header is clicked.
    ''' </summary>
    Private lvwColumnSorter As ListViewColumnSorter

    ''' <summary>
    ''' Reset to an empty string at the start of each user in the export loop. It is then set to
    ''' that user's nsBackup folder even when creating the folder failed, because the assignment
    ''' sits in a Finally.
    ''' </summary>
    Public _curUsersBackupFolder As String

    ''' <summary>
    ''' Shows the directory object picker and turns each picked object into a list row. Duplicates
    ''' are found by LDAP path, missing optional attributes become empty columns, and the operator
    ''' may be asked to unhide a mailbox from address lists. Every exit path re-enables the list and
    ''' hides the progress controls.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        lblPB.Text = "Adding..."
        lblPB.Visible = True
        pb.Value = 0
        pb.Visible = True
        ListView1.Enabled = False

        Dim objPicker As nsADPicker.ObjectPickerWrapper
        objPicker = New nsADPicker.ObjectPickerWrapper

        Try
            Dim ads1(), ad As nsADPicker.ADObject
            GC.Collect()
            ' The picker is owned by the active form's window handle. A Nothing result ends the
            ' handler here, after the progress controls are hidden and the list is enabled again.
            ads1 = objPicker.ShowObjectPicker(Form.ActiveForm.Handle.ToInt32(), 192)
            If IsNothing(ads1) = True Then
                lblPB.Visible = False
                pb.Value = 0
                pb.Visible = False
                ListView1.Enabled = True
                Exit Sub
            End If
            objPicker = Nothing

            ' Cleared again after each pick, so one duplicate does not cause the picks that follow
            ' it to be skipped.
            Dim bExists = False
            pb.Maximum = ads1.Length * 3

            For Each ad In ads1


                My.Application.DoEvents()

                ' Picks coming from the global catalog arrive as GC: paths. They are rebuilt as an
                ' LDAP path from distinguishedName, so the duplicate check and the Tag hold the
                ' same LDAP form for every entry.
                ' A GC: path that cannot be resolved is kept, so the other picked objects are still
                ' added.
                If Strings.Left(ad.UPN, 3) = "GC:" Then
                    Try
                        Dim objGC As New DirectoryServices.DirectoryEntry(ad.UPN)
                        ad.UPN = "LDAP://" & objGC.Properties.Item("distinguishedname").Value.ToString
                    Catch ex As Exception
                    End Try
                End If

                ' Compares against each row's Tag, which always holds an LDAP path. This is why
                ' GC: paths are rewritten before this check.
                For Each i As ListViewItem In ListView1.Items
                    If i.Tag = ad.UPN Then
                        bExists = True
                        Exit For
                    End If
                Next

                ' A duplicate is skipped silently, with no message to the operator.
                If bExists = False Then

                    Dim LVAddUser As ListViewItem

                    Dim denied As Boolean
                    denied = False

                    ' Any failure while opening or reading the entry lands in the Catch at the end
                    ' and shows a message. If the row was already added before the failure, it
                    ' stays in the list.
                    Try
                        Dim objADE As New System.DirectoryServices.DirectoryEntry(ad.UPN)

                        If bLicFilePresent = False Then
                            ' Trial mode admits only the account whose SAMAccountName equals the
                            ' part after the backslash in the current Windows identity. A name
                            ' without a backslash throws here, and the Catch below then drops
                            ' this user with a message.
                            If WindowsIdentity.GetCurrent().Name.Split("\")(1) <> objADE.Properties.Item("samaccountname").Value.ToString Then
                                denied = True
                                MsgBox("In Trial-Mode, you can only progress yourself (" & WindowsIdentity.GetCurrent().Name.Split("\")(1) & ")", MsgBoxStyle.Information, msgtitle)
                            End If
                        End If

                        If denied = False Then
                            ' Column 0 is SAMAccountName, which later becomes the backup folder
                            ' name and the key for directory lookups. Each following attribute
                            ' falls back to an empty string when it is missing, so the profile
                            ' path always sits at index 4 and the home directory at index 5.
                            LVAddUser = ListView1.Items.Add(objADE.Properties.Item("SAMAccountName").Value.ToString)
                            Try
                                LVAddUser.SubItems.Add(objADE.Properties.Item("displayname").Value.ToString)
                            Catch ex As Exception
                                LVAddUser.SubItems.Add("")
                            End Try
                            Try
                                LVAddUser.SubItems.Add(objADE.Properties.Item("mail").Value.ToString)
                            Catch ex As Exception
                                LVAddUser.SubItems.Add("")
                            End Try
                            Try
                                LVAddUser.SubItems.Add(objADE.Properties.Item("userPrincipalName").Value.ToString)
                            Catch ex As Exception
                                LVAddUser.SubItems.Add("")
                            End Try
                            Try
                                Dim s As String
                                ' The %username% placeholder becomes the row's SAMAccountName and
                                ' %grtostype% is removed. For example,
                                ' \\srv\profiles\%username%%grtostype% for jdoe becomes
                                ' \\srv\profiles\jdoe.
                                s = objADE.Properties.Item("profilepath").Value.ToString.Replace("%username%", LVAddUser.Text)
                                s = s.Replace("%grtostype%", "")
                                LVAddUser.SubItems.Add(s)
                            Catch ex As Exception
                                LVAddUser.SubItems.Add("")
                            End Try
                            Try
                                Dim s2 As String
                                ' The same placeholder handling as the profile path. Export later
                                ' moves whatever path ends up in this column.
                                s2 = objADE.Properties.Item("homeDirectory").Value.ToString.Replace("%username%", LVAddUser.Text)
                                s2 = s2.Replace("%grtostype%", "")
                                LVAddUser.SubItems.Add(s2)
                            Catch ex As Exception
                                LVAddUser.SubItems.Add("")
                            End Try
                            ' The LDAP path stored here is what export opens again to re-check the
                            ' address-list flag.
                            LVAddUser.Tag = ad.UPN


                            ' Accepting writes to the directory right away, before any export is
                            ' run. Declining keeps the row, but export will then skip the PST step
                            ' for this user and set the error flag, which also blocks deletion.
                            If objADE.Properties.Item("msExchHideFromAddressLists").Value = True Then
                                If MsgBox("The User " & objADE.Properties.Item("displayname").Value.ToString & " (" & objADE.Properties.Item("samaccountname").Value.ToString & ") is currently hidden from all adress lists. To export the mailbox this has to be changed. Do you want to change this property?", MsgBoxStyle.YesNo, msgtitle) = MsgBoxResult.Yes Then
                                    Try
                                        ' A failed commit is only reported. The row stays in the
                                        ' list and the attribute keeps its old value.
                                        objADE.Properties.Item("msExchHideFromAddressLists").Value = "FALSE"
                                        objADE.CommitChanges()
                                    Catch ex As Exception
                                        MsgBox("Error changing 'msExchHideFromAddressLists': " & ex.Message, MsgBoxStyle.Critical, msgtitle)
                                    End Try
                                Else
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox("Error reading " & ad.UPN & ": " & ex.Message, MsgBoxStyle.Critical, msgtitle)
                    End Try
                End If
                bExists = False
                Try
                    pb.Increment(1)
                Catch
                End Try
                My.Application.DoEvents()
            Next

        Catch
            ' An error that escapes the per-pick handling, for example from the picker itself,
            ' ends adding without a message. Rows added so far remain, and the controls are
            ' restored below.
            objPicker = Nothing
        Finally
            objPicker = Nothing
            GC.Collect()
        End Try

        lblPB.Visible = False
        pb.Visible = False
        ListView1.Enabled = True
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Decides between licensed mode and trial mode, restores the last destination folder, and
    ''' installs the column sorter.
    ''' </summary>
    Private Sub frmUserSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' call the licensing class
        LIC = New nsLicense.nsLicense(Application.StartupPath & "\Archive User.lic")

        Try
            ' A product name starting with "Error" is treated as no usable license. Trial mode is
            ' set and the delete option is disabled.
            If LIC.ProductName.StartsWith("Error") Then
                Try
                Catch ex As Exception
                End Try
                MsgBox("License can not be found. Running in Trial-Mode!" & vbCrLf & "Trial-Mode: You can only process the current logged on user.", MsgBoxStyle.Information, msgtitle)
                bLicFilePresent = False
                Me.Text = String.Format(Text & " TRIAL: You can only process the current logged on user", "Archive Users 1.0")
                chkDelete.Enabled = False
            Else
                bLicFilePresent = True
                ' A license for another product ends the application through End, right after the
                ' message.
                If LIC.ProductName.StartsWith("Archive User") = False Then
                    MsgBox("Provided License is only valid for " & LIC.ProductName, MsgBoxStyle.Information, msgtitle)
                    End
                End If
                ' An expired support date only produces a warning. The application still runs in
                ' licensed mode.
                If Now.Date > LIC.SupportEndDate Then
                    MsgBox("Warning: Your Support ended on " & LIC.SupportEndDate, MsgBoxStyle.Information, msgtitle)
                End If

                Me.Text = String.Format(Text & " REV 4", LIC.ProductName & " " & LIC.Versionnnumber)
            End If
        Catch ex As Exception
        End Try


        ' A missing or unreadable setting leaves the destination box empty. The browse handler
        ' stores the setting that is read back here.
        Try
            txtDestinationFolder.Text = My.Settings("txtDestinationFolder")
        Catch ex As Exception
        End Try

        ' Create an instance of a ListView column sorter and assign it 
        ' to the ListView controls ListViewItemSorter property.
        lvwColumnSorter = New ListViewColumnSorter()
        Me.ListView1.ListViewItemSorter = lvwColumnSorter
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine if clicked column is already the column that is being sorted.
        If (e.Column = lvwColumnSorter.SortColumn) Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListView1.Sort()

    End Sub

    ''' <summary>
    ''' Checked items are first copied into a separate collection, because removing items while
    ''' enumerating CheckedItems would change that collection under the running loop.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim colLV As New Collection
        Dim lvItemChecked As ListViewItem
        Dim lvItemRemoving As ListViewItem
        Try
            For Each lvItemChecked In ListView1.CheckedItems
                colLV.Add(lvItemChecked)
            Next
            For Each lvItemRemoving In colLV
                lvItemRemoving.Remove()
            Next
        Catch ex As Exception
        End Try
    End Sub


    Private Sub cmdAnalyze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim _cntUser As Integer
        _cntUser = 0
        Dim _nodeUser As ListViewItem

        For Each _nodeUser In ListView1.Items

        Next


    End Sub

    ''' <summary>
    ''' Validates the input, then for each checked user runs the selected steps in a fixed order:
    ''' create the nsBackup folder, export the mailbox to PST, export the user to XML, move the
    ''' profile, move the home directory, zip the PST, and delete the account. Any failed step sets
    ''' bError, which blocks the deletion for that user only.
    ''' </summary>
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click


        ' Setlogging
        Dim bError As Boolean
        Dim log As csLog
        Dim _cntUsers As Integer
        Dim _backupPath As String
        Try

            ' Each of the three checks ends the handler before anything changes. The buttons stay
            ' enabled and the form stays visible.
            If txtDestinationFolder.Text = "" Then
                MsgBox("Please select Destination Folder.", MsgBoxStyle.Information, msgtitle)
                txtDestinationFolder.Focus()
                Exit Sub
            End If

            If ListView1.CheckedItems.Count = 0 Then
                MsgBox("Please select at least one user to Backup.", MsgBoxStyle.Information, msgtitle)
                Exit Sub
            End If

            Dim bActionSelected As Boolean
            bActionSelected = False

            ' chkGrantPermissions is not counted as an action, because it only supplies
            ' credentials for the folder moves.
            If chkMoveProfile.Checked = True Then bActionSelected = True
            If bActionSelected = False And chkCompressPST.Checked = True Then bActionSelected = True
            If bActionSelected = False And chkDelete.Checked = True Then bActionSelected = True
            If bActionSelected = False And chkExport2PST.Checked = True Then bActionSelected = True
            If bActionSelected = False And chkExportXML.Checked = True Then bActionSelected = True
            If bActionSelected = False And chkHomeDirectory.Checked = True Then bActionSelected = True

            If bActionSelected = False Then
                MsgBox("Please select at least one action to take.", MsgBoxStyle.Information, msgtitle)
                Exit Sub
            End If


            '-----------------------------------------------------------

            cmdAdd.Enabled = False
            cmdRemove.Enabled = False
            cmdSelect.Enabled = False

            lblPB.Visible = True
            lblPB.Text = "Initializing..."

            ' Each tick calls DoEvents every 500 ms, which keeps the status window responsive
            ' during long steps.
            Timer1.Enabled = True
            Timer1.Interval = 500
            Me.Cursor = Cursors.WaitCursor


            ' This form stays hidden after the run. The status window is where the operator
            ' follows progress and reads the final message.
            frmStatus.Show()

            Me.Hide()

            Try
                FileIO.FileSystem.CreateDirectory(Application.StartupPath & "\logs")
            Catch ex As Exception
            End Try

            log = New csLog()
            ' The run log gets no console. Each per-user log receives this run log as its third
            ' argument.
            log.Initialize(Application.StartupPath & "\logs\Export.log", Nothing, Nothing)

            bError = False

            Me.Hide()

            ' Set to True while the user loop runs and set back to False once the completion text
            ' is written.
            frmStatus._isRunning = True

            Dim breakrun As Boolean
            Dim skipUser As Boolean
            breakrun = False
            _cntUsers = 0

            Try
                breakrun = False
                skipUser = False
                For Each currentNodeItem As ListViewItem In ListView1.CheckedItems
                    _curUsersBackupFolder = ""
                    ' Hiding or closing the status window stops the run before the next user. The
                    ' current user's steps always finish.
                    If frmStatus.Visible = False Then Exit For

                    _cntUsers = _cntUsers + 1
                    bError = False
                    breakrun = False

                    Dim _mailnickname As String
                    Dim _UserDisplayName As String
                    _UserDisplayName = ""
                    _mailnickname = ""

                    ' Builds the per-user folder. For example, D:\Backup and jdoe become
                    ' D:\Backup\jdoe\, and D:\Backup\ gets no extra backslash. The PST goes
                    ' directly in this folder, while the log, XML and zip go in its nsBackup
                    ' subfolder.
                    _backupPath = txtDestinationFolder.Text
                    If Strings.Right(_backupPath, 1) <> "\" Then _backupPath = _backupPath & "\"
                    _backupPath = _backupPath & currentNodeItem.SubItems(0).Text

                    If Strings.Right(_backupPath, 1) <> "\" Then _backupPath = _backupPath & "\"


                    ' Write Log for EACH user -> File logging of actions
                    ' Set Output to UI
                    skipUser = False

                    frmStatus.txtCurrentUser.Text = currentNodeItem.SubItems(0).Text & " (Nr " & _cntUsers & " of " & ListView1.CheckedItems.Count & ")"
                    frmStatus.txtCurrentAction.Text = ""
                    frmStatus.txtCurrentActionDetails.Text = ""

                    Try

                        If skipUser = False Then


                            ' Created once per user only when credentials are requested. Only the
                            ' two folder moves run inside its impersonation.
                            Dim m_AliasAccount As AliasAccount
                            m_AliasAccount = Nothing
                            If chkGrantPermissions.Checked = True Then
                                m_AliasAccount = New AliasAccount(txtUser.Text, txtPassword.Text)
                            End If

                            Dim nblog As New csLog
                            ' Writes to frmStatus.txtConsole and is linked to the run log. Its
                            ' entries are stored when this user's steps are done.
                            nblog.Initialize(_backupPath & "nsBackup\" & currentNodeItem.SubItems(0).Text & ".log", frmStatus.txtConsole, log)


                            Try
                                ' nsBackup-Folder create
                                FileIO.FileSystem.CreateDirectory(_backupPath & "nsBackup\")
                            Catch ex As Exception
                                nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")

                                bError = True
                            Finally
                                _curUsersBackupFolder = _backupPath & "nsBackup\"
                            End Try


                            ' Mailbox Export
                            If chkExport2PST.Checked = True Then


                                ' Check if Mailbox resolvable via AddressLists- if not skip this action
                                Dim bMBexportAble As Boolean
                                Dim de As System.DirectoryServices.DirectoryEntry
                                bMBexportAble = False
                                Try
                                    ' The hidden flag is read again at export time. If opening the
                                    ' entry throws, bMBexportAble stays False, so the PST step is
                                    ' skipped and bError is set.
                                    de = New System.DirectoryServices.DirectoryEntry(currentNodeItem.Tag.ToString)
                                    If de.Properties.Item("msExchHideFromAddressLists").Value = True Then
                                        bMBexportAble = False

                                    Else
                                        bMBexportAble = True

                                    End If
                                    de.Dispose()
                                Catch ex As Exception
                                End Try

                                ' Only bError is set here. breakrun remains False, so it does not
                                ' stop the compression step.
                                If bMBexportAble = False Then
                                    nblog.Log(Now, "Skipping PST Export: The User " & currentNodeItem.SubItems(0).Text & " is hidden from Exchange AddressLists and can not be resolved against Exchange Server", "", "Full")
                                    bError = True
                                Else

                                    frmStatus.txtCurrentAction.Text = "Exporting Mailbox to PST"
                                    frmStatus.txtCurrentActionDetails.Text = ""


                                    lblPB.Text = "Exporting Mailbox to PST for " & currentNodeItem.SubItems(0).Text
                                    nblog.Log(Now, "Exporting Mailbox to PST for " & currentNodeItem.SubItems(0).Text, "", "Full")
                                    My.Application.DoEvents()


                                    ' The server is resolved from SAMAccountName, and the mailbox
                                    ' is named by the mailNickname found for that SAMAccountName.
                                    ' The target is mailboxBackup.pst in the user folder. A False
                                    ' result sets breakrun, which skips compression, and sets
                                    ' bError, which blocks deletion.
                                    If _copyMailbox2PST(getExchangeServerBySamAcc(currentNodeItem.SubItems(0).Text), resAD(currentNodeItem.SubItems(0).Text, "mailNickname", True, "user", ";", "SAMAccountName"), _backupPath & "mailboxBackup.pst", nblog) = False Then
                                        ' Error
                                        breakrun = True
                                        bError = True
                                        nblog.Log(Now, "Error exporting Mailbox to PST for " & currentNodeItem.SubItems(0).Text, "", "Full")

                                    End If
                                    ' Reset Objects for Mailboxexport
                                    GC.Collect()

                                    If breakrun = False Then nblog.Log(Now, "Done: Exporting Mailbox to PST for " & currentNodeItem.SubItems(0).Text, "", "Full")


                                End If
                            End If

                            If chkExportXML.Checked = True Then
                                ' Export User to XML
                                Try
                                    lblPB.Text = "Exporting Userobject Data"
                                    nblog.Log(Now, "Exporting Userobject Data", "", "Full")

                                    frmStatus.txtCurrentAction.Text = "Exporting Userobject Data"
                                    frmStatus.txtCurrentActionDetails.Text = ""

                                    My.Application.DoEvents()

                                    ' The XML file is named after the SAMAccountName and written
                                    ' into nsBackup, for example nsBackup\jdoe_AD-Data.xml.
                                    _writeUserInfoXML(currentNodeItem.SubItems(0).Text, _backupPath & "nsBackup\" & currentNodeItem.SubItems(0).Text & "_AD-Data.xml")
                                Catch ex As Exception
                                    nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")
                                    bError = True
                                End Try
                                nblog.Log(Now, "Done: Exporting Userobject Data", "", "Full")
                            End If

                            If chkMoveProfile.Checked = True Then

                                ' Move Profilepath
                                Try
                                    lblPB.Text = "Moving Profilefolder"
                                    nblog.Log(Now, "Moving Profilefolder", "", "Full")

                                    frmStatus.txtCurrentAction.Text = "Moving Profilefolder"
                                    frmStatus.txtCurrentActionDetails.Text = ""


                                    My.Application.DoEvents()
                                    If chkGrantPermissions.Checked = True Then
                                        m_AliasAccount.BeginImpersonation()
                                    End If

                                    ' The profile folder is moved to a Profile folder under the
                                    ' user's backup folder, e.g. D:\Backup\jdoe\Profile. With
                                    ' UICancelOption.ThrowException, cancelling the error dialog
                                    ' counts as an error.
                                    FileIO.FileSystem.MoveDirectory(currentNodeItem.SubItems(4).Text, _backupPath & "Profile", FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.ThrowException)
                                Catch ex As Exception
                                    nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")

                                    bError = True
                                Finally
                                    If chkGrantPermissions.Checked = True Then
                                        m_AliasAccount.EndImpersonation()
                                    End If

                                End Try
                                nblog.Log(Now, "Done: Moving Profilefolder", "", "Full")
                            End If

                            If chkHomeDirectory.Checked = True Then
                                ' Move Homedirectory
                                Try
                                    lblPB.Text = "Moving HomeDirectory"
                                    nblog.Log(Now, "Moving HomeDirectory", "", "Full")

                                    frmStatus.txtCurrentAction.Text = "Moving HomeDirectory"
                                    frmStatus.txtCurrentActionDetails.Text = ""


                                    My.Application.DoEvents()
                                    If chkGrantPermissions.Checked = True Then
                                        m_AliasAccount.BeginImpersonation()
                                    End If

                                    ' The source is column 5 and the target is a HomeDirectory
                                    ' folder beside Profile. An empty home directory fails the
                                    ' same way as an empty profile path and blocks deletion.
                                    FileIO.FileSystem.MoveDirectory(currentNodeItem.SubItems(5).Text, _backupPath & "HomeDirectory", FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.ThrowException)
                                Catch ex As Exception
                                    nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")

                                    bError = True
                                Finally
                                    If chkGrantPermissions.Checked = True Then
                                        m_AliasAccount.EndImpersonation()
                                    End If

                                End Try
                                nblog.Log(Now, "Done: Moving HomeDirectory", "", "Full")
                            End If


                            If chkCompressPST.Checked = True Then
                                ' Compress PST file
                                If breakrun = False Then
                                    lblPB.Text = "Compressing PST to Zipfile"
                                    frmStatus.txtCurrentAction.Text = "Compressing PST to Zipfile"
                                    frmStatus.txtCurrentActionDetails.Text = ""

                                    My.Application.DoEvents()
                                    nblog.Log(Now, "Compressing PST to Zipfile", "", "Full")
                                    Dim bZipped As Boolean
                                    bZipped = False
                                    Try
                                        ' A False result without an exception leaves the PST in
                                        ' place and sets no error.
                                        bZipped = zip(_backupPath, _backupPath & "nsBackup\mailboxBackup.zip", "mailboxBackup.pst")
                                        nblog.Log(Now, "Done: Compressing PST to Zipfile", "", "Full")
                                    Catch ex As Exception
                                        nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")
                                        bError = True
                                    End Try
                                    Try
                                        If bZipped = True Then
                                            lblPB.Text = "Deleting PST File"
                                            nblog.Log(Now, "Deleting PST File", "", "Full")
                                            My.Application.DoEvents()
                                            ' The PST is removed only after zip returned True, so
                                            ' an uncompressed copy is never deleted.
                                            FileIO.FileSystem.DeleteFile(_backupPath & "mailboxBackup.pst")
                                            nblog.Log(Now, "Done: Deleting PST File", "", "Full")
                                        End If
                                    Catch ex As Exception
                                        nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")
                                        bError = True
                                    End Try
                                Else
                                    nblog.Log(Now, "Skipping PST Compression due to former PST Export Error", "", "Full")
                                End If
                            End If

                            ' Delete Userobject
                            Try
                                ' Deletion runs last and only when no earlier step set bError, so
                                ' a failed or skipped mailbox export, XML export, folder move, zip
                                ' or PST delete keeps the account. The path is looked up again by
                                ' SAMAccountName instead of using the Tag path.
                                If chkDelete.Checked = True Then
                                    If bError = False Then
                                        lblPB.Text = "Deleting Userobject in AD"
                                        nblog.Log(Now, "Deleting Userobject in AD", "", "Full")

                                        frmStatus.txtCurrentAction.Text = "Deleting Userobject in AD"
                                        frmStatus.txtCurrentActionDetails.Text = ""

                                        My.Application.DoEvents()
                                        Dim de As System.DirectoryServices.DirectoryEntry
                                        de = New System.DirectoryServices.DirectoryEntry(resAD(currentNodeItem.SubItems(0).Text, "adspath", True, "user", ";", "SAMAccountName"))
                                        ' DeleteTree removes the user object together with any
                                        ' child objects under it.
                                        de.DeleteTree()
                                        de.CommitChanges()
                                        de.Dispose()

                                    Else
                                        nblog.Log(Now, "Deleting Userobject was skipped due to an earlier Error.", "", "Full")
                                    End If
                                End If
                            Catch ex As Exception
                                nblog.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")
                            End Try

                            If chkDelete.Checked = True Then nblog.Log(Now, "Done: Deleting Userobject in AD", "", "Full")

                            nblog.Log(Now, "Done for User " & currentNodeItem.SubItems(0).Text, "", "Full")
                            Application.DoEvents()

                            lblPB.Text = ""
                            lblPB.Visible = False

                            'Show data on console
                            nblog.Store()
                            nblog = Nothing
                        End If
                    Catch ex As Exception
                        ' An error that escapes the step handlers goes to the run log. That user's
                        ' log is then not stored, and the loop moves on to the next user.
                        log.Log(Now, "Error(" & lblPB.Text & "): " & Err.Number, ex.Message, "Full")
                    End Try

                    frmStatus.txtConsole.AppendText(vbCrLf)
                Next
            Catch ex As Exception
                ' An error that breaks out of the loop itself is shown. The completion code below
                ' still runs and re-enables the buttons.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try


            frmStatus._isRunning = False
            frmStatus.txtConsole.AppendText("Operation completed. You can close this windows now." & vbCrLf & "-----------------------------------------------------------------------------------------------------" & vbCrLf)
            frmStatus.txtCurrentUser.Text = ""
            frmStatus.txtCurrentAction.Text = "Done"
            frmStatus.txtCurrentActionDetails.Text = ""


            log.Log(Now, "Operation completed", "", "Full")
            log.Log(Now, "-----------------------------------------------------------------------------------------------------", "", "Full")

            ' The run log is stored once, after all users are done, so it covers the whole run.
            log.Store()
            log = Nothing

            ' Only the state is restored here. This form stays hidden until it is shown again
            ' elsewhere.
            Me.Cursor = Cursors.Default
            Timer1.Enabled = False

            cmdAdd.Enabled = True
            cmdRemove.Enabled = True
            cmdSelect.Enabled = True

            Me.Enabled = True
            Me.Focus()

            GC.Collect()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical, msgtitle)
        End Try
    End Sub


    ''' <summary>
    ''' Saves the chosen folder into the setting that Load reads back.
    ''' </summary>
    Private Sub cmdDestFoldBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDestFoldBrowse.Click
        If FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtDestinationFolder.Text = FolderBrowserDialog.SelectedPath
            My.Settings("txtDestinationFolder") = txtDestinationFolder.Text
        End If
    End Sub


    ''' <summary>
    ''' Runs only while an export or an analysis has the timer enabled.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Application.DoEvents()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AboutBox1.ShowDialog()
    End Sub

    Private Sub chkDelete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDelete.CheckedChanged
    End Sub

    ''' <summary>
    ''' Inverts the check state of every row instead of checking all of them. For example, 2 checked
    ''' and 3 unchecked rows become 3 checked and 2 unchecked.
    ''' </summary>
    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Try
            Dim item As ListViewItem
            For Each item In ListView1.Items
                If item.Checked Then
                    item.Checked = False
                Else
                    item.Checked = True
                End If
            Next item
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Together with the next handler, this keeps the rule that compression requires the PST
    ''' export. Unchecking export also unchecks compression.
    ''' </summary>
    Private Sub chkExport2PST_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExport2PST.CheckedChanged
        If chkExport2PST.Checked = False Then
            chkCompressPST.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Setting export to checked fires its handler, which does nothing for a checked box. The two
    ''' handlers therefore cannot trigger each other in a loop.
    ''' </summary>
    Private Sub chkCompressPST_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCompressPST.CheckedChanged
        If chkCompressPST.Checked = True Then
            chkExport2PST.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The credential fields can only be edited while impersonation is requested, which also means
    ''' they can only receive focus then.
    ''' </summary>
    Private Sub chkGrantPermissions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrantPermissions.CheckedChanged
        lblUser.Enabled = chkGrantPermissions.Checked
        lblPassword.Enabled = chkGrantPermissions.Checked
        txtUser.Enabled = chkGrantPermissions.Checked
        txtPassword.Enabled = chkGrantPermissions.Checked
    End Sub

    ''' <summary>
    ''' For each row, appends columns for profile size, home size, mailbox size, mailbox folder
    ''' count and "Ready", at indices 6 to 10. Each branch adds exactly one entry per column, using
    ''' an empty string or "Error", so the positions stay aligned. The form is disabled for the
    ''' whole analysis.
    ''' </summary>
    Private Sub cmdAnalyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnalyse.Click

        Timer1.Enabled = True

        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Try
            Dim _nodeUser As ListViewItem
            For Each _nodeUser In ListView1.Items
                Dim _size As Long
                _size = 0
                Try
                    ' Sizes from an earlier click are replaced.
                    While _nodeUser.SubItems.Count > 6
                        _nodeUser.SubItems.RemoveAt(6)
                    End While
                    If _nodeUser.SubItems(4).Text <> "" Then
                        Dim m_AliasAccount As AliasAccount
                        m_AliasAccount = Nothing
                        Try
                            If chkGrantPermissions.Checked = True Then
                                m_AliasAccount = New AliasAccount(txtUser.Text, txtPassword.Text)
                                m_AliasAccount.BeginImpersonation()
                            End If

                            _size = _GetFolderSize(_nodeUser.SubItems(4).Text.Replace("%username%", _nodeUser.Text), True)
                            ' Bytes become MB through two divisions, and each result is rounded to
                            ' Long. For example, 5,767,168 bytes gives 5632, then 5.5, which is
                            ' stored as 6.
                            _size = _size / 1024
                            _size = _size / 1024
                            _nodeUser.SubItems.Add(_size & " MB")
                            pb.Increment(1)
                            My.Application.DoEvents()
                        Catch ex As Exception
                            _nodeUser.SubItems.Add("Error")
                        Finally
                            ' A new AliasAccount is created per row and per folder when
                            ' credentials are requested, and its impersonation is ended in
                            ' Finally.
                            If chkGrantPermissions.Checked = True Then
                                m_AliasAccount.EndImpersonation()
                            End If
                        End Try
                    Else
                        _nodeUser.SubItems.Add("")
                    End If

                    If _nodeUser.SubItems(5).Text <> "" Then
                        Dim m_AliasAccount As AliasAccount
                        m_AliasAccount = Nothing
                        Try
                            If chkGrantPermissions.Checked = True Then
                                m_AliasAccount = New AliasAccount(txtUser.Text, txtPassword.Text)
                                m_AliasAccount.BeginImpersonation()
                            End If

                            _size = _GetFolderSize(_nodeUser.SubItems(5).Text.Replace("%username%", _nodeUser.Text), True)
                            _size = _size / 1024
                            _size = _size / 1024
                            _nodeUser.SubItems.Add(_size & " MB")
                            pb.Increment(1)
                            My.Application.DoEvents()
                        Catch ex As Exception
                            _nodeUser.SubItems.Add("Error")
                        Finally
                            If chkGrantPermissions.Checked = True Then
                                m_AliasAccount.EndImpersonation()
                            End If
                        End Try
                    Else
                        _nodeUser.SubItems.Add("")
                    End If

                    Dim _folders As Integer
                    _folders = 0
                    My.Application.DoEvents()
                    Try
                        ' Only the text before the first comma of the size is kept. For example,
                        ' 123,45 is shown as 123 MB, and a value without a comma is shown
                        ' unchanged. _folders is reset to 0 for each row before the call.
                        _nodeUser.SubItems.Add(_getMailboxSize(_nodeUser.Text, _folders).ToString.Split(",")(0) & " MB")
                        _nodeUser.SubItems.Add(_folders)
                        pb.Increment(1)
                        My.Application.DoEvents()
                    Catch ex As Exception
                        _nodeUser.SubItems.Add("Error")
                        _nodeUser.SubItems.Add("Error")
                    End Try
                    ' Any failure above this line that is not caught by the inner handlers skips
                    ' this row's remaining columns without a message.
                    _nodeUser.SubItems.Add("Ready")

                    My.Application.DoEvents()

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
        End Try
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Timer1.Enabled = False
    End Sub

    Private Sub txtUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUser.TextChanged

    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged

    End Sub

    Private Sub txtPassword_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Leave

        ' Check on leave if password for account is OK otherwise import fails at the end!
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim m_AliasAccount As AliasAccount
            ' Tries impersonation with the entered credentials, holds it for 500 ms, and then ends
            ' it. Failure only shows a message and does not clear the fields.
            m_AliasAccount = New AliasAccount(txtUser.Text, txtPassword.Text)
            m_AliasAccount.BeginImpersonation()
            Threading.Thread.Sleep(500)
            m_AliasAccount.EndImpersonation()
        Catch ex As Exception
            MsgBox("Please proof given Credentials. Impersonation failed.", MsgBoxStyle.Information, msgtitle)
        End Try
        Me.Enabled = True
        Me.Cursor = Cursors.Default


    End Sub
End Class
