' Provides a dialog for editing one point, as latitude and longitude, together with its projection
' (EPSG code, name and parameter string), callable from interop code. The initializer constructor
' loads a Coordinates object into the text boxes and runs both validators so the error marks and
' the OK button match the loaded values. Each text box handler parses its number and writes it
' straight into the held Coordinates, and OK is enabled only while neither box has an error. The
' projection button opens a ProjectionForm when an "epsg" file exists under the configured path.
' Callers use ShowForm and then GetData, which returns the edited instance.
Imports Microsoft.InteropFormTools

<InteropFormAttribute()>
Partial Class CoordinateForm

    Public Sub ChangeLanguage()
        Me.Text = Translator.CoordinateFormCaption
        label1.Text = Translator.CoordinateFormlabel1
        label2.Text = Translator.CoordinateFormlabel2
        btnSelectProj.Text = Translator.CoordinateFormbtnSelectProj

        btnOK.Text = Translator.CoordinateFormbtnOK
        btnCancel.Text = Translator.CoordinateFormbtnCancel
    End Sub

    ''' <summary>
    ''' Holds the values being edited; the loading constructor replaces it with the caller's own
    ''' object.
    ''' </summary>
    Private _coordinates As New Coordinates()

    Public Sub New()
        Me.InitializeComponent()
    End Sub


    <InteropFormInitializerAttribute()> Public Sub New(ByVal coordinate As Object)
        Me.New()

        ' With English selected, the texts set by InitializeComponent stay as they are.
        If Translator.Language <> Language.en Then
            ChangeLanguage()
        End If

        ' Any exception while loading the values is discarded, and the dialog still opens with
        ' whatever was filled in.
        Try
            If TypeOf (coordinate) Is Coordinates Then
                ' Coordinates is a class, so this keeps the caller's instance, and every edit
                ' below changes that object directly.
                _coordinates = CType(coordinate, Coordinates)

                txtLat.Text = _coordinates.Y.ToString()
                txtLon.Text = _coordinates.X.ToString()

                ' These are called directly so the check runs even when setting Text raised no
                ' change event.
                txtLat_TextChanged(txtLat, New EventArgs())
                txtLon_TextChanged(txtLon, New EventArgs())

                txtEPSGLink.Text = String.Format("{0} (EPSG:{1})", _coordinates.EPSGName, _coordinates.EPSG)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for OK; Cancel or closing the window gives False.
    ''' </summary>
    <InteropFormMethodAttribute()> Public Function ShowForm() As Boolean
        If Me.ShowDialog() = DialogResult.OK Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Returns the same instance the dialog edited, typed as Object for interop callers.
    ''' </summary>
    <InteropFormMethodAttribute()> Public Function [GetData]() As Object
        Return Me.Coordinates
    End Function
    Public ReadOnly Property Coordinates() As Coordinates
        Get
            Return _coordinates
        End Get
    End Property

    ''' <summary>
    ''' Parsing uses the current culture. For example, "12.5" parses in a culture with "." as the
    ''' decimal separator and sets X to 12.5, while "abc" sets the error and disables OK. X keeps
    ''' its last valid value while the text is invalid.
    ''' </summary>
    Private Sub txtLon_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLon.TextChanged
        Dim x As Double
        If Not Double.TryParse(txtLon.Text, x) Then
            errorProvider1.SetError(txtLon, Translator.CoordinateForm1)
            btnOK.Enabled = False
        Else
            errorProvider1.SetError(txtLon, "")
            _coordinates.X = x
            ' OK is re-enabled only if the latitude box shows no error, so both values must parse.
            If errorProvider1.GetError(txtLat) = "" Then btnOK.Enabled = True
        End If
    End Sub

    Private Sub txtLat_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLat.TextChanged
        Dim y As Double
        If Not Double.TryParse(txtLat.Text, y) Then
            errorProvider1.SetError(txtLat, Translator.CoordinateForm1)
            btnOK.Enabled = False
        Else
            errorProvider1.SetError(txtLat, "")
            _coordinates.Y = y
            If errorProvider1.GetError(txtLon) = "" Then btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnSelectProj_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectProj.Click
        ' The "epsg" file is looked for directly in this folder, so "C:\Data\" and "C:\Data" both
        ' give "C:\Data\epsg".
        Dim epsgPath As String = MachineSettings.ReadSetting("Path")

        Dim msg As String = Translator.OptionsForm4

        If Not System.IO.Directory.Exists(epsgPath) Then
            MessageBox.Show(msg)
        Else
            If epsgPath.EndsWith("\") Then
                epsgPath = epsgPath & "epsg"
            Else
                epsgPath = epsgPath & "\epsg"
            End If

            If System.IO.File.Exists(epsgPath) = False Then
                MessageBox.Show(msg + " (" + epsgPath + ")")
            Else
                Using f As New ProjectionForm(_coordinates.EPSG, _coordinates.EPSGName, _coordinates.EPSGParams)

                    Cursor = Cursors.WaitCursor

                    Cursor = Cursors.Default
                    ' The projection changes only on OK, and X and Y are never touched here.
                    If f.ShowDialog(Me) = DialogResult.OK Then
                        txtEPSGLink.Text = String.Format("{0} (EPSG:{1})", f.EPSGName, f.EPSG)
                        _coordinates.EPSG = f.EPSG
                        _coordinates.EPSGName = f.EPSGName
                        _coordinates.EPSGParams = f.EPSGParams
                    End If
                End Using
            End If
        End If
    End Sub

End Class

''' <summary>
''' A new instance starts at 0, 0 with code 3785, the name "Mercator Spheric" and its proj parameter
''' string, so it always carries a projection.
''' </summary>
Friend Class Coordinates
    Private _y As Double = 0.0
    Private _x As Double = 0.0
    Private _epsg As Integer = 3785
    Private _epsgName As String = "Mercator Spheric"
    Private _epsgParams As String = "+proj=merc +a=6378137 +b=6378137 +lat_ts=0.0 +lon_0=0.0 +x_0=0.0 +y_0=0 +k=1.0 +units=m +nadgrids=@null +no_defs"

    Public Sub New()
    End Sub
    Public Sub New(ByVal y As Double, ByVal x As Double)
        _y = y
        _x = x
    End Sub
    Public Sub New(ByVal y As Double, ByVal x As Double, ByVal epsg As Integer, ByVal epsgname As String, ByVal epsgparams As String)
        _y = y
        _x = x
        _epsg = epsg
        _epsgName = epsgname
        _epsgParams = epsgparams
    End Sub

    Public Property Y() As Double
        Get
            Return _y
        End Get
        Set(ByVal Value As Double)
            _y = Value
        End Set
    End Property
    Public Property X() As Double
        Get
            Return _x
        End Get
        Set(ByVal Value As Double)
            _x = Value
        End Set
    End Property

    Public Property EPSG() As Integer
        Get
            Return _epsg
        End Get
        Set(ByVal Value As Integer)
            _epsg = Value
        End Set
    End Property

    Public Property EPSGName() As String
        Get
            Return _epsgName
        End Get
        Set(ByVal Value As String)
            _epsgName = Value
        End Set
    End Property

    Public Property EPSGParams() As String
        Get
            Return _epsgParams
        End Get
        Set(ByVal Value As String)
            _epsgParams = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets all five values on the existing instance, so every holder of this reference sees the
    ''' change.
    ''' </summary>
    Public Sub CopyValues(ByVal lat As Double, ByVal lon As Double, ByVal epsg As Integer, ByVal epsgname As String, ByVal epsgparams As String)
        _y = lat
        _x = lon
        _epsg = epsg
        _epsgName = epsgname
        _epsgParams = epsgparams
    End Sub

End Class
