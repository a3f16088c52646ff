Imports System.IO.Compression

''' <summary>nsMB2PST as ArchiveUser starts it: one argument "server,mailbox,pstpath".</summary>
Public Class HelperTests
    Private Shared Function RunHelper(ByVal argument As String, ByRef output As String) As Integer
        ' The argument is quoted so that a path with spaces arrives as one argument.
        Dim info As New ProcessStartInfo(Path.Combine(Application.StartupPath, "nsMB2PST.exe"), """" & argument & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using helper = Process.Start(info)
            ' Standard output is read before WaitForExit, so that a full pipe cannot leave both
            ' processes waiting.
            output = helper.StandardOutput.ReadToEnd()
            helper.WaitForExit()
            Return helper.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub Helper_CopiesEveryFolderAndMessageIntoThePST()
        ' The comma in the file name means the helper must take everything after the second comma
        ' as the path.
        Dim pst = NewFolder() & "\jdoe, backup.pst"
        Assert.Equal(0, RunHelper("MAIL01,jdoe," & pst, ""))
        ' Each folder is listed with a trailing "/", and each message with ":" and its length. Zip
        ' entries with an empty Name are folders.
        Dim expected = Directory.GetFileSystemEntries(Mailbox, "*", SearchOption.AllDirectories).Select(Function(e) e.Substring(Mailbox.Length + 1) & If(Directory.Exists(e), "/", ":" & New FileInfo(e).Length))
        Using zip = ZipFile.OpenRead(pst)
            Assert.Equal(expected.OrderBy(Function(e) e), zip.Entries.Select(Function(e) e.FullName & If(e.Name = "", "", ":" & e.Length)).OrderBy(Function(e) e))
        End Using
    End Sub

    <Fact>
    Public Sub Export_RecordsTheHelpersProcessIdAndWaitsForIt()
        Dim pst = NewFolder() & "\jdoe, backup.pst"
        ' Reset first, so that NotEqual proves run recorded the helper's PID.
        nsMB2PST_PID = 0
        Call New csExport("MAIL01", "jdoe", pst).run()
        Assert.NotEqual(0, nsMB2PST_PID)
        ' The helper is already gone, so run waited for it to exit.
        Assert.Throws(Of ArgumentException)(Sub() Process.GetProcessById(nsMB2PST_PID))
        Using zip = ZipFile.OpenRead(pst)
            Assert.NotEmpty(zip.Entries)
        End Using
    End Sub

    <Fact>
    Public Sub Helper_UnknownMailbox_PrintsTheErrorAndFails()
        Dim output As String = Nothing
        ' The exit code keeps only its low byte, so -1 from the helper is read as 255.
        Assert.Equal(-1 And &HFF, RunHelper("MAIL01,nobody," & NewFolder() & "\nobody.pst", output))
        Dim lines = output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' The first line names the unknown mailbox, and the second must parse as an integer.
        Assert.Contains("nobody", lines(0))
        Assert.True(Integer.TryParse(lines(1), Nothing))
    End Sub

    <Fact>
    Public Sub Helper_FewerThanThreeValues_FailsSilently()
        Dim output As String = Nothing
        ' Fewer than three comma-separated values: the helper exits with -1 and prints nothing.
        Assert.Equal(-1 And &HFF, RunHelper("a,b", output))
        Assert.Equal("", output)
    End Sub
End Class
