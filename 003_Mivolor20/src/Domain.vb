''' <summary>
''' The Windows domain the machine is joined to, for the domain-bound licence hashes.
''' </summary>
Friend Class Domain

    Public Shared Function IsInDomain() As Boolean
        Try
            Return GetDN() <> String.Empty
        Catch
            ' A machine in no domain (or a platform without Active Directory) has no domain to give.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The domain's distinguished name: corp.example.com gives DC=corp,DC=example,DC=com.
    ''' </summary>
    Public Shared Function GetDN() As String
        Return "DC=" & System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain().Name.Replace(".", ",DC=")
    End Function

End Class
