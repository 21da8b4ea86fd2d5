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
                Dim ps As String = Registry.CurrentUser.OpenSubKey(PROXY_SETTINGS_PATH).GetValue(PROXY_SETTINGS_KEY_SERVER).ToString()

                ' Only a leading "http=" is removed, in any letter case. For example,
                ' "HTTP=proxy:8080" gives "proxy:8080". Any other text is returned whole.
                If (ps.ToLower().StartsWith("http=")) Then
                    Logger.WriteEntry("ProxyServer from registry: " + ps.Substring(5), "Information")

                    Return ps.Substring(5)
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
            If Registry.CurrentUser.OpenSubKey(PROXY_SETTINGS_PATH) IsNot Nothing Then
                ' CInt of a missing value is 0, so an absent ProxyEnable counts as disabled.
                Dim enabled As Boolean = CInt(Registry.CurrentUser.OpenSubKey(PROXY_SETTINGS_PATH).GetValue(PROXY_SETTINGS_KEY_ENABLED)) <> 0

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

                Return String.Format("{0}:{1}", UserSettings.Settings.ProxyUser, UserSettings.Settings.ProxyPassword)
            Else
                ' Starts a new count, so credentials saved from the dialog are used once before
                ' being cleared.
                tryCounter = 0
            End If

            Dim proxyServer As String = GetProxyServer()
            Dim form As ProxySettings = New ProxySettings(proxyServer)

            Dim ds As DialogResult = form.ShowDialog()

            If ds = DialogResult.OK Then
                Dim proxyUser As String = form.ProxyUser
                Dim proxyPassword As String = form.ProxyPassword

                UserSettings.Settings.ProxyUser = proxyUser
                UserSettings.Settings.ProxyPassword = proxyPassword
                ' Saved so that later calls take the autoLogin path without showing the dialog.
                UserSettings.Settings.SaveGeneralUserSettings()

                ' Returns the plain "user:password" for every scheme. Scheme and realm are not
                ' used.
                Return String.Format("{0}:{1}", proxyUser, proxyPassword)
            Else
                Logger.WriteEntry("GetProxyAuthorization - proxy not configurated cancel by user", "Warning")
            End If
        Catch ex As Exception
            Logger.WriteException(ex)
        End Try

        Return Nothing
    End Function

End Class
