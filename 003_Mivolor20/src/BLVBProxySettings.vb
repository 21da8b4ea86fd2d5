Imports Microsoft.Win32
Imports BSDKW

''' <summary>
''' Reads the proxy from the current user's Internet Settings and gets proxy credentials from saved
''' user settings or from a dialog.
''' </summary>
Public Class BLVBProxySettings
    Inherits BProxySettings

    Public Const PROXY_SETTINGS_PATH As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings"
    Public Const PROXY_SETTINGS_KEY_ENABLED As String = "ProxyEnable"
    Public Const PROXY_SETTINGS_KEY_SERVER As String = "ProxyServer"

    Private tryCounter As Integer = 0

    Public Sub New()
    End Sub


    Public Overrides Function GetProxyServer() As String
        Try
            If IsProxyEnabled() Then
                ' A missing ProxyServer value throws here; the catch logs it and the method
                ' returns Nothing.
                Dim ps As String
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(PROXY_SETTINGS_PATH)
                    ps = key.GetValue(PROXY_SETTINGS_KEY_SERVER).ToString()
                End Using

                ' Per-protocol entries are separated by ';'. The "http=" entry is used without its
                ' prefix, in any letter case. For example, "ftp=f:21;HTTP=proxy:8080" gives
                ' "proxy:8080". Text without such an entry is returned whole.
                Dim http As String = ps.Split(";"c).FirstOrDefault(Function(entry) entry.ToLower().StartsWith("http="))
                If (http IsNot Nothing) Then
                    Logger.WriteEntry("ProxyServer from registry: " + http.Substring(5), "Information")

                    Return http.Substring(5)
                Else
                    Logger.WriteEntry("ProxyServer from registry: " + ps, "Information")

                    Return ps
                End If
            Else
                Logger.WriteEntry("Could not open HKCU->Internet Settings registry to autodetect proxy settings, IsProxyEnable: false", "Warning")
            End If
        Catch ex As Exception
            Logger.WriteException(ex)
        End Try

        Return Nothing
    End Function

    Public Function IsProxyEnabled() As Boolean
        Try
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(PROXY_SETTINGS_PATH)
            If key IsNot Nothing Then
                ' CInt of a missing value is 0, so an absent ProxyEnable counts as disabled.
                Dim enabled As Boolean = CInt(key.GetValue(PROXY_SETTINGS_KEY_ENABLED)) <> 0
                key.Close()

                If (enabled) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Logger.WriteEntry("Could not open HKCU->Internet Settings registry to autodetect proxy settings", "Warning")

                Return False
            End If
        Catch ex As Exception
            Logger.WriteException(ex)
        End Try

        Return False
    End Function

    'Authorization for proxy server in following format:
    'digest  ‘username:password’
    'basic   ‘base64_encoded(username:password)’
    Public Overrides Function GetProxyAuthorization(ByVal scheme As BSDKW.BProxySettings.BLAuthenticationScheme, ByVal realm As String) As String
        Try
            'in case of error in try we reset user and password to nothing to ask again for user/password
            If tryCounter > 0 Then
                UserSettings.Settings.ProxyUser = String.Empty
                UserSettings.Settings.ProxyPassword = String.Empty
            End If
            Dim autoLogin As Boolean = Not String.IsNullOrEmpty(UserSettings.Settings.ProxyUser)

            'if user and password are set in user settings we use them ,
            'the the proxy settings form will not be shown until the next try whicht 2 or more. 
            If autoLogin Then
                tryCounter += 1

                Return Authorization(scheme, UserSettings.Settings.ProxyUser, UserSettings.Settings.ProxyPassword)
            Else
                ' Starts a new count, so credentials saved from the dialog are used once before
                ' being cleared.
                tryCounter = 0
            End If

            Dim proxyServer As String = GetProxyServer()
            Dim form As ProxySettings = New ProxySettings(proxyServer)

            Dim result As DialogResult = form.ShowDialog()

            If result = DialogResult.OK Then
                Dim proxyUser As String = form.ProxyUser
                Dim proxyPassword As String = form.ProxyPassword

                UserSettings.Settings.ProxyUser = proxyUser
                UserSettings.Settings.ProxyPassword = proxyPassword
                ' Saved so that later calls take the autoLogin path without showing the dialog.
                UserSettings.Settings.SaveGeneralUserSettings()

                ' The realm is not used.
                Return Authorization(scheme, proxyUser, proxyPassword)
            Else
                Logger.WriteEntry("GetProxyAuthorization - proxy not configurated cancel by user", "Warning")
            End If
        Catch ex As Exception
            Logger.WriteException(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' "user:password", base64-encoded for the basic scheme, as the format above says.
    ''' </summary>
    Private Shared Function Authorization(ByVal scheme As BSDKW.BProxySettings.BLAuthenticationScheme, ByVal user As String, ByVal password As String) As String
        Dim credentials As String = String.Format("{0}:{1}", user, password)
        If scheme = BSDKW.BProxySettings.BLAuthenticationScheme.Basic Then Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(credentials))
        Return credentials
    End Function

End Class
