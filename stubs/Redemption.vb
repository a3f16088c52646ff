' Stand-in for the Redemption library (MAPI access to Exchange mailboxes), which needs Windows and an
' Exchange server. Mailboxes are folders under the folder that the environment variable
' EXCHANGE_STORE names: <store>\<server>\<mailbox>\. Each subfolder is a mail folder and each file in
' it a message whose size is the file's length. A PST store is written as a zip archive of its folders.
Imports System.IO
Imports System.IO.Compression

Namespace Redemption

    Public Class RDOSession
        Private mStores As New RDOStores

        Public ReadOnly Property Stores() As RDOStores
            Get
                Return mStores
            End Get
        End Property

        ''' <summary>
        ''' Opens the mailbox folder as the default store; throws when the server or the mailbox has no folder.
        ''' </summary>
        Public Sub LogonExchangeMailbox(ByVal strMailbox As String, ByVal strServer As String)
            Dim strServerPath As String = Path.Combine(Environment.GetEnvironmentVariable("EXCHANGE_STORE"), strServer)
            If strServer = "" OrElse Not Directory.Exists(strServerPath) Then
                Throw New DirectoryNotFoundException("Exchange server '" & strServer & "' can not be reached")
            End If
            Dim strMailboxPath As String = Path.Combine(strServerPath, strMailbox)
            If strMailbox = "" OrElse Not Directory.Exists(strMailboxPath) Then
                Throw New DirectoryNotFoundException("Mailbox '" & strMailbox & "' not found on server '" & strServer & "'")
            End If
            mStores.DefaultStore = New RDOStore(New RDOFolder(strMailboxPath), Nothing)
        End Sub

        Public Sub Logoff()
            mStores.DefaultStore = Nothing
        End Sub
    End Class

    Public Class RDOStores
        Public Property DefaultStore As RDOStore

        ''' <summary>
        ''' Creates the PST file at once and returns its store; folders copied into it are held in a
        ''' temporary folder until Save writes them to the file.
        ''' </summary>
        Public Function AddPSTStore(ByVal strPath As String, ByVal intFormat As Integer, ByVal strDisplayName As String) As RDOStore
            Dim strContent As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
            Directory.CreateDirectory(strContent)
            AddPSTStore = New RDOStore(New RDOFolder(strContent), strPath)
            AddPSTStore.Save()
        End Function
    End Class

    Public Class RDOStore
        Private mRootFolder As RDOFolder
        Private mPSTPath As String

        Sub New(ByVal rootFolder As RDOFolder, ByVal strPSTPath As String)
            Me.mRootFolder = rootFolder
            Me.mPSTPath = strPSTPath
        End Sub

        Public ReadOnly Property IPMRootFolder() As RDOFolder
            Get
                Return mRootFolder
            End Get
        End Property

        ''' <summary>
        ''' Writes every folder and message of the store to the PST file. The file is rewritten in
        ''' place, so it exists throughout.
        ''' </summary>
        Public Sub Save()
            Dim strRoot As String = mRootFolder.FolderPath
            Using archive As New ZipArchive(New FileStream(mPSTPath, FileMode.Create), ZipArchiveMode.Create)
                For Each strEntry As String In Directory.GetFileSystemEntries(strRoot, "*", SearchOption.AllDirectories)
                    Dim strName As String = strEntry.Substring(strRoot.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                    If Directory.Exists(strEntry) Then
                        archive.CreateEntry(strName & "/")
                    Else
                        archive.CreateEntryFromFile(strEntry, strName)
                    End If
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Takes a PST store out of the session: its temporary content goes, the file stays.
        ''' </summary>
        Public Sub Remove()
            If mPSTPath IsNot Nothing Then Directory.Delete(mRootFolder.FolderPath, True)
        End Sub
    End Class

    Public Class RDOFolder
        Private Const PR_MESSAGE_SIZE As Integer = &HE080003
        Private mPath As String

        Sub New(ByVal strPath As String)
            Me.mPath = strPath
        End Sub

        Friend ReadOnly Property FolderPath() As String
            Get
                Return mPath
            End Get
        End Property

        Public ReadOnly Property Folders() As List(Of RDOFolder)
            Get
                Dim subFolders As New List(Of RDOFolder)
                For Each strDir As String In Directory.GetDirectories(mPath)
                    subFolders.Add(New RDOFolder(strDir))
                Next
                Return subFolders
            End Get
        End Property

        ''' <summary>
        ''' PR_MESSAGE_SIZE is the size of the folder's own messages, subfolders not included; other
        ''' properties are not kept by this store.
        ''' </summary>
        Public ReadOnly Property Fields(ByVal intPropTag As Integer) As Object
            Get
                If intPropTag <> PR_MESSAGE_SIZE Then Return Nothing
                Dim lngSize As Long = 0
                For Each strFile As String In Directory.GetFiles(mPath)
                    lngSize += New FileInfo(strFile).Length
                Next
                Return lngSize
            End Get
        End Property

        ''' <summary>
        ''' Copies this folder with its messages and subfolders under the given folder.
        ''' </summary>
        Public Sub CopyTo(ByVal destFolder As RDOFolder)
            Dim strTarget As String = Path.Combine(destFolder.FolderPath, Path.GetFileName(mPath))
            Directory.CreateDirectory(strTarget)
            For Each strFile As String In Directory.GetFiles(mPath)
                File.Copy(strFile, Path.Combine(strTarget, Path.GetFileName(strFile)), True)
            Next
            For Each subFolder As RDOFolder In Folders
                subFolder.CopyTo(New RDOFolder(strTarget))
            Next
        End Sub
    End Class

End Namespace
