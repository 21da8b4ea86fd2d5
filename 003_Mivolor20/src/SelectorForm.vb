''' <summary>
''' Presents a list of strings in a combo box and reports the chosen position; assigning Items
''' stores the list, refills the combo box and preselects the first entry, while SelectedIndex reads
''' the combo box's current selection.
''' </summary>
Class SelectorForm
    ''' <summary>
    ''' Initializes a new instance of the <see cref="SelectorForm" /> class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

    End Sub

    Private _items As New List(Of String)
    Public Property Items() As List(Of String)
        Get
            ' Changing the returned list afterwards does not update the combo box; only assigning
            ' Items refills it.
            Return _items
        End Get
        Set(ByVal Value As List(Of String))
            _items = Value
            ComboBox1.Items.Clear()
            For Each item As String In _items
                ComboBox1.Items.Add(item)
            Next
            ' With an empty list nothing is selected, so SelectedIndex reports -1.
            If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
        End Set
    End Property

    Public ReadOnly Property SelectedIndex() As Integer
        Get
            Return ComboBox1.SelectedIndex
        End Get
    End Property

End Class
