Imports System.ComponentModel
Partial Class MivolorViewer
    Inherits System.Windows.Forms.UserControl

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(MivolorViewer))
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ExportStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartSavingMeasurementsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayerManagerStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ReloadStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZoomInStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ZoomOutStripButton = New System.Windows.Forms.ToolStripButton()
        Me.XYStripButton = New System.Windows.Forms.ToolStripButton()
        Me.LocationStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DistanceStripButton = New System.Windows.Forms.ToolStripButton()
        Me.BearingStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AreaStripButton = New System.Windows.Forms.ToolStripButton()
        Me.HeightStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ElevationStripButton = New System.Windows.Forms.ToolStripButton()
        Me.RubberStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsMenu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SettingsStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EspañolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeutschToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrançaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItalianoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NederlandsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PortuguésToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DanskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NorskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuomiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RomânaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SingleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThreeViewsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FourViewsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PentaViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.FentafenWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendFeedbackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.toolStripContainer2 = New System.Windows.Forms.ToolStripContainer()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.ViewFrame1 = New Mivolor20.ViewFrame()
        Me.ViewFrame2 = New Mivolor20.ViewFrame()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ViewFrame3 = New Mivolor20.ViewFrame()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.ViewFrame4 = New Mivolor20.ViewFrame()
        Me.ViewFrame5 = New Mivolor20.ViewFrame()
        Me.MivolorPrintDocument1 = New Mivolor20.MivolorPrintDocument()
        Me.ExportImageStripButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStrip1.SuspendLayout()
        Me.toolStripContainer2.ContentPanel.SuspendLayout()
        Me.toolStripContainer2.TopToolStripPanel.SuspendLayout()
        Me.toolStripContainer2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'BottomToolStripPanel
        '
        Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
        Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'toolStrip1
        '
        Me.toolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.LayerManagerStripButton, Me.ReloadStripButton, Me.ToolStripSeparator4, Me.ZoomInStripButton, Me.ZoomOutStripButton, Me.toolStripSeparator2, Me.XYStripButton, Me.LocationStripButton, Me.DistanceStripButton, Me.BearingStripButton, Me.AreaStripButton, Me.HeightStripButton, Me.ElevationStripButton, Me.ExportImageStripButton, Me.RubberStripButton, Me.ToolStripSeparator3, Me.SettingsMenu, Me.HelpMenu})
        Me.toolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(478, 25)
        Me.toolStrip1.TabIndex = 2
        Me.toolStrip1.Text = "toolStrip1"
        '
        'FileMenu
        '
        Me.FileMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportStripMenuItem, Me.StartSavingMeasurementsToolStripMenuItem, Me.ToolStripSeparator1, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.PrintSetupToolStripMenuItem})
        Me.FileMenu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(36, 22)
        Me.FileMenu.Text = "File"
        '
        'ExportStripMenuItem
        '
        Me.ExportStripMenuItem.Name = "ExportStripMenuItem"
        Me.ExportStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.ExportStripMenuItem.Text = "Export image..."
        '
        'StartSavingMeasurementsToolStripMenuItem
        '
        Me.StartSavingMeasurementsToolStripMenuItem.Image = My.Resources.Resources.Save
        Me.StartSavingMeasurementsToolStripMenuItem.Name = "StartSavingMeasurementsToolStripMenuItem"
        Me.StartSavingMeasurementsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.StartSavingMeasurementsToolStripMenuItem.Text = "Start saving measurements"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(213, 6)
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = My.Resources.Resources.Print
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.PrintToolStripMenuItem.Text = "Print..."
        '
        'PrintPreviewToolStripMenuItem
        '
        Me.PrintPreviewToolStripMenuItem.Image = My.Resources.Resources.PrintPreview
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.PrintPreviewToolStripMenuItem.Text = "Print preview..."
        '
        'PrintSetupToolStripMenuItem
        '
        Me.PrintSetupToolStripMenuItem.Image = My.Resources.Resources.PageSetup
        Me.PrintSetupToolStripMenuItem.Name = "PrintSetupToolStripMenuItem"
        Me.PrintSetupToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.PrintSetupToolStripMenuItem.Text = "Page setup..."
        '
        'LayerManagerStripButton
        '
        Me.LayerManagerStripButton.CheckOnClick = True
        Me.LayerManagerStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LayerManagerStripButton.Image = My.Resources.Resources.LayerManager
        Me.LayerManagerStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LayerManagerStripButton.Name = "LayerManagerStripButton"
        Me.LayerManagerStripButton.Size = New System.Drawing.Size(23, 22)
        Me.LayerManagerStripButton.Text = "ToolStripButton1"
        Me.LayerManagerStripButton.ToolTipText = "Overlay vector layers over MivoLor imagery"
        '
        'ReloadStripButton
        '
        Me.ReloadStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ReloadStripButton.Image = My.Resources.Resources.LayerRefresh
        Me.ReloadStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReloadStripButton.Name = "ReloadStripButton"
        Me.ReloadStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ReloadStripButton.Text = "ToolStripButton1"
        Me.ReloadStripButton.ToolTipText = "Reload overlays"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ZoomInStripButton
        '
        Me.ZoomInStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomInStripButton.Image = My.Resources.Resources.ZoomIn
        Me.ZoomInStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomInStripButton.Name = "ZoomInStripButton"
        Me.ZoomInStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomInStripButton.Text = "toolStripButton1"
        Me.ZoomInStripButton.ToolTipText = "Zoom in"
        '
        'ZoomOutStripButton
        '
        Me.ZoomOutStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomOutStripButton.Image = My.Resources.Resources.ZoomOut
        Me.ZoomOutStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomOutStripButton.Name = "ZoomOutStripButton"
        Me.ZoomOutStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomOutStripButton.Text = "toolStripButton1"
        Me.ZoomOutStripButton.ToolTipText = "Zoom out"
        '
        'XYStripButton
        '
        Me.XYStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.XYStripButton.Image = My.Resources.Resources.XY
        Me.XYStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.XYStripButton.Name = "XYStripButton"
        Me.XYStripButton.Size = New System.Drawing.Size(23, 22)
        Me.XYStripButton.Text = "toolStripButton3"
        Me.XYStripButton.ToolTipText = "Go to coordinate"
        '
        'LocationStripButton
        '
        Me.LocationStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LocationStripButton.Image = My.Resources.Resources.Locate
        Me.LocationStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LocationStripButton.Name = "LocationStripButton"
        Me.LocationStripButton.Size = New System.Drawing.Size(23, 22)
        Me.LocationStripButton.Tag = "ToolLocation"
        Me.LocationStripButton.Text = "toolStripButton1"
        Me.LocationStripButton.ToolTipText = "Location tool"
        '
        'DistanceStripButton
        '
        Me.DistanceStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DistanceStripButton.Image = My.Resources.Resources.Distance
        Me.DistanceStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DistanceStripButton.Name = "DistanceStripButton"
        Me.DistanceStripButton.Size = New System.Drawing.Size(23, 22)
        Me.DistanceStripButton.Tag = "ToolDistance"
        Me.DistanceStripButton.Text = "toolStripButton1"
        Me.DistanceStripButton.ToolTipText = "Distance tool"
        '
        'BearingStripButton
        '
        Me.BearingStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BearingStripButton.Image = My.Resources.Resources.Bearing
        Me.BearingStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BearingStripButton.Name = "BearingStripButton"
        Me.BearingStripButton.Size = New System.Drawing.Size(23, 22)
        Me.BearingStripButton.Tag = "ToolBearing"
        Me.BearingStripButton.Text = "toolStripButton1"
        Me.BearingStripButton.ToolTipText = "Bearing tool"
        '
        'AreaStripButton
        '
        Me.AreaStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AreaStripButton.Image = My.Resources.Resources.Area
        Me.AreaStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AreaStripButton.Name = "AreaStripButton"
        Me.AreaStripButton.Size = New System.Drawing.Size(23, 22)
        Me.AreaStripButton.Tag = "ToolArea"
        Me.AreaStripButton.Text = "toolStripButton1"
        Me.AreaStripButton.ToolTipText = "Area tool"
        '
        'HeightStripButton
        '
        Me.HeightStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HeightStripButton.Image = My.Resources.Resources.Height
        Me.HeightStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HeightStripButton.Name = "HeightStripButton"
        Me.HeightStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HeightStripButton.Tag = "ToolHeight"
        Me.HeightStripButton.Text = "toolStripButton1"
        Me.HeightStripButton.ToolTipText = "Height"
        '
        'ElevationStripButton
        '
        Me.ElevationStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ElevationStripButton.Image = My.Resources.Resources.Elevation
        Me.ElevationStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ElevationStripButton.Name = "ElevationStripButton"
        Me.ElevationStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ElevationStripButton.Tag = "ToolElevation"
        Me.ElevationStripButton.Text = "toolStripButton1"
        Me.ElevationStripButton.ToolTipText = "Elevation tool"
        '
        'RubberStripButton
        '
        Me.RubberStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RubberStripButton.Image = My.Resources.Resources.Rubber
        Me.RubberStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RubberStripButton.Name = "RubberStripButton"
        Me.RubberStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RubberStripButton.Text = "ToolStripButton1"
        Me.RubberStripButton.ToolTipText = "Clear map"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'SettingsMenu
        '
        Me.SettingsMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SettingsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsStripMenuItem, Me.LanguageToolStripMenuItem, Me.LayoutToolStripMenuItem})
        Me.SettingsMenu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SettingsMenu.Name = "SettingsMenu"
        Me.SettingsMenu.Size = New System.Drawing.Size(59, 22)
        Me.SettingsMenu.Text = "Settings"
        '
        'SettingsStripMenuItem
        '
        Me.SettingsStripMenuItem.Image = My.Resources.Resources.Settings
        Me.SettingsStripMenuItem.Name = "SettingsStripMenuItem"
        Me.SettingsStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.SettingsStripMenuItem.Text = "Open settings dialog..."
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnglishToolStripMenuItem, Me.EspañolToolStripMenuItem, Me.DeutschToolStripMenuItem, Me.FrançaisToolStripMenuItem, Me.ItalianoToolStripMenuItem, Me.NederlandsToolStripMenuItem, Me.PortuguésToolStripMenuItem, Me.DanskToolStripMenuItem, Me.NorskToolStripMenuItem, Me.SuomiToolStripMenuItem, Me.RomânaToolStripMenuItem})
        Me.LanguageToolStripMenuItem.Image = My.Resources.Resources.Language
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.LanguageToolStripMenuItem.Text = "Language"
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        Me.EnglishToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.EnglishToolStripMenuItem.Text = "English"
        '
        'EspañolToolStripMenuItem
        '
        Me.EspañolToolStripMenuItem.Name = "EspañolToolStripMenuItem"
        Me.EspañolToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.EspañolToolStripMenuItem.Text = "Español"
        '
        'DeutschToolStripMenuItem
        '
        Me.DeutschToolStripMenuItem.Name = "DeutschToolStripMenuItem"
        Me.DeutschToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.DeutschToolStripMenuItem.Text = "Deutsch"
        '
        'FrançaisToolStripMenuItem
        '
        Me.FrançaisToolStripMenuItem.Name = "FrançaisToolStripMenuItem"
        Me.FrançaisToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.FrançaisToolStripMenuItem.Text = "Français"
        '
        'ItalianoToolStripMenuItem
        '
        Me.ItalianoToolStripMenuItem.Name = "ItalianoToolStripMenuItem"
        Me.ItalianoToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.ItalianoToolStripMenuItem.Text = "Italiano"
        '
        'NederlandsToolStripMenuItem
        '
        Me.NederlandsToolStripMenuItem.Name = "NederlandsToolStripMenuItem"
        Me.NederlandsToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.NederlandsToolStripMenuItem.Text = "Nederlands"
        '
        'PortuguésToolStripMenuItem
        '
        Me.PortuguésToolStripMenuItem.Name = "PortuguésToolStripMenuItem"
        Me.PortuguésToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.PortuguésToolStripMenuItem.Text = "Portugués"
        '
        'DanskToolStripMenuItem
        '
        Me.DanskToolStripMenuItem.Name = "DanskToolStripMenuItem"
        Me.DanskToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.DanskToolStripMenuItem.Text = "Dansk"
        '
        'NorskToolStripMenuItem
        '
        Me.NorskToolStripMenuItem.Name = "NorskToolStripMenuItem"
        Me.NorskToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.NorskToolStripMenuItem.Text = "Norsk"
        '
        'SuomiToolStripMenuItem
        '
        Me.SuomiToolStripMenuItem.Name = "SuomiToolStripMenuItem"
        Me.SuomiToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.SuomiToolStripMenuItem.Text = "Suomi"
        '
        'RomânaToolStripMenuItem
        '
        Me.RomânaToolStripMenuItem.Name = "RomânaToolStripMenuItem"
        Me.RomânaToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.RomânaToolStripMenuItem.Text = "Româna"
        '
        'LayoutToolStripMenuItem
        '
        Me.LayoutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SingleToolStripMenuItem, Me.DualToolStripMenuItem, Me.ThreeViewsToolStripMenuItem, Me.FourViewsToolStripMenuItem, Me.PentaViewToolStripMenuItem})
        Me.LayoutToolStripMenuItem.Name = "LayoutToolStripMenuItem"
        Me.LayoutToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.LayoutToolStripMenuItem.Text = "Layout"
        '
        'SingleToolStripMenuItem
        '
        Me.SingleToolStripMenuItem.Name = "SingleToolStripMenuItem"
        Me.SingleToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.SingleToolStripMenuItem.Text = "Single view"
        '
        'DualToolStripMenuItem
        '
        Me.DualToolStripMenuItem.Name = "DualToolStripMenuItem"
        Me.DualToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.DualToolStripMenuItem.Text = "Dual view"
        '
        'ThreeViewsToolStripMenuItem
        '
        Me.ThreeViewsToolStripMenuItem.Name = "ThreeViewsToolStripMenuItem"
        Me.ThreeViewsToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.ThreeViewsToolStripMenuItem.Text = "Three views"
        '
        'FourViewsToolStripMenuItem
        '
        Me.FourViewsToolStripMenuItem.Name = "FourViewsToolStripMenuItem"
        Me.FourViewsToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.FourViewsToolStripMenuItem.Text = "Four views"
        '
        'PentaViewToolStripMenuItem
        '
        Me.PentaViewToolStripMenuItem.Name = "PentaViewToolStripMenuItem"
        Me.PentaViewToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.PentaViewToolStripMenuItem.Text = "Penta view"
        '
        'HelpMenu
        '
        Me.HelpMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FentafenWebsiteToolStripMenuItem, Me.SendFeedbackToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpMenu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(25, 22)
        Me.HelpMenu.Text = "?"
        '
        'FentafenWebsiteToolStripMenuItem
        '
        Me.FentafenWebsiteToolStripMenuItem.Image = My.Resources.Resources.GoToWebPage
        Me.FentafenWebsiteToolStripMenuItem.Name = "FentafenWebsiteToolStripMenuItem"
        Me.FentafenWebsiteToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.FentafenWebsiteToolStripMenuItem.Text = "Fentafen website..."
        '
        'SendFeedbackToolStripMenuItem
        '
        Me.SendFeedbackToolStripMenuItem.Image = My.Resources.Resources.SendFeedback
        Me.SendFeedbackToolStripMenuItem.Name = "SendFeedbackToolStripMenuItem"
        Me.SendFeedbackToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.SendFeedbackToolStripMenuItem.Text = "Send feedback..."
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = My.Resources.Resources.About
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'toolStripContainer2
        '
        Me.toolStripContainer2.AllowDrop = True
        '
        'toolStripContainer2.ContentPanel
        '
        Me.toolStripContainer2.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.toolStripContainer2.ContentPanel.Size = New System.Drawing.Size(704, 538)
        Me.toolStripContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolStripContainer2.Location = New System.Drawing.Point(0, 0)
        Me.toolStripContainer2.Name = "toolStripContainer2"
        Me.toolStripContainer2.Size = New System.Drawing.Size(704, 563)
        Me.toolStripContainer2.TabIndex = 15
        Me.toolStripContainer2.Text = "toolStripContainer2"
        '
        'toolStripContainer2.TopToolStripPanel
        '
        Me.toolStripContainer2.TopToolStripPanel.Controls.Add(Me.toolStrip1)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(704, 538)
        Me.SplitContainer1.SplitterDistance = 205
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.ViewFrame1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.ViewFrame2)
        Me.SplitContainer3.Size = New System.Drawing.Size(205, 538)
        Me.SplitContainer3.SplitterDistance = 242
        Me.SplitContainer3.TabIndex = 0
        '
        'ViewFrame1
        '
        Me.ViewFrame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewFrame1.Location = New System.Drawing.Point(0, 0)
        Me.ViewFrame1.Name = "ViewFrame1"
        Me.ViewFrame1.Size = New System.Drawing.Size(205, 242)
        Me.ViewFrame1.TabIndex = 0
        Me.ViewFrame1.ViewIndex = 1
        '
        'ViewFrame2
        '
        Me.ViewFrame2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewFrame2.Location = New System.Drawing.Point(0, 0)
        Me.ViewFrame2.Name = "ViewFrame2"
        Me.ViewFrame2.Size = New System.Drawing.Size(205, 292)
        Me.ViewFrame2.TabIndex = 0
        Me.ViewFrame2.ViewIndex = 1
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ViewFrame3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Size = New System.Drawing.Size(495, 538)
        Me.SplitContainer2.SplitterDistance = 261
        Me.SplitContainer2.TabIndex = 0
        '
        'ViewFrame3
        '
        Me.ViewFrame3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewFrame3.Location = New System.Drawing.Point(0, 0)
        Me.ViewFrame3.Name = "ViewFrame3"
        Me.ViewFrame3.Size = New System.Drawing.Size(261, 538)
        Me.ViewFrame3.TabIndex = 0
        Me.ViewFrame3.ViewIndex = 1
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.ViewFrame4)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.ViewFrame5)
        Me.SplitContainer4.Size = New System.Drawing.Size(230, 538)
        Me.SplitContainer4.SplitterDistance = 251
        Me.SplitContainer4.TabIndex = 0
        '
        'ViewFrame4
        '
        Me.ViewFrame4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewFrame4.Location = New System.Drawing.Point(0, 0)
        Me.ViewFrame4.Name = "ViewFrame4"
        Me.ViewFrame4.Size = New System.Drawing.Size(230, 251)
        Me.ViewFrame4.TabIndex = 0
        Me.ViewFrame4.ViewIndex = 1
        '
        'ViewFrame5
        '
        Me.ViewFrame5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewFrame5.Location = New System.Drawing.Point(0, 0)
        Me.ViewFrame5.Name = "ViewFrame5"
        Me.ViewFrame5.Size = New System.Drawing.Size(230, 283)
        Me.ViewFrame5.TabIndex = 0
        Me.ViewFrame5.ViewIndex = 1
        '
        'MivolorPrintDocument1
        '
        Me.MivolorPrintDocument1.DocumentName = "Urban Explorer Viewer"
        '
        'ExportImageStripButton
        '
        Me.ExportImageStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportImageStripButton.Image = My.Resources.Resources.Extract
        Me.ExportImageStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportImageStripButton.Name = "ExportImageStripButton"
        Me.ExportImageStripButton.Visible = False
        Me.ExportImageStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ExportImageStripButton.Tag = "ExportImageTool"
        Me.ExportImageStripButton.Text = "ToolStripButton1"
        Me.ExportImageStripButton.ToolTipText = "Export image"
        '
        'MivolorViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TopToolStripPanel)
        Me.Controls.Add(Me.BottomToolStripPanel)
        Me.Controls.Add(Me.RightToolStripPanel)
        Me.Controls.Add(Me.LeftToolStripPanel)
        Me.Controls.Add(Me.toolStripContainer2)
        Me.Name = "MivolorViewer"
        Me.Size = New System.Drawing.Size(704, 563)
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.toolStripContainer2.ContentPanel.ResumeLayout(False)
        Me.toolStripContainer2.TopToolStripPanel.ResumeLayout(False)
        Me.toolStripContainer2.TopToolStripPanel.PerformLayout()
        Me.toolStripContainer2.ResumeLayout(False)
        Me.toolStripContainer2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
