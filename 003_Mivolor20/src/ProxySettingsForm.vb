''' <summary>
''' Edits the proxy of the settings dialog: no proxy, or a private proxy server with its user and
''' password. The values are read back after OK.
''' </summary>
Friend Class ProxySettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both radio buttons are set from one flag in the constructor, so exactly one starts checked.
    ''' The ProxyNone property reads only this button.
    ''' </summary>
    Private rdoProxyNone As New RadioButton With {.Text = Translator.ProxySettingsFormrdoProxyNone, .AutoSize = True}
    Private rdoProxyPrivate As New RadioButton With {.Text = Translator.ProxySettingsFormrdoProxyPrivate, .AutoSize = True}
    ''' <summary>
    ''' The address, user and password boxes stay editable whichever radio button is checked. Their
    ''' text is returned as typed, even when ProxyNone is True.
    ''' </summary>
    Private txtAddress As New TextBox With {.Width = 220}
    Private txtUser As New TextBox With {.Width = 220}
    ''' <summary>
    ''' UseSystemPasswordChar only masks what is shown on screen. ProxyPassword still returns the
    ''' plain text.
    ''' </summary>
    Private txtPassword As New TextBox With {.Width = 220, .UseSystemPasswordChar = True}

    ''' <summary>
    ''' Builds a two-column grid. The radio buttons span both columns on rows 0 and 1, the label and
    ''' text box pairs fill rows 2 to 4, and OK and Cancel sit on row 5. Both buttons carry a
    ''' DialogResult, so pressing either closes a modal dialog with that result. The caller should
    ''' check the result before it reads the properties.
    ''' </summary>
    Public Sub New(ByVal proxyNone As Boolean, ByVal proxyAddress As String, ByVal proxyUser As String, ByVal proxyPassword As String)
        Dim grid As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}
        Dim btnOK As New Button With {.Text = Translator.ProxySettingsFormbtnOK, .DialogResult = System.Windows.Forms.DialogResult.OK}
        Dim btnCancel As New Button With {.Text = Translator.ProxySettingsFormbtnCancel, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        grid.Controls.Add(rdoProxyNone, 0, 0)
        grid.SetColumnSpan(rdoProxyNone, 2)
        grid.Controls.Add(rdoProxyPrivate, 0, 1)
        grid.SetColumnSpan(rdoProxyPrivate, 2)
        grid.Controls.Add(New Label With {.Text = Translator.ProxySettingsFormtxtAddress, .AutoSize = True}, 0, 2)
        grid.Controls.Add(txtAddress, 1, 2)
        grid.Controls.Add(New Label With {.Text = Translator.ProxySettingsFormtxtUser, .AutoSize = True}, 0, 3)
        grid.Controls.Add(txtUser, 1, 3)
        grid.Controls.Add(New Label With {.Text = Translator.ProxySettingsFormtxtPassword, .AutoSize = True}, 0, 4)
        grid.Controls.Add(txtPassword, 1, 4)
        grid.Controls.Add(btnOK, 0, 5)
        grid.Controls.Add(btnCancel, 1, 5)
        Me.Controls.Add(grid)

        ' The values are filled in after the controls are placed. A Nothing string passed for a
        ' text box leaves that box empty.
        rdoProxyNone.Checked = proxyNone
        rdoProxyPrivate.Checked = Not proxyNone
        txtAddress.Text = proxyAddress
        txtUser.Text = proxyUser
        txtPassword.Text = proxyPassword

        Me.Text = Translator.ProxySettingsFormTitle
        ' Escape presses Cancel. The OK button is handed to the shared AboutBoxForm.MakeDialog
        ' helper together with the form.
        Me.CancelButton = btnCancel
        AboutBoxForm.MakeDialog(Me, btnOK)
    End Sub

    ''' <summary>
    ''' Meant to be read after the dialog closes. It is True only when the no-proxy button is
    ''' checked.
    ''' </summary>
    Public ReadOnly Property ProxyNone() As Boolean
        Get
            Return rdoProxyNone.Checked
        End Get
    End Property

    Public ReadOnly Property ProxyAddress() As String
        Get
            Return txtAddress.Text
        End Get
    End Property

    Public ReadOnly Property ProxyUser() As String
        Get
            Return txtUser.Text
        End Get
    End Property

    Public ReadOnly Property ProxyPassword() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

End Class
