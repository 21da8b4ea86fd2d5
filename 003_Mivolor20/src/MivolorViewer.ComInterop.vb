Imports Microsoft.VisualBasic.ComClassAttribute
Imports Mivolor.Controls.Geometries
Imports Mivolor.Controls
Imports BSDKW

Partial Public Class MivolorViewer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RubberStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExportStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayerManagerStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ReloadStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportImageStripButton As System.Windows.Forms.ToolStripButton

    Private _lastCoordinates As New Coordinates()
    Private _tableinfos As New List(Of String)
    Private _lastButton As String = ""
    Private _allowSplitterMovedEvent As Boolean = False
    Private _numberFormat_EnUS As System.Globalization.NumberFormatInfo = New System.Globalization.CultureInfo("en-US", False).NumberFormat
    Private _lastViewClicked As Integer = 0
    Private _pens As New List(Of System.Drawing.Pen)
    Private _brushes As New List(Of System.Drawing.Brush)
    Private _symbols As New List(Of Mivolor.Controls.Symbol)
    Private _textstyle As New Mivolor.Controls.TextStyle()
    Private _tempPolygons As Polygon() = {New Polygon(), New Polygon(), New Polygon(), New Polygon(), New Polygon()}
    Private _tempVertexesX As New List(Of Double)
    Private _tempVertexesY As New List(Of Double)
    Private _changeTime As DateTime = DateTime.Now
    Private _proj As New Projector2()

#Region "ComRegisterFunction"
    ' Expose this control to COM.  Specifying ComRegisterFunctionAttribute allows this to work on 64-bit systems.

    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region


#Region "Auto-Dispatch Events"
    ' Add events we want to see as properties in the control's property sheet in VB 6.
    ' These events are listed in the Events drop-down when designing in VB.

    Public Shadows Event Click As ClickEventHandler
    Public Event DblClick As DblClickEventHandler

    ' Map these events to the appropriate handlers.  When the control overrides the
    ' event handler, e.g., OnClick, this is CRUCIAL.
    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub
#End Region


#Region "Overrides of Common Properties and Methods for AutoDispatch"

    ''' <summary>
    ''' The Show/Hide property has a design-time effect in VB 6.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' If the control has a Font property, it is also wise to override that
    ''' and trigger the AutoDispatch version of it.  (I haven't put that in here.)
    ''' You can choose to hide this property (if your control does this is a default
    ''' way, and expose your own AmbientFont).
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' If the control has a ForeColor property, it is also wise to override that
    ''' and trigger the AutoDispatch version of it.
    ''' </summary>
    Public Overloads Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Overloads Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ' COMMENTED: This just clears any image in favor of the backcolor.  Allowing
    ' the background image for interop just confuses things.
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    ' You can override a bunch of other events to raise as Events into VB 6, but I leave it to
    ' the reader to implement whichever events they want in the manner that they want.

    ''' <summary>
    ''' Typically, refresh in a VB 6 interop scenario should just trigger a full-fledged
    ''' Invalidate on the control...
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

#Region "Construction and Handle Creation"
    ''' <summary>
    ''' Constructor method, usually handled automatically into a default constructor in VB 6 but
    ''' here necessary to set styles and other initialization information.
    ''' </summary>
    Public Sub New()
        UserSettings.Settings = New Options()
        BSDK.Initialize(0, 0, Nothing)
        BSDK.SetProxySettings(New BLVBProxySettings())

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _viewframes = New ViewFrame() {ViewFrame1, ViewFrame2, ViewFrame3, ViewFrame4, ViewFrame5}
        ViewFrame1.ViewIndex = 1
        ViewFrame2.ViewIndex = 2
        ViewFrame3.ViewIndex = 3
        ViewFrame4.ViewIndex = 4
        ViewFrame5.ViewIndex = 5

        Logger.WriteEntry("Initializing Mivolor 2.0", "Information")
        Logger.WriteEntry("Loading last settings", "Information")

        Logger.WriteEntries(UserSettings.Settings.ToString.Split(New String() {vbCrLf}, StringSplitOptions.None), "Information")
        ChangeLanguage(UserSettings.Settings.Language)
        LayerManagerStripButton.Checked = UserSettings.Settings.Overlays
        ChangeLayout(UserSettings.Settings.LayoutType)
        InitializeDefault(True)

        _activeviewframes.PerformAction(Sub(x) InitializeViewFrame(x))

        _lastCoordinates.X = UserSettings.Settings.LastX
        _lastCoordinates.Y = UserSettings.Settings.LastY

        For i As Integer = 0 To _viewframes.Length - 1
            AddHandler _viewframes(i).MapMain.ZoomChanged, AddressOf OnZoomChanged
            AddHandler _viewframes(i).MapMain.MinimumOrthoZoomChanged, AddressOf OnMinimumOrthoZoomChanged
            AddHandler _viewframes(i).MapMain.MaximumOrthoZoomChanged, AddressOf OnMaximumOrthoZoomChanged
            AddHandler _viewframes(i).MapMain.MinimumObliqueZoomChanged, AddressOf OnMinimumObliqueZoomChanged
            AddHandler _viewframes(i).MapMain.MaximumObliqueZoomChanged, AddressOf OnMaximumObliqueZoomChanged
            AddHandler _viewframes(i).MapMain.IsIntelligentChanged, AddressOf OnIsIntelligentChanged
            AddHandler _viewframes(i).MapMain.ViewChanged, AddressOf OnViewChanged
            AddHandler _viewframes(i).MapMain.OrientationChanged, AddressOf OnOrientationChanged
            AddHandler _viewframes(i).MapMain.ProjectionChanged, AddressOf OnProjectionChanged
            AddHandler _viewframes(i).MapMain.GridStyleChanged, AddressOf OnGridStyleChanged
            AddHandler _viewframes(i).MapMain.MapClick, AddressOf OnMapClick
            AddHandler _viewframes(i).MapMain.MapDoubleClick, AddressOf OnMapDoubleClick
            AddHandler _viewframes(i).MapMain.MapMove, AddressOf OnMapMove
            AddHandler _viewframes(i).MapMain.PreAddedLayer, AddressOf OnPreAddedLayer
            AddHandler _viewframes(i).MapMain.AddedLayer, AddressOf OnAddedLayer
            AddHandler _viewframes(i).MapMain.RemovedLayer, AddressOf OnRemovedLayer
            AddHandler _viewframes(i).MapMain.ChangedLayer, AddressOf OnChangedLayer

            AddHandler _viewframes(i).LocationControl.LocationMeasured, AddressOf OnLocationMeasured
            AddHandler _viewframes(i).AreaControl.OnAreaMeasured, AddressOf OnAreaMeasured
            AddHandler _viewframes(i).BearingControl.OnBearingMeasured, AddressOf OnBearingMeasured
            AddHandler _viewframes(i).LengthControl.OnLengthMeasured, AddressOf OnDistanceMeasured
            AddHandler _viewframes(i).HeightControl.HeightMeasured, AddressOf OnHeightMeasured
            AddHandler _viewframes(i).ElevationControl.ElevationMeasured, AddressOf OnElevationMeasured
        Next

        MyBase.OnCreateControl()
    End Sub
#End Region

#Region "Application messages"
    ''' <summary>
    ''' Windows Form Message handlers
    ''' </summary>
    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H7 Then 'WM_SETFOCUS
            OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then 'WM_PARENTNOTIFY
            If (m.WParam.ToInt32() = 513) OrElse (m.WParam.ToInt32() = 516) Then
                If Me.ContainsFocus Then
                Else
                    OnEnter(New EventArgs)
                End If
            End If
        ElseIf m.Msg = &H2 Then
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                Dispose()
                BSDK.Release()
            End If
        End If

        MyBase.WndProc(m)
    End Sub

#End Region

#Region "Validation Handling in VB6"
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As EventArgs)
        If Me.ContainsFocus Then Return
        OnLeave(e)
        If CausesValidation Then
            Dim cancel As New System.ComponentModel.CancelEventArgs()
            OnValidating(cancel)
            If cancel.Cancel AndAlso ActiveControl IsNot Nothing Then
                ActiveControl.Focus()
                Return
            Else
                OnValidated(e)
            End If
        End If
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub
#End Region


#Region "View Frame Event Handling"
    Public Event ZoomChanged As ZoomChangedEventHandler
    Public Event MinimumOrthoZoomChanged As MinimumOrthoZoomChangedEventHandler
    Public Event MaximumOrthoZoomChanged As MaximumOrthoZoomChangedEventHandler
    Public Event MinimumObliqueZoomChanged As MinimumObliqueZoomChangedEventHandler
    Public Event MaximumObliqueZoomChanged As MaximumObliqueZoomChangedEventHandler
    Public Event IsIntelligentChanged As IsIntelligentChangedEventHandler
    Public Event ViewChanged As ViewChangedEventHandler
    Public Event OrientationChanged As OrientationChangedEventHandler
    Public Event ProjectionChanged As ProjectionChangedEventHandler
    Public Event GridStyleChanged As GridStyleChangedEventHandler

    Public Event MapClick As MapClickEventHandler
    Public Event MapDoubleClick As MapDoubleClickEventHandler
    Public Event MapMove As MapMoveEventHandler

    Public Event PreAddLayer As PreAddLayerEventHandler
    Public Event AddedLayer As AddedLayerEventHandler
    Public Event RemovedLayer As RemovedLayerEventHandler
    Public Event ChangedLayer As ChangedLayerEventHandler

    Public Event LocationMeasured As LocationMeasuredEventHandler
    Public Event AreaMeasured As AreaMeasuredEventHandler
    Public Event DistanceMeasured As DistanceMeasuredEventHandler

    Public Event HeightMeasured As HeightMeasuredEventHandler
    Public Event ElevationMeasured As ElevationMeasuredEventHandler

    Public Event LocationXMeasured As LocationXMeasuredEventHandler
    Public Event LocationYMeasured As LocationYMeasuredEventHandler

    Public Event BearingMeasured As BearingMeasuredEventHandler

#End Region

#Region "Oblique Event Handling"
    Public Event SelectedPointChanged As SelectedPointChangedEventHandler
    Public Event ObliqueLoaded As ObliqueLoadedEventHandler
    Public Event ExtentChanged As ExtentChangedEventHandler

    Public Event ModeChanged As ModeChangedEventHandler

    Public Event SaveButtonChanged As SaveButtonChangedEventHandler

    Public Event TableForSavingChanged As TableForSavingChangedEventHandler
    Public Event FieldAreaForSavingChanged As FieldAreaForSavingChangedEventHandler
    Public Event FieldBearingForSavingChanged As FieldBearingForSavingChangedEventHandler
    Public Event FieldDistanceForSavingChanged As FieldDistanceForSavingChangedEventHandler

#End Region

End Class
