''' <summary>
''' Hosts a list of path-picker items in a table panel and exposes their paths, in control order, as
''' SelectedPaths. AddNewItem, also used by the add button with an empty path, gives each item the
''' current SelectionMode and wires its path-change and delete events back here. Adding, editing and
''' deleting items raise PathsChanged, but RemoveAllItems removes and disposes items without raising
''' it. SelectionMode is copied at creation, so changing it later leaves existing items as they
''' were. ShowError counts only item controls, matching SelectedPaths order, so an error for the nth
''' path lands on the nth item. The delete handler finds the sender's position, removes it and
''' disposes it.
''' </summary>
Public Class MultiFileBrowserControl

    Public Event PathsChanged As EventHandler

    Public Property SelectionMode As SelectionMode

    Public Property Title As String
        Get
            Return Me.lblTitle.Text
        End Get
        Set(ByVal value As String)
            Me.lblTitle.Text = value
        End Set
    End Property

    Public ReadOnly Property SelectedPaths As List(Of String)
        Get
            Dim paths As List(Of String) = New List(Of String)
            For Each ctrl As Object In Me.tblControl.Controls
                If TypeOf ctrl Is MultiFileBrowserControlItem Then
                    paths.Add(CType(ctrl, MultiFileBrowserControlItem).SelectedPath)
                End If
            Next
            Return paths
        End Get
    End Property

#Region " Constructor "

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ChangeLanguage()
    End Sub
#End Region

    Public Sub ChangeLanguage()
        Me.btnAddNew.Image = My.Resources.Resources.AddIcon
        Me.btnAddNew.Text = Translator.OptionFormAddNew
    End Sub

    Public Sub AddNewItem(ByVal path As String)
        Dim newControl As New MultiFileBrowserControlItem()
        newControl.SelectionMode = SelectionMode
        newControl.SelectedPath = path
        newControl.Dock = DockStyle.Top

        AddHandler newControl.SelectedPathChanged, AddressOf fileControl_SelectedPathChanged
        AddHandler newControl.DeleteFile, AddressOf fileControl_DeleteFile

        Me.SuspendLayout()
        Me.tblControl.Controls.Add(newControl)
        Me.ResumeLayout()

        Me.PerformLayout()
        OnPathsChanged()
    End Sub

    Public Sub RemoveAllItems()
        For i As Integer = Me.tblControl.Controls.Count - 1 To 0 Step -1
            If TypeOf tblControl.Controls(i) Is MultiFileBrowserControlItem Then
                Dim item As Control = Me.tblControl.Controls(i)
                Me.tblControl.Controls.RemoveAt(i)
                item.Dispose()
            End If
        Next
    End Sub

    Public Sub ShowError(ByVal index As Integer, ByVal [error] As String)
        Dim i As Integer = 0
        For Each ctrl As Object In Me.tblControl.Controls
            If (TypeOf ctrl Is MultiFileBrowserControlItem) Then
                If (i = index) Then
                    CType(ctrl, MultiFileBrowserControlItem).ShowError([error])
                End If
                i = i + 1
            End If
        Next
    End Sub

    Protected Sub OnPathsChanged()
        RaiseEvent PathsChanged(Me, EventArgs.Empty)
    End Sub

#Region "Event Handlers"

    Private Sub btnAddNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddNew.Click
        Me.AddNewItem(String.Empty)
    End Sub

    Private Sub fileControl_SelectedPathChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnPathsChanged()
    End Sub

    Private Sub fileControl_DeleteFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim index As Integer = -1
        For Each ctrl As Object In Me.tblControl.Controls
            index = index + 1
            If (Object.ReferenceEquals(ctrl, sender)) Then Exit For
        Next
        Me.tblControl.Controls.RemoveAt(index)
        CType(sender, Control).Dispose()
        Me.OnPathsChanged()
    End Sub

#End Region

End Class
