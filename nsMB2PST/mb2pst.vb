' Copies an Exchange mailbox into a PST file through a Redemption session: it logs on, attaches
' the PST as an extra store and copies the mailbox's top-level folders into it. The result is 0 on
' success; on failure it is -1, and the exception and error number stay in the public fields for
' the caller to read.
Imports Redemption

Public Class mb2pst
    Implements IDisposable

    Public _ex As Exception
    Public errnr As Integer
    Public Function CopyToPST(ByVal strExchangeServer As String, ByVal strMailbox As String, ByVal strPSTPath As String) As Integer
        _ex = Nothing
        errnr = 0
        Dim objSession As Redemption.RDOSession = Nothing
        Dim objBackupStore As RDOStore = Nothing
        Try
            objSession = New RDOSession()
            objSession.LogonExchangeMailbox(strMailbox, strExchangeServer)

            Dim objStores As RDOStores = objSession.Stores
            Dim objDefaultStore As RDOStore = objStores.DefaultStore
            Dim objRoot As RDOFolder = objDefaultStore.IPMRootFolder

            ' The PST store's display name is the mailbox name followed by " (ArchiveUsers)".
            objBackupStore = objStores.AddPSTStore(strPSTPath, 1, strMailbox & " (ArchiveUsers)")

            ' Only the direct subfolders of the IPM root are copied, each with its contents, and
            ' the PST is saved after every folder.
            For Each RootItem As RDOFolder In objRoot.Folders
                RootItem.CopyTo(objBackupStore.IPMRootFolder)
                RootItem = Nothing
                objBackupStore.Save()
            Next

            Try
                objStores = Nothing
                objDefaultStore = Nothing

                objBackupStore.Remove()
                objBackupStore = Nothing

                objSession.Logoff()
                objSession = Nothing
                objRoot = Nothing
            Catch ex2 As Exception

            End Try

            GC.Collect()

            Return 0
        Catch ex As Exception
            ' Err.Number is set from the caught exception.
            errnr = Err.Number
            _ex = ex
            ' A failed copy still takes the store out of the session and logs off.
            Try
                If objBackupStore IsNot Nothing Then objBackupStore.Remove()
                objSession.Logoff()
            Catch ex2 As Exception

            End Try
            Return -1
        End Try
    End Function

    Public Sub Dispose()
        Finalize()
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub Dispose1() Implements System.IDisposable.Dispose
    End Sub
End Class
