<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChart))
        Me.mapLegendMain = New ActualMap.Windows.Legend
        Me.mapMain = New ActualMap.Windows.Map
        Me.toolBar = New System.Windows.Forms.ToolBar
        Me.sep = New System.Windows.Forms.ToolBarButton
        Me.zoomFull = New System.Windows.Forms.ToolBarButton
        Me.panTool = New System.Windows.Forms.ToolBarButton
        Me.centerTool = New System.Windows.Forms.ToolBarButton
        Me.distanceTool = New System.Windows.Forms.ToolBarButton
        Me.toolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.clearShapes = New System.Windows.Forms.ToolBarButton
        Me.Sep2 = New System.Windows.Forms.ToolBarButton
        Me.toolImages = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.statusPosition = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusZoom = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusDistance = New System.Windows.Forms.ToolStripStatusLabel
        Me.statusDisclaimer = New System.Windows.Forms.ToolStripStatusLabel
        Me.utbZoom = New Infragistics.Win.UltraWinEditors.UltraTrackBar
        Me.lblChartUseTip = New System.Windows.Forms.Label
        Me.tmrTips = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mapLegendMain
        '
        Me.mapLegendMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mapLegendMain.IconHeight = 16
        Me.mapLegendMain.IconWidth = 20
        Me.mapLegendMain.Location = New System.Drawing.Point(889, -1)
        Me.mapLegendMain.Name = "mapLegendMain"
        Me.mapLegendMain.Size = New System.Drawing.Size(150, 431)
        Me.mapLegendMain.TabIndex = 0
        '
        'mapMain
        '
        Me.mapMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mapMain.BackColor = System.Drawing.Color.White
        Me.mapMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.mapMain.FontQuality = ActualMap.FontQuality.Standard
        Me.mapMain.Location = New System.Drawing.Point(0, 33)
        Me.mapMain.MapTool = ActualMap.Windows.MapTool.ZoomIn
        Me.mapMain.MapUnit = ActualMap.MeasureUnit.Degree
        Me.mapMain.Name = "mapMain"
        Me.mapMain.PixelPerInch = 96
        Me.mapMain.ScaleBar.BarUnit = ActualMap.UnitSystem.Metric
        Me.mapMain.ScaleBar.FeetString = "ft"
        Me.mapMain.ScaleBar.Font.Alignment = ActualMap.TextAlign.MiddleLeft
        Me.mapMain.ScaleBar.Font.Bold = False
        Me.mapMain.ScaleBar.Font.Charset = 1
        Me.mapMain.ScaleBar.Font.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mapMain.ScaleBar.Font.Italic = False
        Me.mapMain.ScaleBar.Font.Name = "Arial"
        Me.mapMain.ScaleBar.Font.Outline = False
        Me.mapMain.ScaleBar.Font.OutlineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mapMain.ScaleBar.Font.Size = 12
        Me.mapMain.ScaleBar.Font.StrikeThrough = False
        Me.mapMain.ScaleBar.Font.Underline = False
        Me.mapMain.ScaleBar.KilometersString = "km"
        Me.mapMain.ScaleBar.MaxWidth = 0
        Me.mapMain.ScaleBar.MetersString = "m"
        Me.mapMain.ScaleBar.MilesString = "mi"
        Me.mapMain.ScaleBar.Position = ActualMap.ScaleBarPosition.BottomCenter
        Me.mapMain.ScaleBar.Symbol.Bitmap = ""
        Me.mapMain.ScaleBar.Symbol.FillColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mapMain.ScaleBar.Symbol.FillStyle = ActualMap.FillStyle.Transparent
        Me.mapMain.ScaleBar.Symbol.InnerColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.mapMain.ScaleBar.Symbol.LineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mapMain.ScaleBar.Symbol.LineStyle = ActualMap.LineStyle.Solid
        Me.mapMain.ScaleBar.Symbol.PointStyle = ActualMap.PointStyle.Circle
        Me.mapMain.ScaleBar.Symbol.Size = 1
        Me.mapMain.ScaleBar.Symbol.TransparentColor = System.Drawing.Color.Empty
        Me.mapMain.ScaleBar.Visible = False
        Me.mapMain.Size = New System.Drawing.Size(1038, 650)
        Me.mapMain.SmoothingMode = ActualMap.SmoothingMode.HighSpeed
        Me.mapMain.TabIndex = 1
        Me.mapMain.ToolShape.FillColor = System.Drawing.Color.SteelBlue
        Me.mapMain.ToolShape.LineColor = System.Drawing.Color.Red
        '
        'toolBar
        '
        Me.toolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.sep, Me.zoomFull, Me.panTool, Me.centerTool, Me.distanceTool, Me.toolBarButton1, Me.clearShapes, Me.Sep2})
        Me.toolBar.ButtonSize = New System.Drawing.Size(23, 21)
        Me.toolBar.DropDownArrows = True
        Me.toolBar.ImageList = Me.toolImages
        Me.toolBar.Location = New System.Drawing.Point(0, 0)
        Me.toolBar.Name = "toolBar"
        Me.toolBar.ShowToolTips = True
        Me.toolBar.Size = New System.Drawing.Size(1038, 32)
        Me.toolBar.TabIndex = 2
        '
        'sep
        '
        Me.sep.Name = "sep"
        Me.sep.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'zoomFull
        '
        Me.zoomFull.ImageIndex = 10
        Me.zoomFull.Name = "zoomFull"
        Me.zoomFull.ToolTipText = "Zoom out to see all charts"
        '
        'panTool
        '
        Me.panTool.ImageIndex = 5
        Me.panTool.Name = "panTool"
        Me.panTool.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.panTool.ToolTipText = "Select then click and drag the mouse to pan the chart"
        '
        'centerTool
        '
        Me.centerTool.ImageIndex = 0
        Me.centerTool.Name = "centerTool"
        Me.centerTool.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.centerTool.ToolTipText = "Select then mouse click to center the chart"
        '
        'distanceTool
        '
        Me.distanceTool.ImageIndex = 2
        Me.distanceTool.Name = "distanceTool"
        Me.distanceTool.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.distanceTool.ToolTipText = "Measure Distance (right-click to stop)"
        '
        'toolBarButton1
        '
        Me.toolBarButton1.Name = "toolBarButton1"
        Me.toolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'clearShapes
        '
        Me.clearShapes.ImageIndex = 13
        Me.clearShapes.Name = "clearShapes"
        Me.clearShapes.ToolTipText = "Clear/Display POIs"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'toolImages
        '
        Me.toolImages.ImageStream = CType(resources.GetObject("toolImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.toolImages.TransparentColor = System.Drawing.Color.Transparent
        Me.toolImages.Images.SetKeyName(0, "")
        Me.toolImages.Images.SetKeyName(1, "")
        Me.toolImages.Images.SetKeyName(2, "")
        Me.toolImages.Images.SetKeyName(3, "")
        Me.toolImages.Images.SetKeyName(4, "")
        Me.toolImages.Images.SetKeyName(5, "")
        Me.toolImages.Images.SetKeyName(6, "")
        Me.toolImages.Images.SetKeyName(7, "")
        Me.toolImages.Images.SetKeyName(8, "")
        Me.toolImages.Images.SetKeyName(9, "")
        Me.toolImages.Images.SetKeyName(10, "")
        Me.toolImages.Images.SetKeyName(11, "")
        Me.toolImages.Images.SetKeyName(12, "")
        Me.toolImages.Images.SetKeyName(13, "clear.gif")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusPosition, Me.statusZoom, Me.statusDistance, Me.statusDisclaimer})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 686)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1038, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 3
        '
        'statusPosition
        '
        Me.statusPosition.Name = "statusPosition"
        Me.statusPosition.Size = New System.Drawing.Size(44, 17)
        Me.statusPosition.Text = "Position"
        '
        'statusZoom
        '
        Me.statusZoom.Name = "statusZoom"
        Me.statusZoom.Size = New System.Drawing.Size(37, 17)
        Me.statusZoom.Text = "Zoom:"
        '
        'statusDistance
        '
        Me.statusDistance.Name = "statusDistance"
        Me.statusDistance.Size = New System.Drawing.Size(52, 17)
        Me.statusDistance.Text = "Distance:"
        Me.statusDistance.Visible = False
        '
        'statusDisclaimer
        '
        Me.statusDisclaimer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.statusDisclaimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.statusDisclaimer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.statusDisclaimer.ForeColor = System.Drawing.Color.Red
        Me.statusDisclaimer.Name = "statusDisclaimer"
        Me.statusDisclaimer.Padding = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.statusDisclaimer.Size = New System.Drawing.Size(251, 17)
        Me.statusDisclaimer.Text = "Chart for reference only, not for navigation"
        '
        'utbZoom
        '
        Me.utbZoom.LargeChange = 10
        Me.utbZoom.Location = New System.Drawing.Point(26, 48)
        Me.utbZoom.MaxValue = 1000
        Me.utbZoom.Name = "utbZoom"
        Me.utbZoom.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.utbZoom.Size = New System.Drawing.Size(22, 202)
        Me.utbZoom.TabIndex = 5
        Me.utbZoom.TrackClickAction = Infragistics.Win.UltraWinEditors.TrackClickAction.StepTowards
        Me.utbZoom.Value = 726
        Me.utbZoom.ValueObject = 726
        Me.utbZoom.ViewStyle = Infragistics.Win.UltraWinEditors.TrackBarViewStyle.Office2003
        '
        'lblChartUseTip
        '
        Me.lblChartUseTip.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblChartUseTip.ForeColor = System.Drawing.Color.Black
        Me.lblChartUseTip.Location = New System.Drawing.Point(170, 5)
        Me.lblChartUseTip.Name = "lblChartUseTip"
        Me.lblChartUseTip.Size = New System.Drawing.Size(456, 25)
        Me.lblChartUseTip.TabIndex = 6
        Me.lblChartUseTip.Text = "Read here tip(s) to use the chart"
        Me.lblChartUseTip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblChartUseTip, "Click for the next tip")
        '
        'tmrTips
        '
        Me.tmrTips.Interval = 10000
        '
        'ToolTip1
        '
        '
        'frmChart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1038, 708)
        Me.Controls.Add(Me.lblChartUseTip)
        Me.Controls.Add(Me.utbZoom)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.toolBar)
        Me.Controls.Add(Me.mapMain)
        Me.Controls.Add(Me.mapLegendMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmChart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mapLegendMain As ActualMap.Windows.Legend
    Friend WithEvents mapMain As ActualMap.Windows.Map
    Private WithEvents toolBar As System.Windows.Forms.ToolBar
    Private WithEvents sep As System.Windows.Forms.ToolBarButton
    Private WithEvents zoomFull As System.Windows.Forms.ToolBarButton
    Private WithEvents panTool As System.Windows.Forms.ToolBarButton
    Private WithEvents centerTool As System.Windows.Forms.ToolBarButton
    Private WithEvents distanceTool As System.Windows.Forms.ToolBarButton
    Private WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Private WithEvents clearShapes As System.Windows.Forms.ToolBarButton
    Private WithEvents toolImages As System.Windows.Forms.ImageList
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statusPosition As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusDistance As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusZoom As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents utbZoom As Infragistics.Win.UltraWinEditors.UltraTrackBar
    Private WithEvents toolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents statusDisclaimer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblChartUseTip As System.Windows.Forms.Label
    Friend WithEvents tmrTips As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
