' Gathers and archives data about one user account: it finds the user's home Exchange server in
' Active Directory, measures the mailbox through Redemption RDO sessions, copies the mailbox to a
' PST file with the external nsMB2PST.exe, writes the account's directory attributes to an XML
' file, and zips a folder. resAD is the shared directory lookup behind getExchangeServerBySamAcc
' and _writeUserInfoXML, and _getMailboxSize depends on getExchangeServerBySamAcc to reach the
' right server. _copyMailbox2PST and zip both block their caller in a polling loop that pumps
' messages with DoEvents and shows a growing size in KB plus a spinning character in
' frmStatus.txtCurrentActionDetails.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.DateAndTime
Imports Redemption
Imports System.DirectoryServices
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Threading
Module mdlFunctions

#Region "Var"
    Public msgtitle As String = "Archive Users"
    Private Const PR_PROFILE_UNRESOLVED_NAME As Integer = &H6607001E
    Private Const PR_PROFILE_UNRESOLVED_SERVER As Integer = &H6608001E
    Private Const PR_PST_PATH As Integer = &H6700001E
    Private Const PR_DISPLAY_NAME As Integer = &H3001001E
    ''' <summary>
    ''' Read from each folder's Fields in the size methods; the values are summed as bytes and
    ''' _getMailboxSize converts the total to megabytes.
    ''' </summary>
    Private Const CdoPR_MESSAGE_SIZE As Integer = &HE080003
    ''' <summary>
    ''' Set by _copyMailbox2PST to the id of the helper it started, about two seconds after the
    ''' start; it keeps the last id after the helper exits.
    ''' </summary>
    Public nsMB2PST_PID As Integer = 0

    Public LIC As nsLicense.nsLicense
    Public bLicFilePresent As Boolean = False

#End Region

#Region "Applications Start"
#End Region

#Region "End Applications"
#End Region

#Region "Functions"

    ''' <summary>
    ''' Searches the whole domain subtree for the account, reads msExchHomeServerName and keeps only
    ''' the text after its last "=". If FindOne finds no match it returns Nothing and the next line
    ''' throws, so this and any other failure show a message box and return "".
    ''' </summary>
    Public Function _getExchangeServerBySamAcc(ByVal pstrSAMAccountName As String) As String
        Try
            Dim de As DirectoryEntry
            Dim dsRequired As DirectorySearcher

            Dim oInfo As ActiveDs.ADSystemInfo = CreateObject("ADSystemInfo")
            de = New DirectoryEntry("LDAP://" & oInfo.DomainDNSName)
            dsRequired = New DirectorySearcher(de, "(SAMAccountName=" & pstrSAMAccountName & ")", Nothing, DirectoryServices.SearchScope.Subtree)
            de = dsRequired.FindOne().GetDirectoryEntry
            _getExchangeServerBySamAcc = de.Properties("msExchHomeServerName").Value.ToString
            ' For example "/o=Org/cn=Servers/cn=MAIL01" splits on "=" into parts whose last is
            ' "MAIL01".
            _getExchangeServerBySamAcc = Split(_getExchangeServerBySamAcc, "=")(Split(_getExchangeServerBySamAcc, "=").Length - 1)

        Catch ex As Exception
            MsgBox(ex.Message)
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Gives the same trimmed server name as _getExchangeServerBySamAcc, but finds the user through
    ''' resAD and returns "" silently on any failure; with no declared type it returns Object.
    ''' </summary>
    Public Function getExchangeServerBySamAcc(ByVal strSAMAccountName As String)
        Try
            Dim objUser As DirectoryEntry
            ' resAD is asked for the first match only, filtering on SAMAccountName and returning
            ' its adspath, which becomes the entry's path.
            objUser = New DirectoryEntry(resAD(strSAMAccountName, "adspath", True, "user", ";", "SAMAccountName"))
            Dim x As String() = objUser.Properties("msExchHomeServerName").Value.ToString.Split(New Char() {"="c})
            getExchangeServerBySamAcc = x(x.Length - 1)
        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Adds the length of every file in DirPath and, recursively, in each subfolder. An error
    ''' inside a subfolder is caught by that recursive call, which returns its partial total, so
    ''' sibling folders are still counted.
    ''' </summary>
    Public Function _GetFolderSize(ByVal DirPath As String, Optional ByVal IncludeSubFolders As Boolean = True) As Long
        ' Will return the total file size, in bytes, for all
        ' files in the directory specified by DirPath

        ' Get information about the specified directory
        Dim di As New System.IO.DirectoryInfo(DirPath)
        Dim Size As Long

        Try
            ' Get information on all the UNHIDDEN files in the
            ' specified directory
            Dim Files() As System.IO.FileInfo = di.GetFiles

            ' Loop through each file in the directory...
            Dim Curr As System.IO.FileInfo
            For Each Curr In Files
                ' ...add the size
                Size += Curr.Length
            Next

            ' Should we consider subfolders?
            If IncludeSubFolders Then
                ' Yes, look through each subfolder totalling up the
                ' sizes of those files and adding the subfolder total
                Dim SubDir As System.IO.DirectoryInfo
                For Each SubDir In di.GetDirectories
                    ' do a recursive call and add the returned value
                    ' to the Size variable
                    Size += _GetFolderSize(SubDir.FullName)
                Next
            End If

        Catch ex As Exception
            ' some error occurred - perhaps the user did not have the
            ' authority to drill down into the specified directory, or
            ' a SubDir name might have been too long for the system to
            ' handle.  Regardless, we return the size totalled so far
        End Try

        ' Return the total size of the directory
        Return Size
    End Function
    ''' <summary>
    ''' Logs on to the user's mailbox, adds the root folder's own size and the size of every folder
    ''' tree under it, and divides by 1024 twice, so 5,242,880 bytes return 5. itemcount counts
    ''' folders visited, not messages, and is added to the caller's value rather than reset. Any
    ''' exception returns 0 and skips Logoff.
    ''' </summary>
    Public Function _getMailboxSize(ByVal pstrSAMAccount As String, ByRef itemcount As Integer) As Double 'in MB
        Try
            Dim folderSize As Double = 0
            Dim folder As Redemption.RDOFolder
            Dim olNSE As New RDOSession
            olNSE.LogonExchangeMailbox(pstrSAMAccount, getExchangeServerBySamAcc(pstrSAMAccount))
            Dim olRoot As Redemption.RDOFolder
            olRoot = olNSE.Stores.DefaultStore.IPMRootFolder
            folderSize += olRoot.Fields(CdoPR_MESSAGE_SIZE)
            For Each folder In olRoot.Folders
                itemcount += 1
                folderSize += _getMAPIFolderSize(folder, itemcount)
            Next
            folderSize = folderSize / 1024 / 1024
            olNSE.Logoff()
            Return folderSize 'in MB
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Depth-first: sums every subfolder's tree, then adds this folder's own size. A failure while
    ''' walking subfolders keeps the subtotal so far, and a failure reading this folder's own size
    ''' returns the subtotal without it.
    ''' </summary>
    Public Function _getMAPIFolderSize(ByVal folder As Redemption.RDOFolder, ByRef ItemCount As Integer) As Double
        Dim topFolderSize As Double = 0
        Try
            If folder.Folders.Count > 0 Then
                Dim subfolder As Redemption.RDOFolder
                For Each subfolder In folder.Folders
                    ItemCount += 1
                    topFolderSize = topFolderSize + _getMAPIFolderSize(subfolder, ItemCount)
                    ' Pumps messages once per subfolder so the window stays responsive during long
                    ' walks.
                    My.Application.DoEvents()
                Next
            End If
        Catch ex As Exception
        End Try
        Try
            topFolderSize = topFolderSize + folder.Fields(CdoPR_MESSAGE_SIZE)
        Catch ex As Exception
            Return topFolderSize
        End Try
        Return topFolderSize


    End Function


    ''' <summary>
    ''' Starts nsMB2PST.exe hidden with server, mailbox and PST path, then polls until it exits,
    ''' showing the PST size in the status form. It returns True only when the helper's exit code is
    ''' 0.
    ''' </summary>
    Public Function _copyMailbox2PST(ByVal strExchangeServer As String, ByVal strMailbox As String, ByVal strPSTPath As String, ByRef log As csLog) As Boolean
        Dim iFileSizeNew As Long
        Debug.Print(Application.StartupPath & "\nsMB2PST.exe " & strExchangeServer & "," & strMailbox & "," & strPSTPath)
        iFileSizeNew = 0

        Dim procInfo As New ProcessStartInfo
        procInfo.FileName = IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "nsMB2PST.exe")
        ' The three values are joined with commas and quoted as one argument, so spaces and
        ' backslashes reach the helper unchanged; a comma inside the server or mailbox name still
        ' shifts the values.
        procInfo.Arguments = """" & strExchangeServer & "," & strMailbox & "," & strPSTPath & """"
        procInfo.WindowStyle = ProcessWindowStyle.Hidden
        procInfo.RedirectStandardError = True
        procInfo.RedirectStandardOutput = True
        procInfo.UseShellExecute = False
        procInfo.CreateNoWindow = True
        Dim proc As Process = Process.Start(procInfo)
        ' Four half-second pauses, each followed by message pumping, give the helper about two
        ' seconds before its id is recorded and polling starts.
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        nsMB2PST_PID = proc.Id
        Dim startCheckTimerText As String = ""

        While proc.HasExited = False
            Try
                System.Threading.Thread.Sleep(250)
                ' Until the helper has created the PST file its size counts as 0. If the file cannot
                ' be read otherwise, the method returns False at once. The helper is neither waited
                ' for nor stopped.
                iFileSizeNew = If(FileIO.FileSystem.FileExists(strPSTPath), FileIO.FileSystem.GetFileInfo(strPSTPath).Length, 0)
                ' Bytes become rounded kilobytes, e.g. 1,536,000 bytes show as 1,500 KB.
                iFileSizeNew = CLng(Math.Round(iFileSizeNew / 1024))
                ' Advances the spinner through "-", "\", "|", "/" and back to "-" on each poll, so
                ' the display changes even while the size stays the same.
                Select Case startCheckTimerText
                    Case ""
                        startCheckTimerText = "-"
                    Case "-"
                        startCheckTimerText = "\"
                    Case "\"
                        startCheckTimerText = "|"
                    Case "|"
                        startCheckTimerText = "/"
                    Case "/"
                        startCheckTimerText = "-"
                End Select


                frmStatus.txtCurrentActionDetails.Text = "PST File Status for " & strMailbox & ": [" & String.Format("{0:n}", iFileSizeNew) & " KB] " & startCheckTimerText
                Application.DoEvents()
            Catch ex As Exception
                Return False
            End Try
        End While

        frmStatus.txtCurrentActionDetails.Text = ""
        If (proc.ExitCode = 0) Then
            Return True
        Else
            Return False
        End If

      
    End Function

    ''' <summary>
    ''' For every attribute on the user's directory entry, joins all its values with ";" and drops
    ''' the trailing separator, so values "a" and "b" become "a;b". Each attribute is saved by its
    ''' own _saveXMLNode call under a root element named after the account, so the file is loaded
    ''' and saved once per attribute.
    ''' </summary>
    Public Sub _writeUserInfoXML(ByVal pstrUserSAMAccountName As String, ByVal pstrXMLFilePath As String)

        Dim objUser As DirectoryEntry
        objUser = New DirectoryEntry(resAD(pstrUserSAMAccountName, "adspath", True, "user", ";", "SAMAccountName"))


        For Each p As String In objUser.Properties.PropertyNames
            Dim propertyValueAsString As String = String.Empty
            For Each o As Object In objUser.Properties(p)
                propertyValueAsString &= System.Convert.ToString(o) & ";"
            Next
            propertyValueAsString = propertyValueAsString.Substring(0, propertyValueAsString.Length - 1)
            _saveXMLNode(pstrXMLFilePath, pstrUserSAMAccountName, p, propertyValueAsString)
        Next
    End Sub
    ''' <summary>
    ''' Loads the file, or starts a new document with the root element if loading fails, finds or
    ''' creates the child element named strValueName, sets its text and saves. Both names are used
    ''' as XML element names.
    ''' </summary>
    Public Sub _saveXMLNode(ByVal strXmlFilePath As String, ByVal strRootNodeName As String, ByVal strValueName As String, ByVal strValue As String)
        Dim doc As New System.Xml.XmlDocument
        ' With no resolver, loading resolves no external resources named in the file.
        doc.XmlResolver = Nothing
        Dim rootNode As System.Xml.XmlNode
        Dim valueNode As System.Xml.XmlNode
        'try to open file
        Try
            doc.Load(strXmlFilePath)
        Catch e As Exception
            'ensure correct root node if file is newly created
            rootNode = doc.CreateElement(strRootNodeName)
            doc.AppendChild(rootNode)
        End Try
        'get correct root-node or create if its not present
        Try
            rootNode = doc.SelectSingleNode(strRootNodeName)
            If IsNothing(rootNode) Then
                rootNode = doc.CreateElement(strRootNodeName)
                doc.AppendChild(rootNode)
            End If
        Catch e As Exception

        End Try
        'get node or create, if it does not already exist
        If Not IsNothing(rootNode) Then

            Try
                ' An existing element of this name is reused and its text replaced, so a repeated
                ' call overwrites a value instead of adding a duplicate.
                valueNode = doc.SelectSingleNode(strRootNodeName & "/" & strValueName)
            Catch e As Exception

            End Try
            If IsNothing(valueNode) Then
                valueNode = doc.CreateElement(strValueName)
                rootNode.AppendChild(valueNode)
            End If
            'set node-value
            If Not IsNothing(valueNode) Then
                valueNode.InnerText = strValue
                doc.Save(strXmlFilePath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches the current domain with the filter (&amp;(objectClass=class)(attribute=text)), by
    ''' default anr (ambiguous name resolution), loading only the requested attribute. It returns
    ''' the first value from each match joined by the split character, e.g. "Ann;Bob", or just the
    ''' first match's value when bOnlyGetOne is True. Any failure returns what was gathered so far,
    ''' which is "" when the first result fails.
    ''' </summary>
    Public Function resAD(ByVal strSearch As String, _
    Optional ByVal strRetValue As String = "displayname", _
    Optional ByVal bOnlyGetOne As Boolean = False, _
    Optional ByVal strObjectClass As String = "user", _
    Optional ByVal strRetValSplitChar As String = ";", _
    Optional ByVal strSearchprofile As String = "anr") As String

        Dim strRetVal As String = ""

        ' The domain to search is the one the running machine reports through ADSystemInfo.
        Dim oInfo As ActiveDs.ADSystemInfo = New ActiveDs.ADSystemInfoClass()
        Dim srchRoot As New DirectoryEntry("LDAP://" & _
        oInfo.DomainDNSName)
        Dim srch As New DirectorySearcher(srchRoot, _
        "(&(objectClass=" & strObjectClass & ")(" & strSearchprofile & "=" & strSearch & "))")

        srch.PropertiesToLoad.Clear()

        srch.PropertiesToLoad.Add(strRetValue)
        Dim myres As DirectoryServices.SearchResult

        Try
            ' Find objects that match the search criteria.
            'return all results
            If Not bOnlyGetOne = True Then
                For Each myres In srch.FindAll()
                    If strRetVal = "" Then
                        strRetVal = (myres.Properties.Item(strRetValue).Item(0).ToString)
                    Else
                        strRetVal = strRetVal & strRetValSplitChar & (myres.Properties.Item(strRetValue).Item(0).ToString)
                    End If
                Next
            Else
                myres = srch.FindOne()
                strRetVal = (myres.Properties.Item(strRetValue).Item(0).ToString)
            End If

        Catch ex As Exception
        End Try
        Return strRetVal

    End Function
#Region "ZIP"
    ' Compress the files in the nominated folder, and create the zip file
    ' in the nominated target directory.

    Public Function zip(ByVal strSourceDir As String, ByVal strDestFile As String, ByVal strFileFilter As String) As Boolean
        ' Runs csZipThread.run on a new thread and polls the destination file's size every 250 ms.
        ' Any failure while reading that size, including the file not existing yet, aborts the
        ' worker and returns False. True is returned whenever the worker ends by itself, since
        ' nothing here checks what it produced.
        Try
            Dim zipThread As Threading.Thread
            Dim MY_ZIP As csZipThread
            Dim iFileSizeNew As Long
            Dim startCheckTimerText As String = ""
            iFileSizeNew = 0
            MY_ZIP = New csZipThread(strDestFile, strSourceDir, strFileFilter)
            zipThread = New Thread(AddressOf MY_ZIP.run)
            zipThread.Start()
            ' Gives the worker half a second to create the destination file before its size is
            ' read for the first time.
            System.Threading.Thread.Sleep(500)
            While zipThread.IsAlive = True
                Try
                    System.Threading.Thread.Sleep(250)
                    iFileSizeNew = FileIO.FileSystem.GetFileInfo(strDestFile).Length
                    iFileSizeNew = CLng(Math.Round(iFileSizeNew / 1024))
                    Select Case startCheckTimerText
                        Case ""
                            startCheckTimerText = "-"
                        Case "-"
                            startCheckTimerText = "\"
                        Case "\"
                            startCheckTimerText = "|"
                        Case "|"
                            startCheckTimerText = "/"
                        Case "/"

                            startCheckTimerText = "-"
                    End Select
                    frmStatus.txtCurrentActionDetails.Text = "Destination ZIP File Size: " & String.Format("{0:n}", iFileSizeNew) & " KB " & startCheckTimerText
                    Application.DoEvents()
                Catch ex As Exception
                    Try
                        ' Abort may throw, for example if the thread has already ended, so its
                        ' failure is ignored and False is still returned.
                        zipThread.Abort()
                    Catch ex1 As Exception

                    End Try
                    Return False
                End Try
            End While
            GC.Collect()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#End Region
End Module
