<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OptionsForm))
        Me.chkFootprint = New System.Windows.Forms.CheckBox()
        Me.btnSelectProj = New System.Windows.Forms.Button()
        Me.chkPrintDisplayResults = New System.Windows.Forms.CheckBox()
        Me.rdoLocationOther = New System.Windows.Forms.RadioButton()
        Me.txtEPSGLink = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.chkExtension = New System.Windows.Forms.CheckBox()
        Me.rdoLocationOriginal = New System.Windows.Forms.RadioButton()
        Me.chkPrintDisplayDate = New System.Windows.Forms.CheckBox()
        Me.chkPrintDisplayProperties = New System.Windows.Forms.CheckBox()
        Me.tabPagePrinting = New System.Windows.Forms.TabPage()
        Me.chkPrintDisplayVisibleExtent = New System.Windows.Forms.CheckBox()
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.tabPageGeneral = New System.Windows.Forms.TabPage()
        Me.pnlLocalLib = New System.Windows.Forms.Panel()
        Me.licensFilesControl = New Mivolor20.MultiFileBrowserControl()
        Me.fentafenLibsControls = New Mivolor20.MultiFileBrowserControl()
        Me.lblDataSource = New System.Windows.Forms.Label()
        Me.cmdDataMode = New System.Windows.Forms.ComboBox()
        Me.txtBaseLayerPriority = New System.Windows.Forms.TextBox()
        Me.lblBaseLayerPriority = New System.Windows.Forms.Label()
        Me.btnDeleteCache = New System.Windows.Forms.Button()
        Me.btnProxySettings = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbLogLevel = New System.Windows.Forms.ComboBox()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoFeet = New System.Windows.Forms.RadioButton()
        Me.rdoMeters = New System.Windows.Forms.RadioButton()
        Me.pnlFentafenMivolor = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.txtLicense = New System.Windows.Forms.TextBox()
        Me.txtMivolorServer = New System.Windows.Forms.TextBox()
        Me.tabPageLayout = New System.Windows.Forms.TabPage()
        Me.txtYear5 = New System.Windows.Forms.TextBox()
        Me.txtYear4 = New System.Windows.Forms.TextBox()
        Me.txtYear3 = New System.Windows.Forms.TextBox()
        Me.txtYear2 = New System.Windows.Forms.TextBox()
        Me.txtYear1 = New System.Windows.Forms.TextBox()
        Me.layoutPicture = New System.Windows.Forms.PictureBox()
        Me.cmbLayout = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.tabPageLinking = New System.Windows.Forms.TabPage()
        Me.chkSynchronizeViews = New System.Windows.Forms.CheckBox()
        Me.chkCenterViewAtMap = New System.Windows.Forms.CheckBox()
        Me.chkCenterMapAtView = New System.Windows.Forms.CheckBox()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.tabPageSaving = New System.Windows.Forms.TabPage()
        Me.cmbFieldBearing = New System.Windows.Forms.ComboBox()
        Me.cmbFieldY = New System.Windows.Forms.ComboBox()
        Me.cmbFieldX = New System.Windows.Forms.ComboBox()
        Me.cmbFieldElevation = New System.Windows.Forms.ComboBox()
        Me.cmbFieldHeight = New System.Windows.Forms.ComboBox()
        Me.cmbFieldDistance = New System.Windows.Forms.ComboBox()
        Me.cmbFieldArea = New System.Windows.Forms.ComboBox()
        Me.cmbTable = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.tabPageOverlays = New System.Windows.Forms.TabPage()
        Me.ListBoxOverlays = New System.Windows.Forms.ListBox()
        Me.lblTileOverlayLayername = New System.Windows.Forms.Label()
        Me.updFastObliqueOverlayNumPoints = New System.Windows.Forms.NumericUpDown()
        Me.lblFastObliqueOverlayNumPoints = New System.Windows.Forms.Label()
        Me.chkFastObliqueOverlay = New System.Windows.Forms.CheckBox()
        Me.btnBrowseIconCacheFolder = New System.Windows.Forms.Button()
        Me.txtCacheFolder = New System.Windows.Forms.TextBox()
        Me.lblCacheFolder = New System.Windows.Forms.Label()
        Me.chkOverlays = New System.Windows.Forms.CheckBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.tabPagePrinting.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.tabPageGeneral.SuspendLayout()
        Me.pnlLocalLib.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.pnlFentafenMivolor.SuspendLayout()
        Me.tabPageLayout.SuspendLayout()
        CType(Me.layoutPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageLinking.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.tabPageSaving.SuspendLayout()
        Me.tabPageOverlays.SuspendLayout()
        CType(Me.updFastObliqueOverlayNumPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkFootprint
        '
        Me.chkFootprint.AutoSize = True
        Me.chkFootprint.Location = New System.Drawing.Point(20, 16)
        Me.chkFootprint.Name = "chkFootprint"
        Me.chkFootprint.Size = New System.Drawing.Size(298, 17)
        Me.chkFootprint.TabIndex = 19
        Me.chkFootprint.Text = "Display image visible extent on linked mapping application"
        Me.chkFootprint.UseVisualStyleBackColor = True
        '
        'btnSelectProj
        '
        Me.btnSelectProj.Location = New System.Drawing.Point(433, 180)
        Me.btnSelectProj.Name = "btnSelectProj"
        Me.btnSelectProj.Size = New System.Drawing.Size(80, 23)
        Me.btnSelectProj.TabIndex = 24
        Me.btnSelectProj.Text = "Select..."
        Me.btnSelectProj.UseVisualStyleBackColor = True
        '
        'chkPrintDisplayResults
        '
        Me.chkPrintDisplayResults.AutoSize = True
        Me.chkPrintDisplayResults.Location = New System.Drawing.Point(21, 120)
        Me.chkPrintDisplayResults.Name = "chkPrintDisplayResults"
        Me.chkPrintDisplayResults.Size = New System.Drawing.Size(189, 17)
        Me.chkPrintDisplayResults.TabIndex = 2
        Me.chkPrintDisplayResults.Text = "Display Measurement Tool Results"
        Me.chkPrintDisplayResults.UseVisualStyleBackColor = True
        '
        'rdoLocationOther
        '
        Me.rdoLocationOther.AutoSize = True
        Me.rdoLocationOther.Checked = True
        Me.rdoLocationOther.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdoLocationOther.Location = New System.Drawing.Point(17, 43)
        Me.rdoLocationOther.Name = "rdoLocationOther"
        Me.rdoLocationOther.Size = New System.Drawing.Size(148, 17)
        Me.rdoLocationOther.TabIndex = 1
        Me.rdoLocationOther.TabStop = True
        Me.rdoLocationOther.Text = "in selected map projection"
        Me.rdoLocationOther.UseVisualStyleBackColor = True
        '
        'txtEPSGLink
        '
        Me.txtEPSGLink.Location = New System.Drawing.Point(34, 182)
        Me.txtEPSGLink.Name = "txtEPSGLink"
        Me.txtEPSGLink.ReadOnly = True
        Me.txtEPSGLink.Size = New System.Drawing.Size(393, 20)
        Me.txtEPSGLink.TabIndex = 23
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(17, 165)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(224, 13)
        Me.label6.TabIndex = 22
        Me.label6.Text = "Projection in the map of the linked application:"
        '
        'chkExtension
        '
        Me.chkExtension.AutoSize = True
        Me.chkExtension.Location = New System.Drawing.Point(20, 39)
        Me.chkExtension.Name = "chkExtension"
        Me.chkExtension.Size = New System.Drawing.Size(289, 17)
        Me.chkExtension.TabIndex = 20
        Me.chkExtension.Text = "Display image total extent on linked mapping application"
        Me.chkExtension.UseVisualStyleBackColor = True
        '
        'rdoLocationOriginal
        '
        Me.rdoLocationOriginal.AutoSize = True
        Me.rdoLocationOriginal.Location = New System.Drawing.Point(17, 20)
        Me.rdoLocationOriginal.Name = "rdoLocationOriginal"
        Me.rdoLocationOriginal.Size = New System.Drawing.Size(174, 17)
        Me.rdoLocationOriginal.TabIndex = 0
        Me.rdoLocationOriginal.TabStop = True
        Me.rdoLocationOriginal.Text = "in Spherical Mercator projection"
        Me.rdoLocationOriginal.UseVisualStyleBackColor = True
        '
        'chkPrintDisplayDate
        '
        Me.chkPrintDisplayDate.AutoSize = True
        Me.chkPrintDisplayDate.Location = New System.Drawing.Point(21, 87)
        Me.chkPrintDisplayDate.Name = "chkPrintDisplayDate"
        Me.chkPrintDisplayDate.Size = New System.Drawing.Size(111, 17)
        Me.chkPrintDisplayDate.TabIndex = 3
        Me.chkPrintDisplayDate.Text = "Display Shot Date"
        Me.chkPrintDisplayDate.UseVisualStyleBackColor = True
        '
        'chkPrintDisplayProperties
        '
        Me.chkPrintDisplayProperties.AutoSize = True
        Me.chkPrintDisplayProperties.Location = New System.Drawing.Point(21, 21)
        Me.chkPrintDisplayProperties.Name = "chkPrintDisplayProperties"
        Me.chkPrintDisplayProperties.Size = New System.Drawing.Size(142, 17)
        Me.chkPrintDisplayProperties.TabIndex = 0
        Me.chkPrintDisplayProperties.Text = "Display Image Properties"
        Me.chkPrintDisplayProperties.UseVisualStyleBackColor = True
        '
        'tabPagePrinting
        '
        Me.tabPagePrinting.Controls.Add(Me.chkPrintDisplayVisibleExtent)
        Me.tabPagePrinting.Controls.Add(Me.chkPrintDisplayDate)
        Me.tabPagePrinting.Controls.Add(Me.chkPrintDisplayResults)
        Me.tabPagePrinting.Controls.Add(Me.chkPrintDisplayProperties)
        Me.tabPagePrinting.Location = New System.Drawing.Point(4, 22)
        Me.tabPagePrinting.Name = "tabPagePrinting"
        Me.tabPagePrinting.Size = New System.Drawing.Size(546, 343)
        Me.tabPagePrinting.TabIndex = 6
        Me.tabPagePrinting.Text = "Printing"
        Me.tabPagePrinting.UseVisualStyleBackColor = True
        '
        'chkPrintDisplayVisibleExtent
        '
        Me.chkPrintDisplayVisibleExtent.AutoSize = True
        Me.chkPrintDisplayVisibleExtent.Location = New System.Drawing.Point(21, 54)
        Me.chkPrintDisplayVisibleExtent.Name = "chkPrintDisplayVisibleExtent"
        Me.chkPrintDisplayVisibleExtent.Size = New System.Drawing.Size(158, 17)
        Me.chkPrintDisplayVisibleExtent.TabIndex = 4
        Me.chkPrintDisplayVisibleExtent.Text = "Display Image Visible Extent"
        Me.chkPrintDisplayVisibleExtent.UseVisualStyleBackColor = True
        '
        'tabControl1
        '
        Me.tabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabControl1.Controls.Add(Me.tabPageGeneral)
        Me.tabControl1.Controls.Add(Me.tabPageLayout)
        Me.tabControl1.Controls.Add(Me.tabPageLinking)
        Me.tabControl1.Controls.Add(Me.tabPagePrinting)
        Me.tabControl1.Controls.Add(Me.tabPageSaving)
        Me.tabControl1.Controls.Add(Me.tabPageOverlays)
        Me.tabControl1.Location = New System.Drawing.Point(5, 4)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 0
        Me.tabControl1.Size = New System.Drawing.Size(554, 369)
        Me.tabControl1.TabIndex = 24
        '
        'tabPageGeneral
        '
        Me.tabPageGeneral.Controls.Add(Me.pnlLocalLib)
        Me.tabPageGeneral.Controls.Add(Me.lblDataSource)
        Me.tabPageGeneral.Controls.Add(Me.cmdDataMode)
        Me.tabPageGeneral.Controls.Add(Me.txtBaseLayerPriority)
        Me.tabPageGeneral.Controls.Add(Me.lblBaseLayerPriority)
        Me.tabPageGeneral.Controls.Add(Me.btnDeleteCache)
        Me.tabPageGeneral.Controls.Add(Me.btnProxySettings)
        Me.tabPageGeneral.Controls.Add(Me.Label5)
        Me.tabPageGeneral.Controls.Add(Me.cmbLogLevel)
        Me.tabPageGeneral.Controls.Add(Me.cmbLanguage)
        Me.tabPageGeneral.Controls.Add(Me.label9)
        Me.tabPageGeneral.Controls.Add(Me.groupBox1)
        Me.tabPageGeneral.Controls.Add(Me.pnlFentafenMivolor)
        Me.tabPageGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabPageGeneral.Name = "tabPageGeneral"
        Me.tabPageGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageGeneral.Size = New System.Drawing.Size(546, 343)
        Me.tabPageGeneral.TabIndex = 0
        Me.tabPageGeneral.Text = "General"
        Me.tabPageGeneral.UseVisualStyleBackColor = True
        '
        'pnlLocalLib
        '
        Me.pnlLocalLib.AutoScroll = True
        Me.pnlLocalLib.Controls.Add(Me.licensFilesControl)
        Me.pnlLocalLib.Controls.Add(Me.fentafenLibsControls)
        Me.pnlLocalLib.Location = New System.Drawing.Point(6, 33)
        Me.pnlLocalLib.Name = "pnlLocalLib"
        Me.pnlLocalLib.Size = New System.Drawing.Size(537, 155)
        Me.pnlLocalLib.TabIndex = 36
        Me.pnlLocalLib.Visible = False
        '
        'licensFilesControl
        '
        Me.licensFilesControl.AutoSize = True
        Me.licensFilesControl.Location = New System.Drawing.Point(267, 3)
        Me.licensFilesControl.Name = "licensFilesControl"
        Me.licensFilesControl.SelectionMode = Mivolor20.SelectionMode.File
        Me.licensFilesControl.Size = New System.Drawing.Size(245, 82)
        Me.licensFilesControl.TabIndex = 0
        Me.licensFilesControl.Title = "Licenses"
        '
        'fentafenLibsControls
        '
        Me.fentafenLibsControls.AutoSize = True
        Me.fentafenLibsControls.Location = New System.Drawing.Point(2, 3)
        Me.fentafenLibsControls.Name = "fentafenLibsControls"
        Me.fentafenLibsControls.SelectionMode = Mivolor20.SelectionMode.Folder
        Me.fentafenLibsControls.Size = New System.Drawing.Size(245, 82)
        Me.fentafenLibsControls.TabIndex = 0
        Me.fentafenLibsControls.Title = "Fentafen libraries"
        '
        'lblDataSource
        '
        Me.lblDataSource.AutoSize = True
        Me.lblDataSource.Location = New System.Drawing.Point(15, 9)
        Me.lblDataSource.Name = "lblDataSource"
        Me.lblDataSource.Size = New System.Drawing.Size(68, 13)
        Me.lblDataSource.TabIndex = 37
        Me.lblDataSource.Text = "Data source:"
        '
        'cmdDataMode
        '
        Me.cmdDataMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdDataMode.FormattingEnabled = True
        Me.cmdDataMode.Items.AddRange(New Object() {"FentafenMIVOLOR", "Fentafen Library"})
        Me.cmdDataMode.Location = New System.Drawing.Point(132, 6)
        Me.cmdDataMode.Name = "cmdDataMode"
        Me.cmdDataMode.Size = New System.Drawing.Size(121, 21)
        Me.cmdDataMode.TabIndex = 34
        '
        'txtBaseLayerPriority
        '
        Me.txtBaseLayerPriority.Location = New System.Drawing.Point(6, 212)
        Me.txtBaseLayerPriority.Name = "txtBaseLayerPriority"
        Me.txtBaseLayerPriority.Size = New System.Drawing.Size(519, 20)
        Me.txtBaseLayerPriority.TabIndex = 33
        Me.txtBaseLayerPriority.Text = "pictometry,countryortho,satellite"
        '
        'lblBaseLayerPriority
        '
        Me.lblBaseLayerPriority.AutoSize = True
        Me.lblBaseLayerPriority.Location = New System.Drawing.Point(7, 191)
        Me.lblBaseLayerPriority.Name = "lblBaseLayerPriority"
        Me.lblBaseLayerPriority.Size = New System.Drawing.Size(89, 13)
        Me.lblBaseLayerPriority.TabIndex = 32
        Me.lblBaseLayerPriority.Text = "Baselayer priority:"
        '
        'btnDeleteCache
        '
        Me.btnDeleteCache.Location = New System.Drawing.Point(6, 314)
        Me.btnDeleteCache.Name = "btnDeleteCache"
        Me.btnDeleteCache.Size = New System.Drawing.Size(148, 23)
        Me.btnDeleteCache.TabIndex = 31
        Me.btnDeleteCache.Text = "Delete cache"
        Me.btnDeleteCache.UseVisualStyleBackColor = True
        '
        'btnProxySettings
        '
        Me.btnProxySettings.Location = New System.Drawing.Point(160, 314)
        Me.btnProxySettings.Name = "btnProxySettings"
        Me.btnProxySettings.Size = New System.Drawing.Size(148, 23)
        Me.btnProxySettings.TabIndex = 30
        Me.btnProxySettings.Text = "Proxy settings..."
        Me.btnProxySettings.UseVisualStyleBackColor = True
        Me.btnProxySettings.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(371, 235)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Log level :"
        '
        'cmbLogLevel
        '
        Me.cmbLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLogLevel.FormattingEnabled = True
        Me.cmbLogLevel.Items.AddRange(New Object() {"None", "Information", "Warning", "Error"})
        Me.cmbLogLevel.Location = New System.Drawing.Point(373, 254)
        Me.cmbLogLevel.Name = "cmbLogLevel"
        Me.cmbLogLevel.Size = New System.Drawing.Size(149, 21)
        Me.cmbLogLevel.TabIndex = 28
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Items.AddRange(New Object() {"English", "Español", "Deutsch", "Français", "Italiano", "Nederlands", "Portugués", "Dansk", "Norsk", "Suomi", "Româna"})
        Me.cmbLanguage.Location = New System.Drawing.Point(160, 256)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(178, 21)
        Me.cmbLanguage.TabIndex = 22
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(157, 235)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(134, 13)
        Me.label9.TabIndex = 21
        Me.label9.Text = "Select interface language :"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.rdoFeet)
        Me.groupBox1.Controls.Add(Me.rdoMeters)
        Me.groupBox1.Location = New System.Drawing.Point(6, 235)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(102, 73)
        Me.groupBox1.TabIndex = 17
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Units"
        '
        'rdoFeet
        '
        Me.rdoFeet.AutoSize = True
        Me.rdoFeet.Location = New System.Drawing.Point(15, 44)
        Me.rdoFeet.Name = "rdoFeet"
        Me.rdoFeet.Size = New System.Drawing.Size(46, 17)
        Me.rdoFeet.TabIndex = 1
        Me.rdoFeet.Text = "Feet"
        Me.rdoFeet.UseVisualStyleBackColor = True
        '
        'rdoMeters
        '
        Me.rdoMeters.AutoSize = True
        Me.rdoMeters.Checked = True
        Me.rdoMeters.Location = New System.Drawing.Point(16, 21)
        Me.rdoMeters.Name = "rdoMeters"
        Me.rdoMeters.Size = New System.Drawing.Size(57, 17)
        Me.rdoMeters.TabIndex = 0
        Me.rdoMeters.TabStop = True
        Me.rdoMeters.Text = "Meters"
        Me.rdoMeters.UseVisualStyleBackColor = True
        '
        'pnlFentafenMivolor
        '
        Me.pnlFentafenMivolor.Controls.Add(Me.Label2)
        Me.pnlFentafenMivolor.Controls.Add(Me.label1)
        Me.pnlFentafenMivolor.Controls.Add(Me.txtLicense)
        Me.pnlFentafenMivolor.Controls.Add(Me.txtMivolorServer)
        Me.pnlFentafenMivolor.Location = New System.Drawing.Point(12, 33)
        Me.pnlFentafenMivolor.Name = "pnlFentafenMivolor"
        Me.pnlFentafenMivolor.Size = New System.Drawing.Size(528, 96)
        Me.pnlFentafenMivolor.TabIndex = 35
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "FentafenMIVOLOR server:"
        Me.Label2.Visible = False
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 3)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(62, 13)
        Me.label1.TabIndex = 14
        Me.label1.Text = "User token:"
        '
        'txtLicense
        '
        Me.txtLicense.Location = New System.Drawing.Point(2, 24)
        Me.txtLicense.Name = "txtLicense"
        Me.txtLicense.Size = New System.Drawing.Size(519, 20)
        Me.txtLicense.TabIndex = 15
        '
        'txtMivolorServer
        '
        Me.txtMivolorServer.Location = New System.Drawing.Point(2, 68)
        Me.txtMivolorServer.Name = "txtMivolorServer"
        Me.txtMivolorServer.Size = New System.Drawing.Size(519, 20)
        Me.txtMivolorServer.TabIndex = 27
        Me.txtMivolorServer.Text = "imagery.example"
        Me.txtMivolorServer.Visible = False
        '
        'tabPageLayout
        '
        Me.tabPageLayout.Controls.Add(Me.txtYear5)
        Me.tabPageLayout.Controls.Add(Me.txtYear4)
        Me.tabPageLayout.Controls.Add(Me.txtYear3)
        Me.tabPageLayout.Controls.Add(Me.txtYear2)
        Me.tabPageLayout.Controls.Add(Me.txtYear1)
        Me.tabPageLayout.Controls.Add(Me.layoutPicture)
        Me.tabPageLayout.Controls.Add(Me.cmbLayout)
        Me.tabPageLayout.Controls.Add(Me.Label4)
        Me.tabPageLayout.Controls.Add(Me.Label3)
        Me.tabPageLayout.Controls.Add(Me.Label26)
        Me.tabPageLayout.Location = New System.Drawing.Point(4, 22)
        Me.tabPageLayout.Name = "tabPageLayout"
        Me.tabPageLayout.Size = New System.Drawing.Size(546, 343)
        Me.tabPageLayout.TabIndex = 8
        Me.tabPageLayout.Text = "Layout"
        Me.tabPageLayout.UseVisualStyleBackColor = True
        '
        'txtYear5
        '
        Me.txtYear5.Location = New System.Drawing.Point(290, 204)
        Me.txtYear5.Name = "txtYear5"
        Me.txtYear5.Size = New System.Drawing.Size(108, 20)
        Me.txtYear5.TabIndex = 26
        '
        'txtYear4
        '
        Me.txtYear4.Location = New System.Drawing.Point(289, 114)
        Me.txtYear4.Name = "txtYear4"
        Me.txtYear4.Size = New System.Drawing.Size(108, 20)
        Me.txtYear4.TabIndex = 25
        '
        'txtYear3
        '
        Me.txtYear3.Location = New System.Drawing.Point(156, 151)
        Me.txtYear3.Name = "txtYear3"
        Me.txtYear3.Size = New System.Drawing.Size(108, 20)
        Me.txtYear3.TabIndex = 24
        '
        'txtYear2
        '
        Me.txtYear2.Location = New System.Drawing.Point(29, 208)
        Me.txtYear2.Name = "txtYear2"
        Me.txtYear2.Size = New System.Drawing.Size(108, 20)
        Me.txtYear2.TabIndex = 23
        '
        'txtYear1
        '
        Me.txtYear1.Location = New System.Drawing.Point(28, 117)
        Me.txtYear1.Name = "txtYear1"
        Me.txtYear1.Size = New System.Drawing.Size(108, 20)
        Me.txtYear1.TabIndex = 22
        '
        'layoutPicture
        '
        Me.layoutPicture.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.layoutPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.layoutPicture.Location = New System.Drawing.Point(21, 50)
        Me.layoutPicture.Name = "layoutPicture"
        Me.layoutPicture.Size = New System.Drawing.Size(387, 231)
        Me.layoutPicture.TabIndex = 16
        Me.layoutPicture.TabStop = False
        '
        'cmbLayout
        '
        Me.cmbLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLayout.FormattingEnabled = True
        Me.cmbLayout.Items.AddRange(New Object() {"Single view", "Dual view", "Three views", "Four views", "Penta view"})
        Me.cmbLayout.Location = New System.Drawing.Point(242, 13)
        Me.cmbLayout.Name = "cmbLayout"
        Me.cmbLayout.Size = New System.Drawing.Size(171, 21)
        Me.cmbLayout.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(478, 284)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Main view"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(465, 286)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 10)
        Me.Label3.TabIndex = 13
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(13, 15)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(215, 13)
        Me.Label26.TabIndex = 12
        Me.Label26.Text = "Layout of the views and year for the images:"
        '
        'tabPageLinking
        '
        Me.tabPageLinking.Controls.Add(Me.chkSynchronizeViews)
        Me.tabPageLinking.Controls.Add(Me.chkCenterViewAtMap)
        Me.tabPageLinking.Controls.Add(Me.chkCenterMapAtView)
        Me.tabPageLinking.Controls.Add(Me.groupBox2)
        Me.tabPageLinking.Controls.Add(Me.btnSelectProj)
        Me.tabPageLinking.Controls.Add(Me.txtEPSGLink)
        Me.tabPageLinking.Controls.Add(Me.label6)
        Me.tabPageLinking.Controls.Add(Me.chkExtension)
        Me.tabPageLinking.Controls.Add(Me.chkFootprint)
        Me.tabPageLinking.Location = New System.Drawing.Point(4, 22)
        Me.tabPageLinking.Name = "tabPageLinking"
        Me.tabPageLinking.Size = New System.Drawing.Size(546, 343)
        Me.tabPageLinking.TabIndex = 4
        Me.tabPageLinking.Text = "Linking"
        Me.tabPageLinking.UseVisualStyleBackColor = True
        '
        'chkSynchronizeViews
        '
        Me.chkSynchronizeViews.AutoSize = True
        Me.chkSynchronizeViews.Location = New System.Drawing.Point(20, 126)
        Me.chkSynchronizeViews.Name = "chkSynchronizeViews"
        Me.chkSynchronizeViews.Size = New System.Drawing.Size(127, 17)
        Me.chkSynchronizeViews.TabIndex = 29
        Me.chkSynchronizeViews.Text = "Synchronize all views"
        Me.chkSynchronizeViews.UseVisualStyleBackColor = True
        Me.chkSynchronizeViews.Visible = False
        '
        'chkCenterViewAtMap
        '
        Me.chkCenterViewAtMap.AutoSize = True
        Me.chkCenterViewAtMap.Location = New System.Drawing.Point(20, 103)
        Me.chkCenterViewAtMap.Name = "chkCenterViewAtMap"
        Me.chkCenterViewAtMap.Size = New System.Drawing.Size(186, 17)
        Me.chkCenterViewAtMap.TabIndex = 28
        Me.chkCenterViewAtMap.Text = "Center views at linked map center"
        Me.chkCenterViewAtMap.UseVisualStyleBackColor = True
        '
        'chkCenterMapAtView
        '
        Me.chkCenterMapAtView.AutoSize = True
        Me.chkCenterMapAtView.Location = New System.Drawing.Point(20, 80)
        Me.chkCenterMapAtView.Name = "chkCenterMapAtView"
        Me.chkCenterMapAtView.Size = New System.Drawing.Size(206, 17)
        Me.chkCenterMapAtView.TabIndex = 27
        Me.chkCenterMapAtView.Text = "Center linked map at main view center"
        Me.chkCenterMapAtView.UseVisualStyleBackColor = True
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.rdoLocationOther)
        Me.groupBox2.Controls.Add(Me.rdoLocationOriginal)
        Me.groupBox2.Location = New System.Drawing.Point(25, 211)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(487, 74)
        Me.groupBox2.TabIndex = 25
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Save location measurements"
        '
        'tabPageSaving
        '
        Me.tabPageSaving.Controls.Add(Me.cmbFieldBearing)
        Me.tabPageSaving.Controls.Add(Me.cmbFieldY)
        Me.tabPageSaving.Controls.Add(Me.cmbFieldX)
        Me.tabPageSaving.Controls.Add(Me.cmbFieldElevation)
        Me.tabPageSaving.Controls.Add(Me.cmbFieldHeight)
        Me.tabPageSaving.Controls.Add(Me.cmbFieldDistance)
        Me.tabPageSaving.Controls.Add(Me.cmbFieldArea)
        Me.tabPageSaving.Controls.Add(Me.cmbTable)
        Me.tabPageSaving.Controls.Add(Me.Label20)
        Me.tabPageSaving.Controls.Add(Me.Label19)
        Me.tabPageSaving.Controls.Add(Me.Label18)
        Me.tabPageSaving.Controls.Add(Me.Label17)
        Me.tabPageSaving.Controls.Add(Me.Label16)
        Me.tabPageSaving.Controls.Add(Me.Label15)
        Me.tabPageSaving.Controls.Add(Me.Label14)
        Me.tabPageSaving.Controls.Add(Me.Label13)
        Me.tabPageSaving.Controls.Add(Me.Label12)
        Me.tabPageSaving.Location = New System.Drawing.Point(4, 22)
        Me.tabPageSaving.Name = "tabPageSaving"
        Me.tabPageSaving.Size = New System.Drawing.Size(546, 343)
        Me.tabPageSaving.TabIndex = 7
        Me.tabPageSaving.Text = "Saving"
        Me.tabPageSaving.UseVisualStyleBackColor = True
        '
        'cmbFieldBearing
        '
        Me.cmbFieldBearing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldBearing.FormattingEnabled = True
        Me.cmbFieldBearing.Location = New System.Drawing.Point(203, 238)
        Me.cmbFieldBearing.Name = "cmbFieldBearing"
        Me.cmbFieldBearing.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldBearing.TabIndex = 16
        '
        'cmbFieldY
        '
        Me.cmbFieldY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldY.FormattingEnabled = True
        Me.cmbFieldY.Location = New System.Drawing.Point(203, 211)
        Me.cmbFieldY.Name = "cmbFieldY"
        Me.cmbFieldY.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldY.TabIndex = 15
        '
        'cmbFieldX
        '
        Me.cmbFieldX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldX.FormattingEnabled = True
        Me.cmbFieldX.Location = New System.Drawing.Point(203, 184)
        Me.cmbFieldX.Name = "cmbFieldX"
        Me.cmbFieldX.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldX.TabIndex = 14
        '
        'cmbFieldElevation
        '
        Me.cmbFieldElevation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldElevation.FormattingEnabled = True
        Me.cmbFieldElevation.Location = New System.Drawing.Point(203, 157)
        Me.cmbFieldElevation.Name = "cmbFieldElevation"
        Me.cmbFieldElevation.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldElevation.TabIndex = 13
        '
        'cmbFieldHeight
        '
        Me.cmbFieldHeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldHeight.FormattingEnabled = True
        Me.cmbFieldHeight.Location = New System.Drawing.Point(203, 131)
        Me.cmbFieldHeight.Name = "cmbFieldHeight"
        Me.cmbFieldHeight.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldHeight.TabIndex = 12
        '
        'cmbFieldDistance
        '
        Me.cmbFieldDistance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldDistance.FormattingEnabled = True
        Me.cmbFieldDistance.Location = New System.Drawing.Point(203, 104)
        Me.cmbFieldDistance.Name = "cmbFieldDistance"
        Me.cmbFieldDistance.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldDistance.TabIndex = 11
        '
        'cmbFieldArea
        '
        Me.cmbFieldArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldArea.FormattingEnabled = True
        Me.cmbFieldArea.Location = New System.Drawing.Point(203, 77)
        Me.cmbFieldArea.Name = "cmbFieldArea"
        Me.cmbFieldArea.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldArea.TabIndex = 10
        '
        'cmbTable
        '
        Me.cmbTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTable.FormattingEnabled = True
        Me.cmbTable.Location = New System.Drawing.Point(203, 50)
        Me.cmbTable.Name = "cmbTable"
        Me.cmbTable.Size = New System.Drawing.Size(264, 21)
        Me.cmbTable.TabIndex = 9
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(25, 241)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(103, 13)
        Me.Label20.TabIndex = 8
        Me.Label20.Text = "Column for bearings:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(25, 214)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(105, 13)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "Column for Y coords:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(25, 187)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(105, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Column for X coords:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(25, 160)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(111, 13)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Column for elevations:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(25, 134)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(97, 13)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Column for heights:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(25, 107)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(108, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Column for distances:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(25, 80)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(89, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Column for areas:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(25, 53)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(37, 13)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Table:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(25, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(166, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Options for saving measurements:"
        '
        'tabPageOverlays
        '
        Me.tabPageOverlays.Controls.Add(Me.ListBoxOverlays)
        Me.tabPageOverlays.Controls.Add(Me.lblTileOverlayLayername)
        Me.tabPageOverlays.Controls.Add(Me.updFastObliqueOverlayNumPoints)
        Me.tabPageOverlays.Controls.Add(Me.lblFastObliqueOverlayNumPoints)
        Me.tabPageOverlays.Controls.Add(Me.chkFastObliqueOverlay)
        Me.tabPageOverlays.Controls.Add(Me.btnBrowseIconCacheFolder)
        Me.tabPageOverlays.Controls.Add(Me.txtCacheFolder)
        Me.tabPageOverlays.Controls.Add(Me.lblCacheFolder)
        Me.tabPageOverlays.Controls.Add(Me.chkOverlays)
        Me.tabPageOverlays.Location = New System.Drawing.Point(4, 22)
        Me.tabPageOverlays.Name = "tabPageOverlays"
        Me.tabPageOverlays.Size = New System.Drawing.Size(546, 343)
        Me.tabPageOverlays.TabIndex = 9
        Me.tabPageOverlays.Text = "Overlays"
        Me.tabPageOverlays.UseVisualStyleBackColor = True
        '
        'ListBoxOverlays
        '
        Me.ListBoxOverlays.FormattingEnabled = True
        Me.ListBoxOverlays.Location = New System.Drawing.Point(35, 120)
        Me.ListBoxOverlays.Name = "ListBoxOverlays"
        Me.ListBoxOverlays.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ListBoxOverlays.Size = New System.Drawing.Size(410, 121)
        Me.ListBoxOverlays.TabIndex = 32
        '
        'lblTileOverlayLayername
        '
        Me.lblTileOverlayLayername.AutoSize = True
        Me.lblTileOverlayLayername.Location = New System.Drawing.Point(10, 104)
        Me.lblTileOverlayLayername.Name = "lblTileOverlayLayername"
        Me.lblTileOverlayLayername.Size = New System.Drawing.Size(156, 13)
        Me.lblTileOverlayLayername.TabIndex = 31
        Me.lblTileOverlayLayername.Text = "Tile layer to overlay from server:"
        '
        'updFastObliqueOverlayNumPoints
        '
        Me.updFastObliqueOverlayNumPoints.Location = New System.Drawing.Point(130, 74)
        Me.updFastObliqueOverlayNumPoints.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.updFastObliqueOverlayNumPoints.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.updFastObliqueOverlayNumPoints.Name = "updFastObliqueOverlayNumPoints"
        Me.updFastObliqueOverlayNumPoints.Size = New System.Drawing.Size(58, 20)
        Me.updFastObliqueOverlayNumPoints.TabIndex = 30
        Me.updFastObliqueOverlayNumPoints.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblFastObliqueOverlayNumPoints
        '
        Me.lblFastObliqueOverlayNumPoints.AutoSize = True
        Me.lblFastObliqueOverlayNumPoints.Location = New System.Drawing.Point(10, 76)
        Me.lblFastObliqueOverlayNumPoints.Name = "lblFastObliqueOverlayNumPoints"
        Me.lblFastObliqueOverlayNumPoints.Size = New System.Drawing.Size(114, 13)
        Me.lblFastObliqueOverlayNumPoints.TabIndex = 29
        Me.lblFastObliqueOverlayNumPoints.Text = "Points for interpolation:"
        '
        'chkFastObliqueOverlay
        '
        Me.chkFastObliqueOverlay.AutoSize = True
        Me.chkFastObliqueOverlay.Checked = True
        Me.chkFastObliqueOverlay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFastObliqueOverlay.Location = New System.Drawing.Point(13, 47)
        Me.chkFastObliqueOverlay.Name = "chkFastObliqueOverlay"
        Me.chkFastObliqueOverlay.Size = New System.Drawing.Size(222, 17)
        Me.chkFastObliqueOverlay.TabIndex = 28
        Me.chkFastObliqueOverlay.Text = "Faster oblique overlays using interpolation"
        Me.chkFastObliqueOverlay.UseVisualStyleBackColor = True
        Me.chkFastObliqueOverlay.Visible = False
        '
        'btnBrowseIconCacheFolder
        '
        Me.btnBrowseIconCacheFolder.Location = New System.Drawing.Point(452, 272)
        Me.btnBrowseIconCacheFolder.Name = "btnBrowseIconCacheFolder"
        Me.btnBrowseIconCacheFolder.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseIconCacheFolder.TabIndex = 27
        Me.btnBrowseIconCacheFolder.Text = "Browse..."
        Me.btnBrowseIconCacheFolder.UseVisualStyleBackColor = True
        Me.btnBrowseIconCacheFolder.Visible = False
        '
        'txtCacheFolder
        '
        Me.txtCacheFolder.Location = New System.Drawing.Point(35, 274)
        Me.txtCacheFolder.Name = "txtCacheFolder"
        Me.txtCacheFolder.Size = New System.Drawing.Size(411, 20)
        Me.txtCacheFolder.TabIndex = 26
        Me.txtCacheFolder.Visible = False
        '
        'lblCacheFolder
        '
        Me.lblCacheFolder.AutoSize = True
        Me.lblCacheFolder.Location = New System.Drawing.Point(10, 258)
        Me.lblCacheFolder.Name = "lblCacheFolder"
        Me.lblCacheFolder.Size = New System.Drawing.Size(193, 13)
        Me.lblCacheFolder.TabIndex = 1
        Me.lblCacheFolder.Text = "Cache folder to store temporary images:"
        Me.lblCacheFolder.Visible = False
        '
        'chkOverlays
        '
        Me.chkOverlays.AutoSize = True
        Me.chkOverlays.Location = New System.Drawing.Point(13, 15)
        Me.chkOverlays.Name = "chkOverlays"
        Me.chkOverlays.Size = New System.Drawing.Size(251, 17)
        Me.chkOverlays.TabIndex = 0
        Me.chkOverlays.Text = "Overlay vector layers over FentafenMIVOLOR imagery"
        Me.chkOverlays.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(480, 379)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 23
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(399, 379)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(86, 379)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 26
        Me.cmdSave.Text = "Save..."
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.Location = New System.Drawing.Point(5, 379)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(75, 23)
        Me.cmdOpen.TabIndex = 25
        Me.cmdOpen.Text = "Open..."
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'OptionsForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(564, 414)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.tabControl1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.tabPagePrinting.ResumeLayout(False)
        Me.tabPagePrinting.PerformLayout()
        Me.tabControl1.ResumeLayout(False)
        Me.tabPageGeneral.ResumeLayout(False)
        Me.tabPageGeneral.PerformLayout()
        Me.pnlLocalLib.ResumeLayout(False)
        Me.pnlLocalLib.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.pnlFentafenMivolor.ResumeLayout(False)
        Me.pnlFentafenMivolor.PerformLayout()
        Me.tabPageLayout.ResumeLayout(False)
        Me.tabPageLayout.PerformLayout()
        CType(Me.layoutPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageLinking.ResumeLayout(False)
        Me.tabPageLinking.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.tabPageSaving.ResumeLayout(False)
        Me.tabPageSaving.PerformLayout()
        Me.tabPageOverlays.ResumeLayout(False)
        Me.tabPageOverlays.PerformLayout()
        CType(Me.updFastObliqueOverlayNumPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chkFootprint As CheckBox
    Private WithEvents btnSelectProj As Button
    Private WithEvents chkPrintDisplayResults As CheckBox
    Private WithEvents rdoLocationOther As RadioButton
    Private WithEvents txtEPSGLink As TextBox
    Private WithEvents label6 As Label
    Private WithEvents chkExtension As CheckBox
    Private WithEvents rdoLocationOriginal As RadioButton
    Private WithEvents chkPrintDisplayDate As CheckBox
    Private WithEvents chkPrintDisplayProperties As CheckBox
    Private WithEvents tabPagePrinting As TabPage
    Private WithEvents tabControl1 As TabControl
    Private WithEvents tabPageGeneral As TabPage
    Private WithEvents cmbLanguage As ComboBox
    Private WithEvents label9 As Label
    Private WithEvents groupBox1 As GroupBox
    Private WithEvents rdoFeet As RadioButton
    Private WithEvents rdoMeters As RadioButton
    Private WithEvents txtLicense As TextBox
    Private WithEvents label1 As Label
    Private WithEvents tabPageLinking As TabPage
    Private WithEvents groupBox2 As GroupBox
    Private WithEvents cmdCancel As Button
    Private WithEvents cmdOK As Button
    Private WithEvents tabPageLayout As TabPage
    Private WithEvents tabPageSaving As TabPage
    Private WithEvents Label16 As Label
    Private WithEvents Label15 As Label
    Private WithEvents Label14 As Label
    Private WithEvents Label13 As Label
    Private WithEvents Label12 As Label
    Private WithEvents Label20 As Label
    Private WithEvents Label19 As Label
    Private WithEvents Label18 As Label
    Private WithEvents Label17 As Label
    Private WithEvents cmbFieldElevation As ComboBox
    Private WithEvents cmbFieldHeight As ComboBox
    Private WithEvents cmbFieldDistance As ComboBox
    Private WithEvents cmbFieldArea As ComboBox
    Private WithEvents cmbTable As ComboBox
    Private WithEvents cmbFieldBearing As ComboBox
    Private WithEvents cmbFieldY As ComboBox
    Private WithEvents cmbFieldX As ComboBox
    Private WithEvents cmdSave As Button
    Private WithEvents cmdOpen As Button
    Private WithEvents Label26 As Label
    Private WithEvents chkPrintDisplayVisibleExtent As CheckBox
    Friend WithEvents tabPageOverlays As TabPage
    Friend WithEvents lblCacheFolder As Label
    Friend WithEvents chkOverlays As CheckBox
    Private WithEvents btnBrowseIconCacheFolder As Button
    Private WithEvents txtCacheFolder As TextBox
    Private WithEvents txtMivolorServer As TextBox
    Private WithEvents Label2 As Label
    Private WithEvents chkCenterMapAtView As CheckBox
    Private WithEvents chkCenterViewAtMap As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Private WithEvents chkSynchronizeViews As CheckBox
    Friend WithEvents layoutPicture As PictureBox
    Friend WithEvents cmbLayout As ComboBox
    Private WithEvents Label5 As Label
    Private WithEvents cmbLogLevel As ComboBox
    Friend WithEvents txtYear5 As TextBox
    Friend WithEvents txtYear4 As TextBox
    Friend WithEvents txtYear3 As TextBox
    Friend WithEvents txtYear2 As TextBox
    Friend WithEvents txtYear1 As TextBox
    Private WithEvents btnProxySettings As Button
    Private WithEvents btnDeleteCache As Button
    Friend WithEvents chkFastObliqueOverlay As CheckBox
    Friend WithEvents updFastObliqueOverlayNumPoints As NumericUpDown
    Friend WithEvents lblFastObliqueOverlayNumPoints As Label
    Friend WithEvents lblTileOverlayLayername As Label
    Private WithEvents txtBaseLayerPriority As TextBox
    Private WithEvents lblBaseLayerPriority As Label
    Friend WithEvents ListBoxOverlays As ListBox
    Friend WithEvents cmdDataMode As ComboBox
    Friend WithEvents pnlFentafenMivolor As Panel
    Friend WithEvents pnlLocalLib As Panel
    Friend WithEvents lblDataSource As Label
    Friend WithEvents licensFilesControl As MultiFileBrowserControl
    Friend WithEvents fentafenLibsControls As MultiFileBrowserControl
End Class
