''' <summary>
''' Thread class for creating a ZIP archive
''' </summary>
Public Class csZipThread
    Private mstrDestFile As String
    Private mstrSourceDir As String
    Private mstrFileFilter As String

    Sub New(ByVal strDestFile As String, ByVal strSourceDir As String, ByVal strFileFilter As String)
        Me.mstrDestFile = strDestFile
        Me.mstrSourceDir = strSourceDir
        Me.mstrFileFilter = strFileFilter
    End Sub

    Public Sub run()
        Dim fz As New ICSharpCode.SharpZipLib.Zip.FastZip
        ' With recurse set to False, FastZip zips only the files directly in the source directory
        ' that match the filter into the destination file.
        fz.CreateZip(Me.mstrDestFile, Me.mstrSourceDir, False, Me.mstrFileFilter, "")
    End Sub
End Class
