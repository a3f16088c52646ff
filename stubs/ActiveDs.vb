' Stand-in for the ADSystemInfo COM object (ActiveDs), which tells the domain of the machine. Its
' DomainDNSName comes from USERDNSDOMAIN, the variable Windows sets to the user's DNS domain.
Imports System.Runtime.InteropServices

Namespace ActiveDs

    Public Interface ADSystemInfo
        ReadOnly Property DomainDNSName() As String
    End Interface

    <ProgId("ADSystemInfo")>
    Public Class ADSystemInfoClass
        Implements ADSystemInfo

        Public ReadOnly Property DomainDNSName() As String Implements ADSystemInfo.DomainDNSName
            Get
                Return Environment.GetEnvironmentVariable("USERDNSDOMAIN")
            End Get
        End Property
    End Class

End Namespace
