' Stand-in for the Windows object picker dialog: a plain dialog asks for account names, each is
' looked up by sAMAccountName in the directory of the machine's domain, and the entries found are
' returned with their LDAP paths.
Imports System.DirectoryServices

Namespace nsADPicker

    Public Class ADObject
        Public Property UPN As String
    End Class

    Public Class ObjectPickerWrapper

        ''' <summary>
        ''' Returns one ADObject per account found, or Nothing when the dialog is cancelled or left empty.
        ''' </summary>
        Public Function ShowObjectPicker(ByVal hwndParent As Integer, ByVal intFlags As Integer) As ADObject()
            Dim strNames As String = InputBox("Account names (separate several with ;):", "Select Users")
            If strNames.Trim() = "" Then Return Nothing

            Dim domain As New DirectoryEntry("LDAP://" & New ActiveDs.ADSystemInfoClass().DomainDNSName)
            Dim picked As New List(Of ADObject)
            For Each strName As String In strNames.Split(";"c)
                If strName.Trim() <> "" Then
                    Dim result As SearchResult = New DirectorySearcher(domain, "(sAMAccountName=" & strName.Trim() & ")").FindOne()
                    If result IsNot Nothing Then picked.Add(New ADObject With {.UPN = result.Path})
                End If
            Next
            Return picked.ToArray()
        End Function
    End Class

End Namespace
