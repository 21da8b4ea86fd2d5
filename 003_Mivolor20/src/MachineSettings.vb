''' <summary>
''' Reads and writes string values under one fixed key in the local-machine registry hive.
''' ReadSetting returns an empty string when the key or value is missing or any exception occurs.
''' SaveSetting creates the key when it cannot be opened for writing, and any failure, such as
''' lacking rights to write the hive, is swallowed without notice.
''' </summary>
Friend Class MachineSettings
    Public Shared ProductName As String = "FentafenMIVOLOR"
    Public Shared ProductVersion As String = "Version 2.0"

    Public Shared Function ReadSetting(ByVal keyname As String) As String
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Fentafen\Mivolor 2.0", False)
            If regKey IsNot Nothing Then
                Dim val As String = regKey.GetValue(keyname, String.Empty).ToString()
                regKey.Close()
                Return val
            End If
        Catch
        End Try
        Return String.Empty
    End Function

    Public Shared Sub SaveSetting(ByVal keyname As String, ByVal val As String)
        Try
            Dim regKey As Microsoft.Win32.RegistryKey

            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Fentafen\Mivolor 2.0", True)
            If regKey Is Nothing Then
                regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Fentafen\Mivolor 2.0")
            End If

            regKey.SetValue(keyname, val)
            regKey.Close()
        Catch
        End Try

    End Sub
End Class
