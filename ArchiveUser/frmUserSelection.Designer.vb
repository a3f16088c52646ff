<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserSelection
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserSelection))
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.SAMAccountName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Displayname = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.eMail = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UPN = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Profilpath = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.HomePath = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ProfileSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.HomeSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MailboxSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MBFolders = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Status = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPB = New System.Windows.Forms.Label()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.cmdExport = New System.Windows.Forms.Button()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.txtDestinationFolder = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdDestFoldBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.chkDelete = New System.Windows.Forms.CheckBox()
        Me.chkCompressPST = New System.Windows.Forms.CheckBox()
        Me.chkExport2PST = New System.Windows.Forms.CheckBox()
        Me.chkExportXML = New System.Windows.Forms.CheckBox()
        Me.chkMoveProfile = New System.Windows.Forms.CheckBox()
        Me.chkGrantPermissions = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkHomeDirectory = New System.Windows.Forms.CheckBox()
        Me.cmdAnalyse = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(12, 437)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(75, 23)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "+"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Location = New System.Drawing.Point(93, 437)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(75, 23)
        Me.cmdRemove.TabIndex = 1
        Me.cmdRemove.Text = "-"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SAMAccountName, Me.Displayname, Me.eMail, Me.UPN, Me.Profilpath, Me.HomePath, Me.ProfileSize, Me.HomeSize, Me.MailboxSize, Me.MBFolders, Me.Status})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(14, 93)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(505, 339)
        Me.ListView1.TabIndex = 2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'SAMAccountName
        '
        Me.SAMAccountName.Text = "SAMAccountName"
        '
        'Displayname
        '
        Me.Displayname.Text = "Displayname"
        '
        'eMail
        '
        Me.eMail.Text = "eMail"
        '
        'UPN
        '
        Me.UPN.Text = "UPN"
        '
        'Profilpath
        '
        Me.Profilpath.Text = "Profilpath"
        Me.Profilpath.Width = 77
        '
        'HomePath
        '
        Me.HomePath.DisplayIndex = 6
        Me.HomePath.Text = "HomePath"
        Me.HomePath.Width = 85
        '
        'ProfileSize
        '
        Me.ProfileSize.DisplayIndex = 5
        Me.ProfileSize.Text = "Profile Size (MB)"
        Me.ProfileSize.Width = 116
        '
        'HomeSize
        '
        Me.HomeSize.Text = "HomeSize"
        Me.HomeSize.Width = 90
        '
        'MailboxSize
        '
        Me.MailboxSize.Text = "Mailbox Size (MB)"
        Me.MailboxSize.Width = 78
        '
        'MBFolders
        '
        Me.MBFolders.Text = "MB Folders"
        Me.MBFolders.Width = 89
        '
        'Status
        '
        Me.Status.Text = "Status"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(197, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Please select Users you want to analyze"
        '
        'lblPB
        '
        Me.lblPB.AutoSize = True
        Me.lblPB.Location = New System.Drawing.Point(304, 41)
        Me.lblPB.Name = "lblPB"
        Me.lblPB.Size = New System.Drawing.Size(39, 13)
        Me.lblPB.TabIndex = 4
        Me.lblPB.Text = "Label2"
        Me.lblPB.Visible = False
        '
        'pb
        '
        Me.pb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb.Location = New System.Drawing.Point(547, 31)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(225, 23)
        Me.pb.TabIndex = 5
        Me.pb.Visible = False
        '
        'cmdExport
        '
        Me.cmdExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExport.Location = New System.Drawing.Point(523, 437)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(254, 23)
        Me.cmdExport.TabIndex = 6
        Me.cmdExport.Text = "Start"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.Location = New System.Drawing.Point(174, 437)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(75, 23)
        Me.cmdSelect.TabIndex = 7
        Me.cmdSelect.Text = "(Un)Select All"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'txtDestinationFolder
        '
        Me.txtDestinationFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestinationFolder.Location = New System.Drawing.Point(167, 63)
        Me.txtDestinationFolder.Name = "txtDestinationFolder"
        Me.txtDestinationFolder.Size = New System.Drawing.Size(313, 20)
        Me.txtDestinationFolder.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Destinationfolder for Backups:"
        '
        'cmdDestFoldBrowse
        '
        Me.cmdDestFoldBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDestFoldBrowse.Location = New System.Drawing.Point(485, 61)
        Me.cmdDestFoldBrowse.Name = "cmdDestFoldBrowse"
        Me.cmdDestFoldBrowse.Size = New System.Drawing.Size(24, 23)
        Me.cmdDestFoldBrowse.TabIndex = 10
        Me.cmdDestFoldBrowse.Text = "..."
        Me.cmdDestFoldBrowse.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = "Select Destinationpath for Backups"
        Me.FolderBrowserDialog.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'Timer1
        '
        Me.Timer1.Interval = 250
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "About"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'chkDelete
        '
        Me.chkDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDelete.AutoSize = True
        Me.chkDelete.Location = New System.Drawing.Point(10, 65)
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Size = New System.Drawing.Size(91, 17)
        Me.chkDelete.TabIndex = 12
        Me.chkDelete.Text = "Delete Object"
        Me.chkDelete.UseVisualStyleBackColor = True
        '
        'chkCompressPST
        '
        Me.chkCompressPST.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCompressPST.AutoSize = True
        Me.chkCompressPST.Location = New System.Drawing.Point(10, 135)
        Me.chkCompressPST.Name = "chkCompressPST"
        Me.chkCompressPST.Size = New System.Drawing.Size(96, 17)
        Me.chkCompressPST.TabIndex = 13
        Me.chkCompressPST.Text = "Compress PST"
        Me.chkCompressPST.UseVisualStyleBackColor = True
        '
        'chkExport2PST
        '
        Me.chkExport2PST.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExport2PST.AutoSize = True
        Me.chkExport2PST.Location = New System.Drawing.Point(10, 19)
        Me.chkExport2PST.Name = "chkExport2PST"
        Me.chkExport2PST.Size = New System.Drawing.Size(111, 17)
        Me.chkExport2PST.TabIndex = 14
        Me.chkExport2PST.Text = "Export MB to PST"
        Me.chkExport2PST.UseVisualStyleBackColor = True
        '
        'chkExportXML
        '
        Me.chkExportXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExportXML.AutoSize = True
        Me.chkExportXML.Location = New System.Drawing.Point(10, 42)
        Me.chkExportXML.Name = "chkExportXML"
        Me.chkExportXML.Size = New System.Drawing.Size(118, 17)
        Me.chkExportXML.TabIndex = 16
        Me.chkExportXML.Text = "Export User to XML"
        Me.chkExportXML.UseVisualStyleBackColor = True
        '
        'chkMoveProfile
        '
        Me.chkMoveProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMoveProfile.AutoSize = True
        Me.chkMoveProfile.Location = New System.Drawing.Point(10, 88)
        Me.chkMoveProfile.Name = "chkMoveProfile"
        Me.chkMoveProfile.Size = New System.Drawing.Size(106, 17)
        Me.chkMoveProfile.TabIndex = 17
        Me.chkMoveProfile.Text = "Move Profilepath"
        Me.chkMoveProfile.UseVisualStyleBackColor = True
        '
        'chkGrantPermissions
        '
        Me.chkGrantPermissions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGrantPermissions.AutoSize = True
        Me.chkGrantPermissions.Location = New System.Drawing.Point(10, 19)
        Me.chkGrantPermissions.Name = "chkGrantPermissions"
        Me.chkGrantPermissions.Size = New System.Drawing.Size(203, 17)
        Me.chkGrantPermissions.TabIndex = 19
        Me.chkGrantPermissions.Text = "Use following account for File Access"
        Me.chkGrantPermissions.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.txtUser)
        Me.GroupBox1.Controls.Add(Me.lblPassword)
        Me.GroupBox1.Controls.Add(Me.lblUser)
        Me.GroupBox1.Controls.Add(Me.chkGrantPermissions)
        Me.GroupBox1.Location = New System.Drawing.Point(523, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(254, 164)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Permissions"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 91)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(236, 61)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Please Note: These credentials will only be used in order to complete File-Relate" & _
            "d tasks. Access to Mailboxes will be done under the credentials of the user who " & _
            "is running this program."
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(83, 68)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(165, 20)
        Me.txtPassword.TabIndex = 23
        '
        'txtUser
        '
        Me.txtUser.Enabled = False
        Me.txtUser.Location = New System.Drawing.Point(83, 42)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(165, 20)
        Me.txtUser.TabIndex = 22
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Enabled = False
        Me.lblPassword.Location = New System.Drawing.Point(7, 71)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 21
        Me.lblPassword.Text = "Password"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Enabled = False
        Me.lblUser.Location = New System.Drawing.Point(7, 45)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(70, 13)
        Me.lblUser.TabIndex = 20
        Me.lblUser.Text = "Domain\User"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkHomeDirectory)
        Me.GroupBox2.Controls.Add(Me.chkExport2PST)
        Me.GroupBox2.Controls.Add(Me.chkDelete)
        Me.GroupBox2.Controls.Add(Me.chkMoveProfile)
        Me.GroupBox2.Controls.Add(Me.chkCompressPST)
        Me.GroupBox2.Controls.Add(Me.chkExportXML)
        Me.GroupBox2.Location = New System.Drawing.Point(523, 234)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(254, 171)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Actions to take"
        '
        'chkHomeDirectory
        '
        Me.chkHomeDirectory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHomeDirectory.AutoSize = True
        Me.chkHomeDirectory.Location = New System.Drawing.Point(10, 111)
        Me.chkHomeDirectory.Name = "chkHomeDirectory"
        Me.chkHomeDirectory.Size = New System.Drawing.Size(126, 17)
        Me.chkHomeDirectory.TabIndex = 18
        Me.chkHomeDirectory.Text = "Move HomeDirectory"
        Me.chkHomeDirectory.UseVisualStyleBackColor = True
        '
        'cmdAnalyse
        '
        Me.cmdAnalyse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAnalyse.Location = New System.Drawing.Point(523, 410)
        Me.cmdAnalyse.Name = "cmdAnalyse"
        Me.cmdAnalyse.Size = New System.Drawing.Size(254, 23)
        Me.cmdAnalyse.TabIndex = 22
        Me.cmdAnalyse.Text = "Get Sizes (Files && Mailbox)"
        Me.cmdAnalyse.UseVisualStyleBackColor = True
        '
        'frmUserSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 472)
        Me.Controls.Add(Me.cmdAnalyse)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdDestFoldBrowse)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDestinationFolder)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.lblPB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 507)
        Me.Name = "frmUserSelection"
        Me.Text = "{0} - Select Users to progress"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents SAMAccountName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Displayname As System.Windows.Forms.ColumnHeader
    Friend WithEvents eMail As System.Windows.Forms.ColumnHeader
    Friend WithEvents UPN As System.Windows.Forms.ColumnHeader
    Friend WithEvents Profilpath As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProfileSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents MailboxSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblPB As System.Windows.Forms.Label
    Friend WithEvents pb As System.Windows.Forms.ProgressBar
    Friend WithEvents MBFolders As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents txtDestinationFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdDestFoldBrowse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents chkDelete As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompressPST As System.Windows.Forms.CheckBox
    Friend WithEvents chkExport2PST As System.Windows.Forms.CheckBox
    Friend WithEvents chkExportXML As System.Windows.Forms.CheckBox
    Friend WithEvents chkMoveProfile As System.Windows.Forms.CheckBox
    Friend WithEvents chkGrantPermissions As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAnalyse As System.Windows.Forms.Button
    Friend WithEvents chkHomeDirectory As System.Windows.Forms.CheckBox
    Friend WithEvents HomePath As System.Windows.Forms.ColumnHeader
    Friend WithEvents HomeSize As System.Windows.Forms.ColumnHeader

End Class
