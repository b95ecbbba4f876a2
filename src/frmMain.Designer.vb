<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim tlbMainMenu As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("tlbMainMenu")
        Dim btnEbook As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnEbook")
        Dim btnVoyage As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnVoyage")
        Dim btnLegs As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnLegs")
        Dim btnMap As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnMap")
        Dim btnPrint As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnPrint")
        Dim btnHelp As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnHelp")
        Dim lblCurrentVoyage As Infragistics.Win.UltraWinToolbars.LabelTool = New Infragistics.Win.UltraWinToolbars.LabelTool("lblCurrentVoyage")
        Dim PopulateToolbar1_btnEbook As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnEbook")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim PopulateToolbar1_btnVoyage As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnVoyage")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim PopulateToolbar1_btnLegs As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnLegs")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim PopulateToolbar1_btnMap As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnMap")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim PopulateToolbar1_btnPrint As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnPrint")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim PopulateToolbar1_lblCurrentVoyage As Infragistics.Win.UltraWinToolbars.LabelTool = New Infragistics.Win.UltraWinToolbars.LabelTool("lblCurrentVoyage")
        Dim PopulateToolbar1_btnHelp As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("btnHelp")
        Me.imlTopToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlDisplayArea = New System.Windows.Forms.Panel
        Me.rtfConvert = New System.Windows.Forms.RichTextBox
        Me._frmMainNew_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMainNew_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMainNew_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMainNew_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.txPreview = New TXTextControl.TextControl
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.tlbManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.pnlDisplayArea.SuspendLayout()
        CType(Me.tlbManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imlTopToolbar
        '
        Me.imlTopToolbar.ImageStream = CType(resources.GetObject("imlTopToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTopToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTopToolbar.Images.SetKeyName(0, "Ebook")
        Me.imlTopToolbar.Images.SetKeyName(1, "Voyage")
        Me.imlTopToolbar.Images.SetKeyName(2, "VoyageLegs")
        Me.imlTopToolbar.Images.SetKeyName(3, "Map")
        Me.imlTopToolbar.Images.SetKeyName(4, "Print")
        Me.imlTopToolbar.Images.SetKeyName(5, "Help")
        '
        'pnlDisplayArea
        '
        Me.pnlDisplayArea.Controls.Add(Me.rtfConvert)
        Me.pnlDisplayArea.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlDisplayArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDisplayArea.Location = New System.Drawing.Point(0, 39)
        Me.pnlDisplayArea.Name = "pnlDisplayArea"
        Me.pnlDisplayArea.Size = New System.Drawing.Size(1012, 647)
        Me.pnlDisplayArea.TabIndex = 0
        '
        'rtfConvert
        '
        Me.rtfConvert.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.rtfConvert.Location = New System.Drawing.Point(719, 422)
        Me.rtfConvert.Name = "rtfConvert"
        Me.rtfConvert.Size = New System.Drawing.Size(265, 26)
        Me.rtfConvert.TabIndex = 0
        Me.rtfConvert.Text = ""
        Me.rtfConvert.Visible = False
        '
        '_frmMainNew_Toolbars_Dock_Area_Left
        '
        Me._frmMainNew_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainNew_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._frmMainNew_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._frmMainNew_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frmMainNew_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 39)
        Me._frmMainNew_Toolbars_Dock_Area_Left.Name = "_frmMainNew_Toolbars_Dock_Area_Left"
        Me._frmMainNew_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 647)
        Me._frmMainNew_Toolbars_Dock_Area_Left.ToolbarsManager = Me.tlbManager
        '
        '_frmMainNew_Toolbars_Dock_Area_Right
        '
        Me._frmMainNew_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainNew_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._frmMainNew_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._frmMainNew_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frmMainNew_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1012, 39)
        Me._frmMainNew_Toolbars_Dock_Area_Right.Name = "_frmMainNew_Toolbars_Dock_Area_Right"
        Me._frmMainNew_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 647)
        Me._frmMainNew_Toolbars_Dock_Area_Right.ToolbarsManager = Me.tlbManager
        '
        '_frmMainNew_Toolbars_Dock_Area_Top
        '
        Me._frmMainNew_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainNew_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._frmMainNew_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._frmMainNew_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frmMainNew_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._frmMainNew_Toolbars_Dock_Area_Top.Name = "_frmMainNew_Toolbars_Dock_Area_Top"
        Me._frmMainNew_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1012, 39)
        Me._frmMainNew_Toolbars_Dock_Area_Top.ToolbarsManager = Me.tlbManager
        '
        '_frmMainNew_Toolbars_Dock_Area_Bottom
        '
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 686)
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.Name = "_frmMainNew_Toolbars_Dock_Area_Bottom"
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1012, 0)
        Me._frmMainNew_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.tlbManager
        '
        'txPreview
        '
        Me.txPreview.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.txPreview.Location = New System.Drawing.Point(12, 48)
        Me.txPreview.Name = "txPreview"
        Me.txPreview.Size = New System.Drawing.Size(1072, 151)
        Me.txPreview.TabIndex = 5
        Me.txPreview.Text = "Preview Rendering Control - need to be visible but behind panel is OK"
        '
        'tlbManager
        '
        Me.tlbManager.DesignerFlags = 1
        Me.tlbManager.DockWithinContainer = Me
        Me.tlbManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.tlbManager.ImageListLarge = Me.imlTopToolbar
        Me.tlbManager.LockToolbars = True
        Me.tlbManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None
        Me.tlbManager.ShowFullMenusDelay = 500
        tlbMainMenu.DockedColumn = 0
        tlbMainMenu.DockedRow = 0
        tlbMainMenu.FloatingLocation = New System.Drawing.Point(368, 234)
        tlbMainMenu.FloatingSize = New System.Drawing.Size(100, 152)
        tlbMainMenu.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {btnEbook, btnVoyage, btnLegs, btnMap, btnPrint, btnHelp, lblCurrentVoyage})
        tlbMainMenu.Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        tlbMainMenu.Text = "Main menu"
        Me.tlbManager.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {tlbMainMenu})
        Appearance3.Image = 0
        PopulateToolbar1_btnEbook.SharedProps.AppearancesLarge.Appearance = Appearance3
        Appearance11.Image = CType(resources.GetObject("Appearance11.Image"), Object)
        PopulateToolbar1_btnEbook.SharedProps.AppearancesSmall.Appearance = Appearance11
        PopulateToolbar1_btnEbook.SharedProps.Caption = "E-book"
        Appearance4.Image = 1
        PopulateToolbar1_btnVoyage.SharedProps.AppearancesLarge.Appearance = Appearance4
        PopulateToolbar1_btnVoyage.SharedProps.Caption = "Voyage"
        Appearance5.Image = 2
        PopulateToolbar1_btnLegs.SharedProps.AppearancesLarge.Appearance = Appearance5
        PopulateToolbar1_btnLegs.SharedProps.Caption = "Voyage Legs"
        Appearance1.Image = 3
        PopulateToolbar1_btnMap.SharedProps.AppearancesLarge.Appearance = Appearance1
        PopulateToolbar1_btnMap.SharedProps.Caption = "Chart"
        Appearance2.Image = 4
        PopulateToolbar1_btnPrint.SharedProps.AppearancesLarge.Appearance = Appearance2
        PopulateToolbar1_btnPrint.SharedProps.Caption = "Print"
        PopulateToolbar1_lblCurrentVoyage.SharedProps.Caption = "Current Voyage:"
        PopulateToolbar1_lblCurrentVoyage.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyInMenus
        PopulateToolbar1_btnHelp.SharedProps.Caption = "Help"
        Me.tlbManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopulateToolbar1_btnEbook, PopulateToolbar1_btnVoyage, PopulateToolbar1_btnLegs, PopulateToolbar1_btnMap, PopulateToolbar1_btnPrint, PopulateToolbar1_lblCurrentVoyage, PopulateToolbar1_btnHelp})
        Me.tlbManager.UseLargeImagesOnToolbar = True
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1012, 686)
        Me.Controls.Add(Me.pnlDisplayArea)
        Me.Controls.Add(Me.txPreview)
        Me.Controls.Add(Me._frmMainNew_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._frmMainNew_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._frmMainNew_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._frmMainNew_Toolbars_Dock_Area_Bottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 610)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " PASSAGE PLANNING GUIDE - Malacca & Singapore Straits - For ships of less t" & _
            "han 15 metres"
        Me.pnlDisplayArea.ResumeLayout(False)
        CType(Me.tlbManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlbManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents pnlDisplayArea As System.Windows.Forms.Panel
    Friend WithEvents _frmMainNew_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainNew_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainNew_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainNew_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents txPreview As TXTextControl.TextControl
    Friend WithEvents rtfConvert As System.Windows.Forms.RichTextBox
    Friend WithEvents imlTopToolbar As System.Windows.Forms.ImageList
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
