' A dialog for choosing a projected coordinate system from the "epsg" file, which sits in the
' folder stored under the "Path" machine setting; each entry is listed as code, name and
' parameters. Selecting a row copies its values into the fields behind the EPSG, EPSGName and
' EPSGParams properties. OK also appends the code to a semicolon-separated most-used list, which
' is persisted under the "EPSGMostUsed" user setting. The mode combo picks the listing: index 1
' shows only most-used codes, index 2 waits for a text filter applied by the Filter button, and
' any other index lists every entry.
Imports System.Text

''' <summary>
''' A form to display the EPSG projected coordinates systems, based on the epsg file from PROJ4
''' </summary>
Friend Class ProjectionForm

    ''' <summary>
    ''' New instance of the form
    ''' </summary>
    ''' <param name="epsg">EPSG code</param>
    ''' <param name="epsgname">EPSG Name</param>
    ''' <param name="epsgparams">EPSG Params</param>
    Public Sub New(epsg As Integer, epsgname As String, epsgparams As String)

        ' This call is required by the designer.
        Me.New()

        If Translator.Language <> Language.en Then
            Me.ChangeLanguage()
        End If

        _epsg = epsg
        ' Keeps the code the form opened with, so the selection handler can refuse to remove that
        ' code from the most-used list.
        _currentepsg = epsg
        _epsgName = epsgname
        _epsgParams = epsgparams

        ' If the setting cannot be read, the default list "3785" stays in place.
        Try
            _epsgMostUsed = UserSettings.ReadSetting("EPSGMostUsed")
        Catch
        End Try

        ' Set last, so any fill this selection triggers already sees the loaded most-used list and
        ' the starting code to preselect.
        cmbMode.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' This call is required by the designer.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Chnage the language on the interface, based on <seealso cref="Translator.Language" />
    ''' </summary>
    Public Sub ChangeLanguage()
        Me.Text = Translator.ProjectionFormCaption
        Me.label1.Text = Translator.ProjectionFormlabel1
        Me.btnFilter.Text = Translator.ProjectionFormbtnFilter
        Me.btnOK.Text = Translator.ProjectionFormbtnOK
        Me.btnCancel.Text = Translator.ProjectionFormbtnCancel
        Me.lvwProjections.Columns(0).Text = Translator.ProjectionFormHeader1
        Me.lvwProjections.Columns(1).Text = Translator.ProjectionFormHeader2
        Me.lvwProjections.Columns(2).Text = Translator.ProjectionFormHeader3

        ' Item positions carry meaning, because the selected index is passed straight to
        ' FillListview as its mode.
        Me.cmbMode.Items(0) = Translator.ProjectionFormMode1
        Me.cmbMode.Items(1) = Translator.ProjectionFormMode2
        Me.cmbMode.Items(2) = Translator.ProjectionFormMode3

    End Sub

    ''' <summary>
    ''' These defaults stand when the form is built with the parameterless constructor.
    ''' </summary>
    Dim _epsg As Integer = 3785
    Dim _currentepsg As Integer = 3785
    Dim _epsgName As String = "Mercator Spheric"
    Dim _epsgParams As String = "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"
    Dim _epsgMostUsed As String = "3785"

    ''' <summary>
    ''' Get the selected EPSG code
    ''' </summary>
    Public ReadOnly Property EPSG() As Integer
        Get
            Return _epsg
        End Get
    End Property

    ''' <summary>
    ''' Get the selected EPSG Name
    ''' </summary>
    Public ReadOnly Property EPSGName() As String
        Get
            Return _epsgName
        End Get
    End Property

    ''' <summary>
    ''' Get the selected EPSG params
    ''' </summary>
    Public ReadOnly Property EPSGParams() As String
        Get
            Return _epsgParams
        End Get
    End Property


    ''' <summary>
    ''' Rebuilds the list without every entry equal to item, duplicates included; the separator is
    ''' written only after the first kept entry. For example, removing "4326" from "3785;4326;2154"
    ''' gives "3785;2154", and removing the only entry gives an empty string.
    ''' </summary>
    Private Sub RemoveFromMostUsed(item As String)
        Dim epsgArray() As String = _epsgMostUsed.Split(";"c)
        Dim appendSeparator As Boolean = False
        Dim builder As New StringBuilder
        For i As Integer = 0 To epsgArray.Length - 1
            If epsgArray(i) <> item Then
                If appendSeparator Then builder.Append(";")
                builder.Append(epsgArray(i))
                appendSeparator = True
            End If
        Next
        _epsgMostUsed = builder.ToString()
        SaveMostUsed()
    End Sub

    ''' <summary>
    ''' An empty list takes the item as its whole content; otherwise the item is appended only if
    ''' absent, then the list is saved.
    ''' </summary>
    Private Sub AddToMostUsed(item As String)
        If _epsgMostUsed = String.Empty Then
            _epsgMostUsed = item
            SaveMostUsed()
            Return
        End If
        Dim newMostUsed As String = _epsgMostUsed
        ' Wrapping both the list and the item in ';' makes the search match whole codes: in
        ' ";3785;43260;" the text ";4326;" is not found, though plain "4326" would be.
        Dim wrappedMostUsed As String = ";" + _epsgMostUsed + ";"

        If wrappedMostUsed.IndexOf(";" + item + ";") = -1 Then
            If newMostUsed <> String.Empty Then
                newMostUsed += ";" + item
            Else
                newMostUsed = item
            End If
        End If
        _epsgMostUsed = newMostUsed
        SaveMostUsed()
    End Sub

    ''' <summary>
    ''' Save failures are swallowed, so the in-memory list changes even when nothing is persisted.
    ''' </summary>
    Private Sub SaveMostUsed()
        Try
            UserSettings.SaveSetting("EPSGMostUsed", _epsgMostUsed)
        Catch
        End Try
    End Sub

    Private Sub lvwProjections_DoubleClick(sender As Object, e As EventArgs) Handles lvwProjections.DoubleClick
        ' A double click behaves exactly like pressing OK.
        btnOK_Click(Nothing, New EventArgs())
    End Sub

    Private Sub lvwProjections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwProjections.SelectedIndexChanged
        Dim selectedIndices As ListView.SelectedIndexCollection = lvwProjections.SelectedIndices
        btnOK.Enabled = Not selectedIndices.Count = 0
        removeFromMostUsedToolStripMenuItem.Enabled = Not selectedIndices.Count = 0
        If selectedIndices.Count = 0 Then
            Return
        End If

        Dim item As String = lvwProjections.Items(selectedIndices.Item(0)).Text
        Dim epsgCode As Integer
        ' Overrides the line above, so the code the form opened with can never be removed from the
        ' most-used list.
        removeFromMostUsedToolStripMenuItem.Enabled = (_currentepsg.ToString() <> item)
        ' The properties read these fields, so they follow the selection before OK is pressed;
        ' only rows whose first column parses as an integer update them.
        If Int32.TryParse(item, epsgCode) Then
            _epsg = epsgCode
            _epsgName = lvwProjections.Items(selectedIndices.Item(0)).SubItems(1).Text
            _epsgParams = lvwProjections.Items(selectedIndices.Item(0)).SubItems(2).Text
        End If
    End Sub

    Private Sub btnFilter_Click(sender As Object, e As EventArgs) Handles btnFilter.Click
        Cursor = Cursors.WaitCursor
        FillListview(2)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the file as pairs of lines: a "# name" line, then a line such as "&lt;4326&gt;
    ''' +proj=longlat +datum=WGS84 +no_defs &lt;&gt;". Splitting that second line on '&lt;' and
    ''' '&gt;' gives "", "4326", " +proj=... ", "", so index 1 holds the code and index 2 the
    ''' parameters.
    ''' </summary>
    Private Sub FillListview(mode As Integer)
        Dim path As String = MachineSettings.ReadSetting("Path")
        Dim message As String = Translator.OptionsForm4

        ' When the folder or file is missing, the message is shown and the current rows stay,
        ' because clearing happens only after both checks.
        If Not System.IO.Directory.Exists(path) Then
            MessageBox.Show(message)
            Return
        End If
        Dim filter As String = txtSearch.Text
        ' Wrapped in ';' like AddToMostUsed, so mode 1 matches whole codes only.
        Dim mostUsed As String = ";" + _epsgMostUsed + ";"
        If path.EndsWith("\") Then
            path += "epsg"
        Else
            path += "\epsg"
        End If


        If Not System.IO.File.Exists(path) Then
            MessageBox.Show(message)
            Return
        End If
        lvwProjections.Items.Clear()

        Try
            Using sr As New System.IO.StreamReader(path)

                Dim epsgName As String = String.Empty
                Dim epsgParams() As String
                Dim noResults As Boolean = True
                Dim hasFilter As Boolean = Not filter = String.Empty
                Dim use As Boolean = True
                Dim line1 As String = sr.ReadLine()
                Dim line2 As String

                ' In Visual Basic, a string equals Nothing when it is empty too, so a blank line
                ' ends reading just as end of file does.
                If line1 = Nothing Then Return

                line2 = sr.ReadLine()

                If line2 = Nothing Then Return

                ' noResults is never changed, so the loop ends only through the returns that
                ' follow each read.
                While noResults
                    ' A pair that does not match the pattern is skipped, but reading still moves
                    ' on by two lines.
                    If (line1.StartsWith("# ") AndAlso line2.StartsWith("<") AndAlso line2.Contains(">")) Then

                        epsgName = line1.TrimStart(New [Char]() {"#"c, " "c})
                        epsgParams = line2.Split(New [Char]() {"<"c, ">"c})

                        If mode = 1 Then
                            use = mostUsed.IndexOf(";" + epsgParams(1) + ";") <> -1
                        ElseIf mode = 2 Then
                            If hasFilter Then
                                ' Compares case-insensitively against both raw lines, so the
                                ' filter can hit the code, the name or the parameters.
                                use = line1.ToUpper().Contains(filter.ToUpper()) OrElse line2.ToUpper().Contains(filter.ToUpper())
                            Else
                                use = True
                            End If
                        End If
                        If use Then
                            Dim lvwItem As New ListViewItem(epsgParams(1))
                            lvwProjections.Items.Add(lvwItem)
                            lvwItem.SubItems.Add(epsgName)
                            lvwItem.SubItems.Add(epsgParams(2))
                            ' Marking the current code selected raises SelectedIndexChanged, which
                            ' reloads the result fields. A non-numeric code throws here; the catch
                            ' below shows the message and keeps the rows added so far.
                            If Convert.ToInt32(epsgParams(1)) = _epsg Then
                                lvwItem.Selected = True
                            End If
                        End If
                    End If
                    line1 = sr.ReadLine()
                    If line1 = Nothing Then Return
                    line2 = sr.ReadLine()
                    If line2 = Nothing Then Return
                End While

            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub cmbMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMode.SelectedIndexChanged
        ' Only mode 2 enables the search controls and clears the text; the other modes fill at
        ' once.
        label1.Enabled = cmbMode.SelectedIndex = 2
        If cmbMode.SelectedIndex = 2 Then
            txtSearch.Text = String.Empty
        End If
        txtSearch.Enabled = cmbMode.SelectedIndex = 2
        btnFilter.Enabled = cmbMode.SelectedIndex = 2
        If cmbMode.SelectedIndex <> 2 Then
            Cursor = Cursors.WaitCursor
            FillListview(cmbMode.SelectedIndex)
            Cursor = Cursors.Default
        End If

        ' contextMenuStrip1 is attached only in most-used mode, and contextMenuStrip2 in every
        ' other mode.
        If cmbMode.SelectedIndex = 1 Then
            lvwProjections.ContextMenuStrip = contextMenuStrip1
        Else
            lvwProjections.ContextMenuStrip = contextMenuStrip2
        End If
    End Sub

    Private Sub removeFromMostUsedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles removeFromMostUsedToolStripMenuItem.Click
        Dim selectedIndices As ListView.SelectedIndexCollection = lvwProjections.SelectedIndices
        If selectedIndices.Count = 0 Then
            Return
        End If
        Dim item As String = lvwProjections.Items(selectedIndices.Item(0)).Text
        RemoveFromMostUsed(item)
        ' Refills in most-used mode so the removed code disappears from the list.
        FillListview(1)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim selectedIndices As ListView.SelectedIndexCollection = lvwProjections.SelectedIndices
        If selectedIndices.Count = 0 Then
            Return
        End If
        Dim item As String = lvwProjections.Items(selectedIndices.Item(0)).Text
        Dim epsgCode As Integer
        If Int32.TryParse(item, epsgCode) Then
            _epsg = epsgCode
            _epsgName = lvwProjections.Items(selectedIndices.Item(0)).SubItems(1).Text
            _epsgParams = lvwProjections.Items(selectedIndices.Item(0)).SubItems(2).Text
            ' The code is recorded before the dialog closes with OK; non-numeric rows neither
            ' record nor close.
            AddToMostUsed(item)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub addToMostUsedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles addToMostUsedToolStripMenuItem.Click
        Dim selectedIndices As ListView.SelectedIndexCollection = lvwProjections.SelectedIndices
        If selectedIndices.Count = 0 Then
            Return
        End If
        Dim item As String = lvwProjections.Items(selectedIndices.Item(0)).Text
        ' Adds the code without closing the dialog or refreshing the list.
        AddToMostUsed(item)
    End Sub


End Class
