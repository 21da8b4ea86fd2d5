''' <summary>
''' The Help > About box: the product name and version the host set with SetProductNameAndVersion,
''' and the product description.
''' </summary>
Friend Class AboutBoxForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Dim panel As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(10)}
        Dim btnOK As New Button With {.Text = Translator.AboutBoxFormOKButton}
        AddHandler btnOK.Click, Sub() Me.Close()
        panel.Controls.Add(New PictureBox With {.Image = My.Resources.Resources.logoMivolor, .SizeMode = PictureBoxSizeMode.AutoSize})
        panel.Controls.Add(New Label With {.Text = MachineSettings.ProductName, .AutoSize = True, .Font = New Font(Me.Font, FontStyle.Bold)})
        panel.Controls.Add(New Label With {.Text = MachineSettings.ProductVersion, .AutoSize = True})
        panel.Controls.Add(New Label With {.Text = String.Format(Translator.AboutBoxFormDescription, vbCrLf), .AutoSize = True, .MaximumSize = New Size(400, 0)})
        panel.Controls.Add(btnOK)
        Me.Controls.Add(panel)
        Me.Text = String.Format(Translator.AboutBoxFormTitle, MachineSettings.ProductName)
        Me.AcceptButton = btnOK
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

End Class
