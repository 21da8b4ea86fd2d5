''' <summary>
''' A dialog that shows a proxy host and port parsed from a "host:port" string and collects a user
''' name and password. The caller builds it with the address, shows it, and reads the four
''' properties afterwards; address and port stay as parsed, while user and password are set only
''' when OK is clicked.
''' </summary>
Friend Class ProxySettings
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal proxyServerAddressAndPort As String)
        Me.New()
        ' English text comes from the designer, so labels are swapped only for other languages.
        If Translator.Language <> Language.en Then ChangeLanguage()
        Dim proxyUri As New Uri("http://" & proxyServerAddressAndPort)
        _proxyAddress = proxyUri.Host
        _proxyPort = proxyUri.Port.ToString
        txtAddress.Text = _proxyAddress
        txtPort.Text = _proxyPort
    End Sub

    Public Sub ChangeLanguage()
        Me.Text = Translator.ProxySettingsFormTitle
        lblAddress.Text = Translator.ProxySettingsFormtxtAddress
        lblPassword.Text = Translator.ProxySettingsFormtxtPassword
        lblUser.Text = Translator.ProxySettingsFormtxtUser
        btnOK.Text = Translator.ProxySettingsFormbtnOK
        btnCancel.Text = Translator.ProxySettingsFormbtnCancel
    End Sub

    Private _proxyAddress As String = ""
    Public ReadOnly Property ProxyAddress() As String
        Get
            Return _proxyAddress
        End Get
    End Property

    Private _proxyPort As String = ""
    Public ReadOnly Property ProxyPort() As String
        Get
            Return _proxyPort
        End Get
    End Property

    Private _proxyUser As String = ""
    Public ReadOnly Property ProxyUser() As String
        Get
            Return _proxyUser
        End Get
    End Property

    Private _proxyPassword As String = ""
    Public ReadOnly Property ProxyPassword() As String
        Get
            Return _proxyPassword
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Edits to txtAddress or txtPort are not copied back.
        _proxyUser = txtUser.Text : _proxyPassword = txtPassword.Text 'bind username and password
        Me.DialogResult = Windows.Forms.DialogResult.OK 'set fordialog result
        Me.Close() 'close the settings form when OK is clicked
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close() 'close the settings form when Cancel is clicked
    End Sub

End Class
