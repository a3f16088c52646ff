' Stand-in for the maker's licence library. No licence can be verified here, so it always refuses:
' ProductName starts with "Error" whatever the file holds, and no other value is set.
Namespace nsLicense

    Public Class nsLicense
        Public ReadOnly Property ProductName As String
        Public ReadOnly Property Versionnnumber As String
        Public ReadOnly Property SupportEndDate As Date
        Public ReadOnly Property CompanyName As String
        Public ReadOnly Property CompanyAddress As String
        Public ReadOnly Property IsLimitedNumber As Boolean
        Public ReadOnly Property LimitNumber As Integer
        Public ReadOnly Property IsTrial As Boolean

        Public Sub New(ByVal strLicenseFile As String)
            ProductName = "Error: no licence can be verified (" & strLicenseFile & ")"
        End Sub
    End Class

End Namespace
