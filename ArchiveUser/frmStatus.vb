''' <summary>
''' Tracks an external process, found by nsMB2PST_PID, while _isRunning is True; closing the form or
''' pressing Cancel then asks for confirmation before killing it, and closing returns to
''' frmUserSelection unless the user declines.
''' </summary>
Public Class frmStatus
    Public _isRunning As Boolean
    Private Sub frmStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If _isRunning Then
            If MsgBox("Are you sure you want to Cancel the currently running processes?", MsgBoxStyle.YesNo, msgtitle) = MsgBoxResult.Yes Then
                Try
                    Dim proc As Process
                    ' A lookup or kill failure, such as a process that has already exited, is
                    ' swallowed so the form still closes.
                    proc = Process.GetProcessById(nsMB2PST_PID)
                    proc.Kill()
                Catch ex As Exception

                End Try

                frmUserSelection.Show()
            Else
                ' Declining keeps both the form and the process alive.
                e.Cancel = True
            End If
        Else
            frmUserSelection.Show()
        End If
    End Sub
    Private Sub frmStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' When nothing is running, Cancel does nothing.
        If _isRunning Then
            If MsgBox("Are you sure you want to Cancel the currently running processes?", MsgBoxStyle.YesNo, msgtitle) = MsgBoxResult.Yes Then
                Try
                    Dim proc As Process
                    proc = Process.GetProcessById(nsMB2PST_PID)
                    proc.Kill()
                Catch ex As Exception

                End Try

                ' Cleared before Close so FormClosing skips its second confirmation.
                _isRunning = False
                Me.Close()
                frmUserSelection.Show()
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdOpenFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenFolder.Click
        If frmUserSelection._curUsersBackupFolder <> "" Then
            ' Quotes keep a path with spaces as one Explorer argument.
            Shell("explorer.exe """ + frmUserSelection._curUsersBackupFolder + """", AppWinStyle.NormalFocus)
        End If
    End Sub
End Class
