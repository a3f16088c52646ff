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
        ' Server, mailbox and PST path go to the helper as one comma-joined argument with no
        ' quoting, so a comma or space in any value changes what the helper receives.
        intRC = Shell(Application.StartupPath & "\nsMB2PST.exe " & Me.mstrExchangeServer & "," & Me.mstrMailbox & "," & Me.mstrPSTPath, AppWinStyle.Hide, True)
        'set global variable to store PID
        MdlFunctions.nsMB2PST_PID = intRC

        Dim myprocess As Process
        ' Any failure to look up or stop the process is swallowed.
        Try
            myprocess = Process.GetProcessById(intRC)
            If myprocess.HasExited = False Then myprocess.Kill()
        Catch ex As Exception
            ' process could not be closed
        End Try

    End Sub
End Class
