Imports System.Net.NetworkInformation

''' <summary>
''' The Windows domain the machine belongs to, for the domain-bound licence hashes.
''' </summary>
Friend Class Domain

    Public Shared Function IsInDomain() As Boolean
        Return IPGlobalProperties.GetIPGlobalProperties().DomainName <> String.Empty
    End Function

    ''' <summary>
    ''' The domain's distinguished name: corp.example.com gives DC=corp,DC=example,DC=com.
    ''' </summary>
    Public Shared Function GetDN() As String
        Return "DC=" & IPGlobalProperties.GetIPGlobalProperties().DomainName.Replace(".", ",DC=")
    End Function

End Class
