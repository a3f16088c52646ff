Imports System.Runtime.InteropServices
Imports System.Security.Principal

''' <summary>
''' Runs file access under another Windows account: BeginImpersonation logs the account on and
''' impersonates it, EndImpersonation returns to the account running this program.
''' </summary>
Public Class AliasAccount
    Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0

    Private mUserName As String
    Private mDomain As String
    Private mPassword As String
    Private mToken As IntPtr = IntPtr.Zero
    Private mContext As WindowsImpersonationContext

    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Boolean
    Private Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' strUser is given as Domain\User; a name without a domain is a local account.
    ''' </summary>
    Sub New(ByVal strUser As String, ByVal strPassword As String)
        If strUser.Contains("\") Then
            Me.mDomain = strUser.Split("\")(0)
            Me.mUserName = strUser.Split("\")(1)
        Else
            Me.mDomain = "."
            Me.mUserName = strUser
        End If
        Me.mPassword = strPassword
    End Sub

    ''' <summary>
    ''' Throws when the logon fails.
    ''' </summary>
    Public Sub BeginImpersonation()
        If LogonUser(mUserName, mDomain, mPassword, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, mToken) = False Then
            Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
        End If
        mContext = WindowsIdentity.Impersonate(mToken)
    End Sub

    Public Sub EndImpersonation()
        If mContext IsNot Nothing Then
            mContext.Undo()
            mContext = Nothing
        End If
        If mToken <> IntPtr.Zero Then
            CloseHandle(mToken)
            mToken = IntPtr.Zero
        End If
    End Sub
End Class
