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
        MakeDialog(Me, btnOK)
    End Sub

    ''' <summary>Makes form a fixed dialog that sizes itself to its content, opens centred on its owner and takes Enter as btnOK.</summary>
    Friend Shared Sub MakeDialog(ByVal form As Form, ByVal btnOK As Button)
        form.AcceptButton = btnOK
        form.AutoSize = True
        form.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        form.MaximizeBox = False
        form.MinimizeBox = False
        form.ShowInTaskbar = False
        form.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

End Class
