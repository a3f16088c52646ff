Imports nsLicense

Partial Public NotInheritable Class AboutBox1
    Private Sub AboutBox1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If bLicFilePresent Then
            ' Set the title of the form.
            Dim applicationTitle As String = LIC.ProductName
            Me.Text = String.Format("Info {0}", applicationTitle)
            ' Initialize all of the text displayed on the About Box.
            Me.LabelProductName.Text = mdlFunctions.LIC.ProductName
            Me.LabelVersion.Text = String.Format("Version {0}", mdlFunctions.LIC.Versionnnumber)
            Me.LabelCopyright.Text = My.Application.Info.Copyright
            Me.LabelCompanyName.Text = My.Application.Info.CompanyName
            ' IIf evaluates both value arguments before choosing, so LimitNumber.ToString runs
            ' even for an unlimited license. IsLimitedNumber picks the limit line or "Unlimited
            ' License", and the trial line is added only when IsTrial is set.
            Me.TextBoxDescription.Text = "Licensed for " & vbCrLf & mdlFunctions.LIC.CompanyName & vbCrLf & mdlFunctions.LIC.CompanyAddress & vbCrLf & vbCrLf & IIf(mdlFunctions.LIC.IsLimitedNumber = True, "Object Limitation: " & mdlFunctions.LIC.LimitNumber.ToString, "Unlimited License") & vbCrLf & vbCrLf & IIf(mdlFunctions.LIC.IsTrial, "TRIAL VERSION" & vbCrLf, "") & "Suppport will End on: " & mdlFunctions.LIC.SupportEndDate
        Else
            ' Set the title of the form.
            Dim applicationTitle As String = "Archive Users TRIAL"
            Me.Text = String.Format("Info {0}", applicationTitle)
            ' Initialize all of the text displayed on the About Box.
            Me.LabelProductName.Text = "Archive Users TRIAL"
            Me.LabelVersion.Text = "TRIAL"
            Me.LabelCopyright.Text = My.Application.Info.Copyright
            Me.LabelCompanyName.Text = My.Application.Info.CompanyName
            Me.TextBoxDescription.Text = "TRIAL"
        End If

        ' Set after either branch, so Tag reads True once Load has finished.
        Me.Tag = True
    End Sub

    Private Sub link_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles link.LinkClicked
        'Launch support email
        If bLicFilePresent Then
            ' Process.Start hands the mail URI to the system's default mail handler, with product
            ' name, version and licensee in the subject.
            System.Diagnostics.Process.Start("mailto:support@vendor.example?subject=" & mdlFunctions.LIC.ProductName & " " & mdlFunctions.LIC.Versionnnumber & " Support Request (" & mdlFunctions.LIC.CompanyName.ToString & ")")
        Else
            System.Diagnostics.Process.Start("mailto:support@vendor.example?subject=Archive Users Trial 1.0 Support Request")
        End If
    End Sub

    Private Sub TableLayoutPanel_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TableLayoutPanel.MouseDoubleClick

    End Sub
End Class
