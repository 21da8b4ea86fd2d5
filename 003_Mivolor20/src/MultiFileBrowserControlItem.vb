''' <summary>
''' A single row of the multi-path list, with a text box holding the path and buttons to browse and
''' delete. The path lives only in the text box, so SelectedPath reads and writes it directly, and
''' setting it to a new text raises SelectedPathChanged through TextChanged. Browsing opens a file
''' or folder dialog according to SelectionMode, and any other mode does nothing. On OK it writes
''' the result and raises SelectedPathChanged explicitly, on top of the TextChanged raise. Delete
''' only raises DeleteFile, leaving removal and disposal to the owner. ShowError marks the text box
''' through the error provider.
''' </summary>
Public Class MultiFileBrowserControlItem

    Public Event SelectedPathChanged As EventHandler
    Public Event DeleteFile As EventHandler

    Public Property SelectionMode As SelectionMode


    Public Property SelectedPath As String
        Get
            Return txtSelectedPath.Text
        End Get
        Set(ByVal value As String)
            txtSelectedPath.Text = value
        End Set
    End Property

#Region " Constructor "

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.btnDelete.Image = My.Resources.Resources.DeleteIcon
    End Sub
#End Region

    Public Sub ShowError(ByVal [error] As String)
        Me.epInputError.SetError(Me.txtSelectedPath, [error])
    End Sub

    Protected Sub SelectFile()
        Select Case Me.SelectionMode
            Case SelectionMode.File
                Using dialog As New OpenFileDialog()
                    If (dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                        Me.txtSelectedPath.Text = dialog.FileName
                        Me.OnSelectedPathChanged()
                    End If
                End Using
            Case SelectionMode.Folder
                Using dialog As New FolderBrowserDialog()
                    If (dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
                        Me.txtSelectedPath.Text = dialog.SelectedPath
                        Me.OnSelectedPathChanged()
                    End If
                End Using
        End Select
    End Sub

    Protected Sub OnSelectedPathChanged()
        RaiseEvent SelectedPathChanged(Me, EventArgs.Empty)
    End Sub

    Protected Sub OnDeleteFile()
        RaiseEvent DeleteFile(Me, EventArgs.Empty)
    End Sub

#Region "Event Handlers"

    Private Sub txtSelectedPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSelectedPath.TextChanged
        Me.OnSelectedPathChanged()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Me.SelectFile()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Me.OnDeleteFile()
    End Sub

#End Region

End Class
