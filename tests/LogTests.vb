Imports ArchiveUser

Public Class LogTests
    <Fact>
    Public Sub Log_IsDatedKeptForTheDayAndForwarded()
        Dim folder = NewFolder()
        Dim first As New csLog
        first.Initialize(folder & "\Export.log", Nothing, Nothing)
        ' The file name is prefixed with the year, month and day, unpadded and joined by "_".
        Assert.Equal(folder & "\" & Now.Year & "_" & Now.Month & "_" & Now.Day & "_Export.log", first.ConfigFileName)
        first.Log("t1", "first run", "")

        Dim again As New csLog
        ' A second log for the same file on the same day must append to it, keeping "first run".
        again.Initialize(folder & "\Export.log", Nothing, Nothing)
        Dim user As New csLog
        ' Passing again as the third argument forwards each entry of the user log to the export
        ' log.
        user.Initialize(folder & "\jdoe.log", Nothing, again)
        user.Log("t2", "second run", "")

        Dim exportLog = File.ReadAllText(again.ConfigFileName)
        Assert.Contains("first run", exportLog)
        Assert.Contains("second run", exportLog)
        Assert.Contains("second run", File.ReadAllText(user.ConfigFileName))
    End Sub
End Class
