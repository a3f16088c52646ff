Module mdlMain

    Public Function Main() As Integer
        Try
            ' Expects "server,mailbox,path". With fewer than three parts the indexing throws, and
            ' the program returns -1 without printing anything.
            ' Quotes around the argument are taken off first. The path is the rest after the second
            ' comma, so it may hold commas itself.
            Dim arguments() As String = Command.Replace("""", "").Split(New Char() {","c}, 3)
            Dim strExchangeserver As String = arguments(0)
            Dim strMailbox As String = arguments(1)
            Dim strTarget As String = arguments(2)

            Using o As mb2pst = New mb2pst
                Main = o.CopyToPST(strExchangeserver, strMailbox, strTarget)
                ' The message and error number print only when CopyToPST failed.
                If IsNothing(o._ex) = False Then
                    Console.WriteLine(o._ex.Message)
                    Console.WriteLine(o.errnr.ToString())
                End If
                o.Dispose()
            End Using
        Catch ex As Exception
            Main = -1
            Exit Function
        End Try

        GC.Collect()
    End Function

End Module
