<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewFrame
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolStripStatusMeasure = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusProperties = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtImageProperties = New System.Windows.Forms.TextBox()
        Me.mapContainer = New System.Windows.Forms.Panel()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusProgress, Me.toolStripStatusMeasure, Me.ToolStripStatusProperties})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 255)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.ShowItemToolTips = True
        Me.StatusStrip1.Size = New System.Drawing.Size(379, 25)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusProgress
        '
        Me.ToolStripStatusProgress.AutoToolTip = True
        Me.ToolStripStatusProgress.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusProgress.Name = "ToolStripStatusProgress"
        Me.ToolStripStatusProgress.Size = New System.Drawing.Size(344, 20)
        Me.ToolStripStatusProgress.Spring = True
        Me.ToolStripStatusProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolStripStatusMeasure
        '
        Me.toolStripStatusMeasure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.toolStripStatusMeasure.Name = "toolStripStatusMeasure"
        Me.toolStripStatusMeasure.Size = New System.Drawing.Size(0, 20)
        Me.toolStripStatusMeasure.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripStatusProperties
        '
        Me.ToolStripStatusProperties.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ToolStripStatusProperties.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.ToolStripStatusProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusProperties.Image = My.Resources.Resources.Properties
        Me.ToolStripStatusProperties.Name = "ToolStripStatusProperties"
        Me.ToolStripStatusProperties.Size = New System.Drawing.Size(20, 20)
        '
        'txtImageProperties
        '
        Me.txtImageProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImageProperties.BackColor = System.Drawing.SystemColors.Info
        Me.txtImageProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImageProperties.CausesValidation = False
        Me.txtImageProperties.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImageProperties.Location = New System.Drawing.Point(26, 99)
        Me.txtImageProperties.Multiline = True
        Me.txtImageProperties.Name = "txtImageProperties"
        Me.txtImageProperties.ReadOnly = True
        Me.txtImageProperties.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtImageProperties.Size = New System.Drawing.Size(335, 156)
        Me.txtImageProperties.TabIndex = 3
        Me.txtImageProperties.Visible = False
        '
        'mapContainer
        '
        Me.mapContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mapContainer.Location = New System.Drawing.Point(0, 0)
        Me.mapContainer.Name = "mapContainer"
        Me.mapContainer.Size = New System.Drawing.Size(379, 255)
        Me.mapContainer.TabIndex = 4
        '
        'ViewFrame
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtImageProperties)
        Me.Controls.Add(Me.mapContainer)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "ViewFrame"
        Me.Size = New System.Drawing.Size(379, 280)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents toolStripStatusMeasure As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusProperties As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtImageProperties As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripStatusProgress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mapContainer As System.Windows.Forms.Panel

End Class
