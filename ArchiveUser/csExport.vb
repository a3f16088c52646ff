''' <summary>
''' Thread class for PST export of a mailbox
''' </summary>
''' <remarks></remarks>
Public Class csExport
    Private mstrExchangeServer As String
    Private mstrMailbox As String
    Private mstrPSTPath As String

    Sub New(ByVal strExchangeServer As String, ByVal strMailbox As String, ByVal strPSTPath As String)
        Me.mstrExchangeServer = strExchangeServer
        Me.mstrMailbox = strMailbox
        Me.mstrPSTPath = strPSTPath
    End Sub

    Public Sub run()
        Dim intRC As Integer
        ' The helper's path is quoted, and server, mailbox and PST path go to it as one quoted
        ' comma-joined argument, so spaces reach the helper unchanged. Shell does not wait, so it
        ' returns the process id.
        intRC = Shell("""" & IO.Path.Combine(Application.StartupPath, "nsMB2PST.exe") & """ """ & Me.mstrExchangeServer & "," & Me.mstrMailbox & "," & Me.mstrPSTPath & """", AppWinStyle.Hide, False)
        'set global variable to store PID
        mdlFunctions.nsMB2PST_PID = intRC

        Dim myprocess As Process
        ' Any failure to look up or stop the process is swallowed.
        Try
            myprocess = Process.GetProcessById(intRC)
            myprocess.WaitForExit()
            If myprocess.HasExited = False Then myprocess.Kill()
        Catch ex As Exception
            ' process could not be closed
        End Try

    End Sub
End Class
