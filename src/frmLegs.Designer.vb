Imports System.Data.SqlServerCe
Imports System.Math
Imports dtSearchNetApi2.v80
Imports TXTextControl
Imports eBookTreeClass
Imports WSIL_UtilTx
Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing.Printing

Partial Class frmLegs
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtSectorDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtDirection As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cmdAllConfirm As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtDraught As System.Windows.Forms.TextBox
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDirectionPassage As System.Windows.Forms.Label
    Friend WithEvents txtSectorNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtFixFrequency As System.Windows.Forms.TextBox
    Friend WithEvents txtCrossChecking As System.Windows.Forms.TextBox
    Friend WithEvents txtDirectionForGrid As System.Windows.Forms.TextBox
    Friend WithEvents txtEngineCondition As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSpeed As System.Windows.Forms.TextBox
    Friend WithEvents txtBridgeManning As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents UltraTabPageControl11 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl12 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl13 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ugdPOI As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents txtPOIName As System.Windows.Forms.TextBox
    Friend WithEvents utbrPOIOrientation As Infragistics.Win.UltraWinEditors.UltraTrackBar
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mtxtPOILatitude As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents mtxtPOILongitude As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPOIRange As System.Windows.Forms.TextBox
    Friend WithEvents txtPOILight As System.Windows.Forms.TextBox
    Friend WithEvents txtPOIRacon As System.Windows.Forms.TextBox
    Friend WithEvents txtPOIDepth As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblPOIRange As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtPOIOrientation As System.Windows.Forms.TextBox
    Friend WithEvents cmdConfirmPOI As System.Windows.Forms.Button
    Friend WithEvents cmdDeletePOI As System.Windows.Forms.Button
    Friend WithEvents cmdAddPOI As System.Windows.Forms.Button
    Friend WithEvents udName As System.Windows.Forms.NumericUpDown
    Friend WithEvents txRTFParallelIndexing As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents txRTFPositioning As WSIL_UtilTx.clsRTFEditor


    Friend WithEvents txRTFTraffic As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents txRTFReporting As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents txRTFCurrent As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents txRTFSecurity As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents txRTFContingencies As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents txRTFOther As WSIL_UtilTx.clsRTFEditor
    Friend WithEvents rtfConvertToText As System.Windows.Forms.RichTextBox
    Friend WithEvents errLeg As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblTooltip As System.Windows.Forms.Label
    Friend WithEvents tmrTooltipDisplay As System.Windows.Forms.Timer
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents lblCannotEdit As System.Windows.Forms.Label
    Friend WithEvents cmdAddHeading2 As System.Windows.Forms.Button
    Friend WithEvents lblCannotSave As System.Windows.Forms.Label
    Friend WithEvents lblTooltip2 As System.Windows.Forms.Label
    Friend WithEvents lblTooltip3 As System.Windows.Forms.Label
    Friend WithEvents lblPOIEditing As System.Windows.Forms.Label
    Friend WithEvents txtNameAZ As System.Windows.Forms.TextBox
    Friend WithEvents udNameAZ As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdShowAll As System.Windows.Forms.Button
    Friend WithEvents cboPOIType As System.Windows.Forms.ComboBox


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8, Appearance9, Appearance10 As Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6, Appearance5, Appearance7 As Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        UltraTab2 = New Infragistics.Win.UltraWinTabControl.UltraTab()
        UltraTab3 = New Infragistics.Win.UltraWinTabControl.UltraTab()
        UltraTab4 = New Infragistics.Win.UltraWinTabControl.UltraTab()
        UltraTab5 = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Appearance6 = New Infragistics.Win.Appearance()
        Appearance5 = New Infragistics.Win.Appearance()
        Appearance7 = New Infragistics.Win.Appearance()
        Appearance8 = New Infragistics.Win.Appearance()
        Appearance9 = New Infragistics.Win.Appearance()
        Appearance10 = New Infragistics.Win.Appearance()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblTooltip3 = New System.Windows.Forms.Label()
        Me.lblTooltip2 = New System.Windows.Forms.Label()
        Me.cmdAddHeading2 = New System.Windows.Forms.Button()
        Me.rtfConvertToText = New System.Windows.Forms.RichTextBox()
        Me.txtSectorNumber = New System.Windows.Forms.TextBox()
        Me.txtSectorDescription = New System.Windows.Forms.TextBox()
        Me.txtDirection = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtDraught = New System.Windows.Forms.TextBox()
        Me.txtDistance = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNumber = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDirectionPassage = New System.Windows.Forms.Label()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txtFixFrequency = New System.Windows.Forms.TextBox()
        Me.txtCrossChecking = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtPrimaryFixing = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txtEngineCondition = New System.Windows.Forms.TextBox()
        Me.txtMaxSpeed = New System.Windows.Forms.TextBox()
        Me.txtBridgeManning = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFParallelIndexing = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFPositioning = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFTraffic = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFReporting = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFCurrent = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl10 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFSecurity = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl11 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFContingencies = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl12 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txRTFOther = New WSIL_UtilTx.clsRTFEditor
        Me.UltraTabPageControl13 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txtNameAZ = New System.Windows.Forms.TextBox()
        Me.udNameAZ = New System.Windows.Forms.NumericUpDown()
        Me.lblPOIEditing = New System.Windows.Forms.Label()
        Me.udName = New System.Windows.Forms.NumericUpDown()
        Me.utbrPOIOrientation = New Infragistics.Win.UltraWinEditors.UltraTrackBar()
        Me.cboPOIType = New System.Windows.Forms.ComboBox()
        Me.cmdConfirmPOI = New System.Windows.Forms.Button()
        Me.cmdDeletePOI = New System.Windows.Forms.Button()
        Me.cmdAddPOI = New System.Windows.Forms.Button()
        Me.txtPOIOrientation = New System.Windows.Forms.TextBox()
        Me.txtPOIRange = New System.Windows.Forms.TextBox()
        Me.txtPOILight = New System.Windows.Forms.TextBox()
        Me.txtPOIRacon = New System.Windows.Forms.TextBox()
        Me.txtPOIDepth = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblPOIRange = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.mtxtPOILongitude = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.mtxtPOILatitude = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPOIName = New System.Windows.Forms.TextBox()
        Me.ugdPOI = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cmdAllConfirm = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.utabLegs = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.splTopBottom = New System.Windows.Forms.Splitter()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlBottomBottom = New System.Windows.Forms.Panel()
        Me.cmdShowAll = New System.Windows.Forms.Button()
        Me.lblTooltip = New System.Windows.Forms.Label()
        Me.ugdLegs = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.splBottomFixed = New System.Windows.Forms.Splitter()
        Me.pnlBottomTop = New System.Windows.Forms.Panel()
        Me.lblCannotSave = New System.Windows.Forms.Label()
        Me.lblCannotEdit = New System.Windows.Forms.Label()
        Me.txtDirectionForGrid = New System.Windows.Forms.TextBox()
        Me.lblDirection = New System.Windows.Forms.Label()
        Me.lblSelected = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.errLeg = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tmrTooltipDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.UltraTabPageControl9.SuspendLayout()
        Me.UltraTabPageControl10.SuspendLayout()
        Me.UltraTabPageControl11.SuspendLayout()
        Me.UltraTabPageControl12.SuspendLayout()
        Me.UltraTabPageControl13.SuspendLayout()
        CType(Me.udNameAZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ugdPOI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        CType(Me.utabLegs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.utabLegs.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlBottomBottom.SuspendLayout()
        CType(Me.ugdLegs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottomTop.SuspendLayout()
        CType(Me.errLeg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.AutoScroll = True
        Me.UltraTabPageControl1.Controls.Add(Me.lblTooltip3)
        Me.UltraTabPageControl1.Controls.Add(Me.lblTooltip2)
        Me.UltraTabPageControl1.Controls.Add(Me.cmdAddHeading2)
        Me.UltraTabPageControl1.Controls.Add(Me.rtfConvertToText)
        Me.UltraTabPageControl1.Controls.Add(Me.txtSectorNumber)
        Me.UltraTabPageControl1.Controls.Add(Me.txtSectorDescription)
        Me.UltraTabPageControl1.Controls.Add(Me.txtDirection)
        Me.UltraTabPageControl1.Controls.Add(Me.Label26)
        Me.UltraTabPageControl1.Controls.Add(Me.Label18)
        Me.UltraTabPageControl1.Controls.Add(Me.Label17)
        Me.UltraTabPageControl1.Controls.Add(Me.txtDraught)
        Me.UltraTabPageControl1.Controls.Add(Me.txtDistance)
        Me.UltraTabPageControl1.Controls.Add(Me.txtDescription)
        Me.UltraTabPageControl1.Controls.Add(Me.Label5)
        Me.UltraTabPageControl1.Controls.Add(Me.txtNumber)
        Me.UltraTabPageControl1.Controls.Add(Me.Label2)
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Controls.Add(Me.lblDirectionPassage)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(1014, 379)
        '
        'lblTooltip3
        '
        Me.lblTooltip3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTooltip3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTooltip3.ForeColor = System.Drawing.Color.Black
        Me.lblTooltip3.Location = New System.Drawing.Point(745, 359)
        Me.lblTooltip3.Name = "lblTooltip3"
        Me.lblTooltip3.Size = New System.Drawing.Size(258, 18)
        Me.lblTooltip3.TabIndex = 73
        Me.lblTooltip3.Text = "Press [Confirm] to save all your changes for the leg."
        Me.lblTooltip3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblTooltip3.UseMnemonic = False
        '
        'lblTooltip2
        '
        Me.lblTooltip2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTooltip2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTooltip2.ForeColor = System.Drawing.Color.Black
        Me.lblTooltip2.Location = New System.Drawing.Point(516, 328)
        Me.lblTooltip2.Name = "lblTooltip2"
        Me.lblTooltip2.Size = New System.Drawing.Size(238, 17)
        Me.lblTooltip2.TabIndex = 2
        Me.lblTooltip2.Text = "Right-click with the mouse to copy & paste text."
        Me.lblTooltip2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblTooltip2.UseMnemonic = False
        '
        'cmdAddHeading2
        '
        Me.cmdAddHeading2.Location = New System.Drawing.Point(782, 258)
        Me.cmdAddHeading2.Name = "cmdAddHeading2"
        Me.cmdAddHeading2.Size = New System.Drawing.Size(108, 67)
        Me.cmdAddHeading2.TabIndex = 72
        Me.cmdAddHeading2.Text = "Add Formatting to Reference Voyages"
        Me.cmdAddHeading2.UseVisualStyleBackColor = True
        Me.cmdAddHeading2.Visible = False
        '
        'rtfConvertToText
        '
        Me.rtfConvertToText.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.rtfConvertToText.CausesValidation = False
        Me.rtfConvertToText.DetectUrls = False
        Me.rtfConvertToText.Location = New System.Drawing.Point(41, 320)
        Me.rtfConvertToText.Name = "rtfConvertToText"
        Me.rtfConvertToText.ReadOnly = True
        Me.rtfConvertToText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtfConvertToText.Size = New System.Drawing.Size(182, 23)
        Me.rtfConvertToText.TabIndex = 71
        Me.rtfConvertToText.TabStop = False
        Me.rtfConvertToText.Text = "Text Converter (not visible)"
        Me.rtfConvertToText.Visible = False
        Me.rtfConvertToText.WordWrap = False
        '
        'txtSectorNumber
        '
        Me.txtSectorNumber.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtSectorNumber.Location = New System.Drawing.Point(96, 229)
        Me.txtSectorNumber.MaxLength = 8
        Me.txtSectorNumber.Name = "txtSectorNumber"
        Me.txtSectorNumber.Size = New System.Drawing.Size(45, 20)
        Me.txtSectorNumber.TabIndex = 70
        Me.txtSectorNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSectorDescription
        '
        Me.txtSectorDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSectorDescription.Location = New System.Drawing.Point(255, 229)
        Me.txtSectorDescription.MaxLength = 128
        Me.txtSectorDescription.Multiline = True
        Me.txtSectorDescription.Name = "txtSectorDescription"
        Me.txtSectorDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSectorDescription.Size = New System.Drawing.Size(499, 96)
        Me.txtSectorDescription.TabIndex = 3
        '
        'txtDirection
        '
        Me.txtDirection.Location = New System.Drawing.Point(147, 15)
        Me.txtDirection.MaxLength = 6
        Me.txtDirection.Name = "txtDirection"
        Me.txtDirection.ReadOnly = True
        Me.txtDirection.Size = New System.Drawing.Size(115, 20)
        Me.txtDirection.TabIndex = 68
        Me.txtDirection.Text = "Unknown"
        Me.txtDirection.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(170, 229)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(72, 26)
        Me.Label26.TabIndex = 48
        Me.Label26.Text = "Sector Description"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(11, 229)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(78, 13)
        Me.Label18.TabIndex = 40
        Me.Label18.Text = "Sector Number"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(390, 61)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Draught"
        '
        'txtDraught
        '
        Me.txtDraught.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDraught.Location = New System.Drawing.Point(469, 58)
        Me.txtDraught.MaxLength = 32
        Me.txtDraught.Name = "txtDraught"
        Me.txtDraught.Size = New System.Drawing.Size(285, 20)
        Me.txtDraught.TabIndex = 1
        Me.txtDraught.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDistance
        '
        Me.txtDistance.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDistance.Location = New System.Drawing.Point(100, 58)
        Me.txtDistance.MaxLength = 32
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(265, 20)
        Me.txtDistance.TabIndex = 0
        Me.txtDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(96, 110)
        Me.txtDescription.MaxLength = 255
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(658, 96)
        Me.txtDescription.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 61)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Distance"
        '
        'txtNumber
        '
        Me.txtNumber.Location = New System.Drawing.Point(367, 15)
        Me.txtNumber.MaxLength = 64
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.ReadOnly = True
        Me.txtNumber.Size = New System.Drawing.Size(45, 20)
        Me.txtNumber.TabIndex = 1
        Me.txtNumber.Tag = ""
        Me.txtNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(11, 110)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Description"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(282, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Leg Number"
        '
        'lblDirectionPassage
        '
        Me.lblDirectionPassage.AutoSize = True
        Me.lblDirectionPassage.BackColor = System.Drawing.Color.Transparent
        Me.lblDirectionPassage.Location = New System.Drawing.Point(16, 18)
        Me.lblDirectionPassage.Name = "lblDirectionPassage"
        Me.lblDirectionPassage.Size = New System.Drawing.Size(122, 13)
        Me.lblDirectionPassage.TabIndex = 1
        Me.lblDirectionPassage.Text = "Direction of the passage"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.AutoScroll = True
        Me.UltraTabPageControl2.Controls.Add(Me.txtFixFrequency)
        Me.UltraTabPageControl2.Controls.Add(Me.txtCrossChecking)
        Me.UltraTabPageControl2.Controls.Add(Me.Label21)
        Me.UltraTabPageControl2.Controls.Add(Me.txtPrimaryFixing)
        Me.UltraTabPageControl2.Controls.Add(Me.Label23)
        Me.UltraTabPageControl2.Controls.Add(Me.Label24)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(1014, 379)
        '
        'txtFixFrequency
        '
        Me.txtFixFrequency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFixFrequency.Location = New System.Drawing.Point(117, 254)
        Me.txtFixFrequency.MaxLength = 255
        Me.txtFixFrequency.Multiline = True
        Me.txtFixFrequency.Name = "txtFixFrequency"
        Me.txtFixFrequency.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFixFrequency.Size = New System.Drawing.Size(779, 99)
        Me.txtFixFrequency.TabIndex = 2
        '
        'txtCrossChecking
        '
        Me.txtCrossChecking.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCrossChecking.Location = New System.Drawing.Point(117, 137)
        Me.txtCrossChecking.MaxLength = 255
        Me.txtCrossChecking.Multiline = True
        Me.txtCrossChecking.Name = "txtCrossChecking"
        Me.txtCrossChecking.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCrossChecking.Size = New System.Drawing.Size(779, 99)
        Me.txtCrossChecking.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Location = New System.Drawing.Point(19, 254)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(81, 24)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "Fix Frequency"
        '
        'txtPrimaryFixing
        '
        Me.txtPrimaryFixing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrimaryFixing.Location = New System.Drawing.Point(117, 19)
        Me.txtPrimaryFixing.MaxLength = 255
        Me.txtPrimaryFixing.Multiline = True
        Me.txtPrimaryFixing.Name = "txtPrimaryFixing"
        Me.txtPrimaryFixing.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPrimaryFixing.Size = New System.Drawing.Size(779, 99)
        Me.txtPrimaryFixing.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(19, 137)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(81, 13)
        Me.Label23.TabIndex = 26
        Me.Label23.Text = "Cross-Checking"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(19, 22)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(71, 13)
        Me.Label24.TabIndex = 25
        Me.Label24.Text = "Primary Fixing"
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.AutoScroll = True
        Me.UltraTabPageControl3.Controls.Add(Me.txtEngineCondition)
        Me.UltraTabPageControl3.Controls.Add(Me.txtMaxSpeed)
        Me.UltraTabPageControl3.Controls.Add(Me.txtBridgeManning)
        Me.UltraTabPageControl3.Controls.Add(Me.Label29)
        Me.UltraTabPageControl3.Controls.Add(Me.Label27)
        Me.UltraTabPageControl3.Controls.Add(Me.Label20)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(1014, 379)
        '
        'txtEngineCondition
        '
        Me.txtEngineCondition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEngineCondition.Location = New System.Drawing.Point(117, 254)
        Me.txtEngineCondition.MaxLength = 255
        Me.txtEngineCondition.Multiline = True
        Me.txtEngineCondition.Name = "txtEngineCondition"
        Me.txtEngineCondition.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEngineCondition.Size = New System.Drawing.Size(779, 99)
        Me.txtEngineCondition.TabIndex = 2
        '
        'txtMaxSpeed
        '
        Me.txtMaxSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMaxSpeed.Location = New System.Drawing.Point(117, 137)
        Me.txtMaxSpeed.MaxLength = 255
        Me.txtMaxSpeed.Multiline = True
        Me.txtMaxSpeed.Name = "txtMaxSpeed"
        Me.txtMaxSpeed.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMaxSpeed.Size = New System.Drawing.Size(779, 99)
        Me.txtMaxSpeed.TabIndex = 1
        '
        'txtBridgeManning
        '
        Me.txtBridgeManning.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBridgeManning.Location = New System.Drawing.Point(117, 19)
        Me.txtBridgeManning.MaxLength = 255
        Me.txtBridgeManning.Multiline = True
        Me.txtBridgeManning.Name = "txtBridgeManning"
        Me.txtBridgeManning.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBridgeManning.Size = New System.Drawing.Size(779, 99)
        Me.txtBridgeManning.TabIndex = 0
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Location = New System.Drawing.Point(21, 22)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(81, 13)
        Me.Label29.TabIndex = 15
        Me.Label29.Text = "Bridge Manning"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Location = New System.Drawing.Point(21, 257)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(87, 13)
        Me.Label27.TabIndex = 11
        Me.Label27.Text = "Engine Condition"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(21, 140)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(85, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Maximum Speed"
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.AutoScroll = True
        Me.UltraTabPageControl4.Controls.Add(Me.txRTFParallelIndexing)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFParallelIndexing
        '
        Me.txRTFParallelIndexing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFParallelIndexing.AutoScroll = True
        Me.txRTFParallelIndexing.BackColor = System.Drawing.Color.White
        Me.txRTFParallelIndexing.ForeColor = System.Drawing.Color.Black
        Me.txRTFParallelIndexing.Location = New System.Drawing.Point(11, 19)
        Me.txRTFParallelIndexing.Name = "txRTFParallelIndexing"
        Me.txRTFParallelIndexing.RTF_IsShowingToolbars = False
        Me.txRTFParallelIndexing.RTF_TextOnly = ""
        Me.txRTFParallelIndexing.Size = New System.Drawing.Size(992, 342)
        Me.txRTFParallelIndexing.TabIndex = 0
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.AutoScroll = True
        Me.UltraTabPageControl5.Controls.Add(Me.txRTFPositioning)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFPositioning
        '
        Me.txRTFPositioning.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFPositioning.AutoScroll = True
        Me.txRTFPositioning.BackColor = System.Drawing.Color.White
        Me.txRTFPositioning.ForeColor = System.Drawing.Color.Black
        Me.txRTFPositioning.Location = New System.Drawing.Point(11, 18)
        Me.txRTFPositioning.Name = "txRTFPositioning"
        Me.txRTFPositioning.RTF_IsShowingToolbars = False
        Me.txRTFPositioning.RTF_TextOnly = ""
        Me.txRTFPositioning.Size = New System.Drawing.Size(992, 342)
        Me.txRTFPositioning.TabIndex = 1
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.AutoScroll = True
        Me.UltraTabPageControl6.Controls.Add(Me.txRTFTraffic)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFTraffic
        '
        Me.txRTFTraffic.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFTraffic.AutoScroll = True
        Me.txRTFTraffic.BackColor = System.Drawing.Color.White
        Me.txRTFTraffic.ForeColor = System.Drawing.Color.Black
        Me.txRTFTraffic.Location = New System.Drawing.Point(11, 18)
        Me.txRTFTraffic.Name = "txRTFTraffic"
        Me.txRTFTraffic.RTF_IsShowingToolbars = False
        Me.txRTFTraffic.RTF_TextOnly = ""
        Me.txRTFTraffic.Size = New System.Drawing.Size(992, 342)
        Me.txRTFTraffic.TabIndex = 2
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.AutoScroll = True
        Me.UltraTabPageControl7.Controls.Add(Me.txRTFReporting)
        Me.UltraTabPageControl7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFReporting
        '
        Me.txRTFReporting.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFReporting.AutoScroll = True
        Me.txRTFReporting.BackColor = System.Drawing.Color.White
        Me.txRTFReporting.ForeColor = System.Drawing.Color.Black
        Me.txRTFReporting.Location = New System.Drawing.Point(11, 18)
        Me.txRTFReporting.Name = "txRTFReporting"
        Me.txRTFReporting.RTF_IsShowingToolbars = False
        Me.txRTFReporting.RTF_TextOnly = ""
        Me.txRTFReporting.Size = New System.Drawing.Size(992, 342)
        Me.txRTFReporting.TabIndex = 2
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.AutoScroll = True
        Me.UltraTabPageControl9.Controls.Add(Me.txRTFCurrent)
        Me.UltraTabPageControl9.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFCurrent
        '
        Me.txRTFCurrent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFCurrent.AutoScroll = True
        Me.txRTFCurrent.BackColor = System.Drawing.Color.White
        Me.txRTFCurrent.ForeColor = System.Drawing.Color.Black
        Me.txRTFCurrent.Location = New System.Drawing.Point(11, 18)
        Me.txRTFCurrent.Name = "txRTFCurrent"
        Me.txRTFCurrent.RTF_IsShowingToolbars = False
        Me.txRTFCurrent.RTF_TextOnly = ""
        Me.txRTFCurrent.Size = New System.Drawing.Size(992, 342)
        Me.txRTFCurrent.TabIndex = 2
        '
        'UltraTabPageControl10
        '
        Me.UltraTabPageControl10.AutoScroll = True
        Me.UltraTabPageControl10.Controls.Add(Me.txRTFSecurity)
        Me.UltraTabPageControl10.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl10.Name = "UltraTabPageControl10"
        Me.UltraTabPageControl10.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFSecurity
        '
        Me.txRTFSecurity.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFSecurity.AutoScroll = True
        Me.txRTFSecurity.BackColor = System.Drawing.Color.White
        Me.txRTFSecurity.ForeColor = System.Drawing.Color.Black
        Me.txRTFSecurity.Location = New System.Drawing.Point(11, 18)
        Me.txRTFSecurity.Name = "txRTFSecurity"
        Me.txRTFSecurity.RTF_IsShowingToolbars = False
        Me.txRTFSecurity.RTF_TextOnly = ""
        Me.txRTFSecurity.Size = New System.Drawing.Size(992, 342)
        Me.txRTFSecurity.TabIndex = 2
        '
        'UltraTabPageControl11
        '
        Me.UltraTabPageControl11.Controls.Add(Me.txRTFContingencies)
        Me.UltraTabPageControl11.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl11.Name = "UltraTabPageControl11"
        Me.UltraTabPageControl11.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFContingencies
        '
        Me.txRTFContingencies.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFContingencies.AutoScroll = True
        Me.txRTFContingencies.BackColor = System.Drawing.Color.White
        Me.txRTFContingencies.ForeColor = System.Drawing.Color.Black
        Me.txRTFContingencies.Location = New System.Drawing.Point(11, 18)
        Me.txRTFContingencies.Name = "txRTFContingencies"
        Me.txRTFContingencies.RTF_IsShowingToolbars = False
        Me.txRTFContingencies.RTF_TextOnly = ""
        Me.txRTFContingencies.Size = New System.Drawing.Size(992, 342)
        Me.txRTFContingencies.TabIndex = 2
        '
        'UltraTabPageControl12
        '
        Me.UltraTabPageControl12.Controls.Add(Me.txRTFOther)
        Me.UltraTabPageControl12.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl12.Name = "UltraTabPageControl12"
        Me.UltraTabPageControl12.Size = New System.Drawing.Size(1014, 379)
        '
        'txRTFOther
        '
        Me.txRTFOther.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txRTFOther.AutoScroll = True
        Me.txRTFOther.BackColor = System.Drawing.Color.White
        Me.txRTFOther.ForeColor = System.Drawing.Color.Black
        Me.txRTFOther.Location = New System.Drawing.Point(11, 18)
        Me.txRTFOther.Name = "txRTFOther"
        Me.txRTFOther.RTF_IsShowingToolbars = False
        Me.txRTFOther.RTF_TextOnly = ""
        Me.txRTFOther.Size = New System.Drawing.Size(992, 342)
        Me.txRTFOther.TabIndex = 2
        '
        'UltraTabPageControl13
        '
        Me.UltraTabPageControl13.Controls.Add(Me.txtNameAZ)
        Me.UltraTabPageControl13.Controls.Add(Me.udNameAZ)
        Me.UltraTabPageControl13.Controls.Add(Me.lblPOIEditing)
        Me.UltraTabPageControl13.Controls.Add(Me.udName)
        Me.UltraTabPageControl13.Controls.Add(Me.utbrPOIOrientation)
        Me.UltraTabPageControl13.Controls.Add(Me.cboPOIType)
        Me.UltraTabPageControl13.Controls.Add(Me.cmdConfirmPOI)
        Me.UltraTabPageControl13.Controls.Add(Me.cmdDeletePOI)
        Me.UltraTabPageControl13.Controls.Add(Me.cmdAddPOI)
        Me.UltraTabPageControl13.Controls.Add(Me.txtPOIOrientation)
        Me.UltraTabPageControl13.Controls.Add(Me.txtPOIRange)
        Me.UltraTabPageControl13.Controls.Add(Me.txtPOILight)
        Me.UltraTabPageControl13.Controls.Add(Me.txtPOIRacon)
        Me.UltraTabPageControl13.Controls.Add(Me.txtPOIDepth)
        Me.UltraTabPageControl13.Controls.Add(Me.Label14)
        Me.UltraTabPageControl13.Controls.Add(Me.lblPOIRange)
        Me.UltraTabPageControl13.Controls.Add(Me.Label12)
        Me.UltraTabPageControl13.Controls.Add(Me.Label11)
        Me.UltraTabPageControl13.Controls.Add(Me.Label10)
        Me.UltraTabPageControl13.Controls.Add(Me.mtxtPOILongitude)
        Me.UltraTabPageControl13.Controls.Add(Me.Label9)
        Me.UltraTabPageControl13.Controls.Add(Me.Label8)
        Me.UltraTabPageControl13.Controls.Add(Me.mtxtPOILatitude)
        Me.UltraTabPageControl13.Controls.Add(Me.Label7)
        Me.UltraTabPageControl13.Controls.Add(Me.Label6)
        Me.UltraTabPageControl13.Controls.Add(Me.Label4)
        Me.UltraTabPageControl13.Controls.Add(Me.Label3)
        Me.UltraTabPageControl13.Controls.Add(Me.txtPOIName)
        Me.UltraTabPageControl13.Controls.Add(Me.ugdPOI)
        Me.UltraTabPageControl13.Location = New System.Drawing.Point(1, 20)
        Me.UltraTabPageControl13.Name = "UltraTabPageControl13"
        Me.UltraTabPageControl13.Size = New System.Drawing.Size(1014, 379)
        '
        'txtNameAZ
        '
        Me.txtNameAZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNameAZ.Location = New System.Drawing.Point(890, 69)
        Me.txtNameAZ.MaxLength = 32
        Me.txtNameAZ.Name = "txtNameAZ"
        Me.txtNameAZ.Size = New System.Drawing.Size(35, 20)
        Me.txtNameAZ.TabIndex = 42
        Me.txtNameAZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip2.SetToolTip(Me.txtNameAZ, "Nautical miles and decimal fraction")
        '
        'udNameAZ
        '
        Me.udNameAZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udNameAZ.Location = New System.Drawing.Point(926, 69)
        Me.udNameAZ.Maximum = New Decimal(New Integer() {26, 0, 0, 0})
        Me.udNameAZ.Name = "udNameAZ"
        Me.udNameAZ.Size = New System.Drawing.Size(17, 20)
        Me.udNameAZ.TabIndex = 3
        Me.udNameAZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPOIEditing
        '
        Me.lblPOIEditing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPOIEditing.BackColor = System.Drawing.Color.Transparent
        Me.lblPOIEditing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPOIEditing.ForeColor = System.Drawing.Color.Firebrick
        Me.lblPOIEditing.Location = New System.Drawing.Point(842, 335)
        Me.lblPOIEditing.Name = "lblPOIEditing"
        Me.lblPOIEditing.Size = New System.Drawing.Size(76, 32)
        Me.lblPOIEditing.TabIndex = 41
        Me.lblPOIEditing.Text = "Editing Current POI"
        '
        'udName
        '
        Me.udName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udName.Location = New System.Drawing.Point(949, 69)
        Me.udName.Name = "udName"
        Me.udName.Size = New System.Drawing.Size(47, 20)
        Me.udName.TabIndex = 2
        Me.udName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'utbrPOIOrientation
        '
        Me.utbrPOIOrientation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.utbrPOIOrientation.ButtonSettings.ShowIncrementButtons = Infragistics.Win.DefaultableBoolean.[False]
        Me.utbrPOIOrientation.ButtonSettings.ShowMinMaxButtons = Infragistics.Win.DefaultableBoolean.[False]
        Me.utbrPOIOrientation.LargeChange = 45
        Me.utbrPOIOrientation.Location = New System.Drawing.Point(781, 293)
        Me.utbrPOIOrientation.MaxValue = 360
        Me.utbrPOIOrientation.Name = "utbrPOIOrientation"
        Me.utbrPOIOrientation.Size = New System.Drawing.Size(222, 28)
        Me.utbrPOIOrientation.TabIndex = 11
        Me.utbrPOIOrientation.TickmarkSettingsMajor.Frequency = 90
        Me.utbrPOIOrientation.TickmarkSettingsMajor.Visible = Infragistics.Win.DefaultableBoolean.[True]
        Me.utbrPOIOrientation.TickmarkSettingsMinor.Frequency = 45
        Me.utbrPOIOrientation.TickmarkSettingsMinor.Visible = Infragistics.Win.DefaultableBoolean.[True]
        Me.utbrPOIOrientation.TrackClickAction = Infragistics.Win.UltraWinEditors.TrackClickAction.Page
        Me.utbrPOIOrientation.ViewStyle = Infragistics.Win.UltraWinEditors.TrackBarViewStyle.Office
        '
        'cboPOIType
        '
        Me.cboPOIType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPOIType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPOIType.FormattingEnabled = True
        Me.cboPOIType.Location = New System.Drawing.Point(709, 11)
        Me.cboPOIType.Name = "cboPOIType"
        Me.cboPOIType.Size = New System.Drawing.Size(126, 21)
        Me.cboPOIType.TabIndex = 0
        '
        'cmdConfirmPOI
        '
        Me.cmdConfirmPOI.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConfirmPOI.Enabled = False
        Me.cmdConfirmPOI.Location = New System.Drawing.Point(931, 332)
        Me.cmdConfirmPOI.Name = "cmdConfirmPOI"
        Me.cmdConfirmPOI.Size = New System.Drawing.Size(72, 32)
        Me.cmdConfirmPOI.TabIndex = 10
        Me.cmdConfirmPOI.Text = "Confirm"
        '
        'cmdDeletePOI
        '
        Me.cmdDeletePOI.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeletePOI.Location = New System.Drawing.Point(737, 333)
        Me.cmdDeletePOI.Name = "cmdDeletePOI"
        Me.cmdDeletePOI.Size = New System.Drawing.Size(84, 32)
        Me.cmdDeletePOI.TabIndex = 13
        Me.cmdDeletePOI.Text = "Delete POI"
        '
        'cmdAddPOI
        '
        Me.cmdAddPOI.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddPOI.Location = New System.Drawing.Point(640, 333)
        Me.cmdAddPOI.Name = "cmdAddPOI"
        Me.cmdAddPOI.Size = New System.Drawing.Size(77, 32)
        Me.cmdAddPOI.TabIndex = 12
        Me.cmdAddPOI.Text = "Add POI"
        '
        'txtPOIOrientation
        '
        Me.txtPOIOrientation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPOIOrientation.BackColor = System.Drawing.Color.White
        Me.txtPOIOrientation.Enabled = False
        Me.txtPOIOrientation.Location = New System.Drawing.Point(718, 293)
        Me.txtPOIOrientation.MaxLength = 3
        Me.txtPOIOrientation.Name = "txtPOIOrientation"
        Me.txtPOIOrientation.Size = New System.Drawing.Size(40, 20)
        Me.txtPOIOrientation.TabIndex = 9
        Me.txtPOIOrientation.Text = "0"
        Me.txtPOIOrientation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip2.SetToolTip(Me.txtPOIOrientation, "Enter Degrees or use the slidebar")
        '
        'txtPOIRange
        '
        Me.txtPOIRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPOIRange.Location = New System.Drawing.Point(752, 262)
        Me.txtPOIRange.MaxLength = 32
        Me.txtPOIRange.Name = "txtPOIRange"
        Me.txtPOIRange.Size = New System.Drawing.Size(123, 20)
        Me.txtPOIRange.TabIndex = 8
        Me.ToolTip2.SetToolTip(Me.txtPOIRange, "Nautical miles and decimal fraction")
        '
        'txtPOILight
        '
        Me.txtPOILight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPOILight.Location = New System.Drawing.Point(752, 227)
        Me.txtPOILight.MaxLength = 128
        Me.txtPOILight.Name = "txtPOILight"
        Me.txtPOILight.Size = New System.Drawing.Size(244, 20)
        Me.txtPOILight.TabIndex = 7
        '
        'txtPOIRacon
        '
        Me.txtPOIRacon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPOIRacon.Location = New System.Drawing.Point(752, 187)
        Me.txtPOIRacon.MaxLength = 128
        Me.txtPOIRacon.Name = "txtPOIRacon"
        Me.txtPOIRacon.Size = New System.Drawing.Size(244, 20)
        Me.txtPOIRacon.TabIndex = 6
        Me.ToolTip2.SetToolTip(Me.txtPOIRacon, "E.g. 'M'")
        '
        'txtPOIDepth
        '
        Me.txtPOIDepth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPOIDepth.Location = New System.Drawing.Point(752, 153)
        Me.txtPOIDepth.MaxLength = 32
        Me.txtPOIDepth.Name = "txtPOIDepth"
        Me.txtPOIDepth.Size = New System.Drawing.Size(123, 20)
        Me.txtPOIDepth.TabIndex = 5
        Me.ToolTip2.SetToolTip(Me.txtPOIDepth, "Metres and decimal fraction")
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(637, 296)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 13)
        Me.Label14.TabIndex = 40
        Me.Label14.Text = "Orientation in °"
        '
        'lblPOIRange
        '
        Me.lblPOIRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPOIRange.AutoSize = True
        Me.lblPOIRange.BackColor = System.Drawing.Color.Transparent
        Me.lblPOIRange.Location = New System.Drawing.Point(637, 265)
        Me.lblPOIRange.Name = "lblPOIRange"
        Me.lblPOIRange.Size = New System.Drawing.Size(82, 13)
        Me.lblPOIRange.TabIndex = 39
        Me.lblPOIRange.Text = "Range in nmiles"
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(637, 230)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(102, 13)
        Me.Label12.TabIndex = 38
        Me.Label12.Text = "Light Characteristics"
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(637, 190)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(111, 13)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Racon Characteristics"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(637, 156)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(81, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "Depth in metres"
        '
        'mtxtPOILongitude
        '
        Me.mtxtPOILongitude.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mtxtPOILongitude.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Numeric
        Me.mtxtPOILongitude.InputMask = "99#\°9#\'.999"
        Me.mtxtPOILongitude.Location = New System.Drawing.Point(709, 114)
        Me.mtxtPOILongitude.Name = "mtxtPOILongitude"
        Me.mtxtPOILongitude.Size = New System.Drawing.Size(92, 20)
        Me.mtxtPOILongitude.TabIndex = 4
        Me.mtxtPOILongitude.Text = "°'."
        Me.ToolTip2.SetToolTip(Me.mtxtPOILongitude, "Degrees, minutes and decimal fraction of minute (do NOT type ° or ' or .)")
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(804, 117)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(14, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "E"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(803, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(15, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "N"
        '
        'mtxtPOILatitude
        '
        Me.mtxtPOILatitude.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mtxtPOILatitude.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Numeric
        Me.mtxtPOILatitude.InputMask = "9#\°9#\'.999"
        Me.mtxtPOILatitude.Location = New System.Drawing.Point(709, 79)
        Me.mtxtPOILatitude.Name = "mtxtPOILatitude"
        Me.mtxtPOILatitude.Size = New System.Drawing.Size(92, 20)
        Me.mtxtPOILatitude.TabIndex = 3
        Me.mtxtPOILatitude.Text = "°'."
        Me.ToolTip2.SetToolTip(Me.mtxtPOILatitude, "Degrees, minutes and decimal fraction of minute (do NOT type ° or ' or .)")
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(637, 117)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 13)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Longitude"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(637, 82)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Latitude"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(637, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Type"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(637, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Name"
        '
        'txtPOIName
        '
        Me.txtPOIName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPOIName.BackColor = System.Drawing.Color.White
        Me.txtPOIName.ForeColor = System.Drawing.Color.Black
        Me.txtPOIName.Location = New System.Drawing.Point(709, 43)
        Me.txtPOIName.MaxLength = 255
        Me.txtPOIName.Name = "txtPOIName"
        Me.txtPOIName.Size = New System.Drawing.Size(287, 20)
        Me.txtPOIName.TabIndex = 1
        '
        'ugdPOI
        '
        Me.ugdPOI.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.ugdPOI.DisplayLayout.Appearance = Appearance1
        Me.ugdPOI.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.ugdPOI.DisplayLayout.InterBandSpacing = 10
        Me.ugdPOI.DisplayLayout.MaxColScrollRegions = 1
        Me.ugdPOI.DisplayLayout.MaxRowScrollRegions = 1
        Me.ugdPOI.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free
        Me.ugdPOI.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
        Appearance14.BackColor = System.Drawing.Color.Transparent
        Me.ugdPOI.DisplayLayout.Override.CardAreaAppearance = Appearance14
        Me.ugdPOI.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugdPOI.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Me.ugdPOI.DisplayLayout.Override.FilterEvaluationTrigger = Infragistics.Win.UltraWinGrid.FilterEvaluationTrigger.OnCellValueChange
        Me.ugdPOI.DisplayLayout.Override.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains
        Me.ugdPOI.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow
        Appearance15.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance15.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance15.ForeColor = System.Drawing.Color.White
        Appearance15.TextHAlignAsString = "Left"
        Appearance15.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.ugdPOI.DisplayLayout.Override.HeaderAppearance = Appearance15
        Me.ugdPOI.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance16.BorderColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.ugdPOI.DisplayLayout.Override.RowAppearance = Appearance16
        Me.ugdPOI.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.HideFilteredOutRows
        Me.ugdPOI.DisplayLayout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ugdPOI.DisplayLayout.Override.RowSelectorAppearance = Appearance2
        Me.ugdPOI.DisplayLayout.Override.RowSelectorWidth = 12
        Me.ugdPOI.DisplayLayout.Override.RowSpacingBefore = 2
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(226, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(254, Byte), Integer))
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance3.ForeColor = System.Drawing.Color.Black
        Me.ugdPOI.DisplayLayout.Override.SelectedRowAppearance = Appearance3
        Me.ugdPOI.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugdPOI.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugdPOI.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugdPOI.DisplayLayout.Override.WrapHeaderText = Infragistics.Win.DefaultableBoolean.[True]
        Me.ugdPOI.DisplayLayout.RowConnectorColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.ugdPOI.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Solid
        Me.ugdPOI.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugdPOI.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugdPOI.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.ugdPOI.Location = New System.Drawing.Point(11, 14)
        Me.ugdPOI.Name = "ugdPOI"
        Me.ugdPOI.Size = New System.Drawing.Size(620, 350)
        Me.ugdPOI.TabIndex = 10
        '
        'cmdAllConfirm
        '
        Me.cmdAllConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllConfirm.Enabled = False
        Me.cmdAllConfirm.Location = New System.Drawing.Point(932, 3)
        Me.cmdAllConfirm.Name = "cmdAllConfirm"
        Me.cmdAllConfirm.Size = New System.Drawing.Size(72, 24)
        Me.cmdAllConfirm.TabIndex = 24
        Me.cmdAllConfirm.Text = "Confirm"
        '
        'pnlTop
        '
        Me.pnlTop.AutoScroll = True
        Me.pnlTop.AutoScrollMinSize = New System.Drawing.Size(0, 400)
        Me.pnlTop.Controls.Add(Me.utabLegs)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1016, 400)
        Me.pnlTop.TabIndex = 0
        '
        'utabLegs
        '
        Me.utabLegs.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl1)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl2)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl3)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl4)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl5)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl6)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl7)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl9)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl10)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl11)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl12)
        Me.utabLegs.Controls.Add(Me.UltraTabPageControl13)
        Me.utabLegs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.utabLegs.Location = New System.Drawing.Point(0, 0)
        Me.utabLegs.Name = "utabLegs"
        Me.utabLegs.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.utabLegs.Size = New System.Drawing.Size(1016, 400)
        Me.utabLegs.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.ExcelHidden
        Me.utabLegs.TabIndex = 0
        UltraTab1.Key = "Overview"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Overview"
        UltraTab2.Key = "Fix"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Fix"
        UltraTab3.Key = "Watch"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Watch"
        UltraTab4.Key = "ParallelIndexing"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Text = "Parallel Indexing"
        UltraTab5.Key = "Positioning"
        UltraTab5.TabPage = Me.UltraTabPageControl5
        UltraTab5.Text = "Positioning"
        UltraTab6.Key = "Traffic"
        UltraTab6.TabPage = Me.UltraTabPageControl6
        UltraTab6.Text = "Traffic"
        UltraTab6.ToolTipText = "Leave - Sickness and Seatime"
        UltraTab8.Key = "Reporting"
        UltraTab8.TabPage = Me.UltraTabPageControl7
        UltraTab8.Text = "Reporting"
        UltraTab9.Key = "Current"
        UltraTab9.TabPage = Me.UltraTabPageControl9
        UltraTab9.Text = "Current"
        UltraTab10.Key = "Security"
        UltraTab10.TabPage = Me.UltraTabPageControl10
        UltraTab10.Text = "Security"
        UltraTab11.Key = "Contingencies"
        UltraTab11.TabPage = Me.UltraTabPageControl11
        UltraTab11.Text = "Contingencies"
        UltraTab12.Key = "Other"
        UltraTab12.TabPage = Me.UltraTabPageControl12
        UltraTab12.Text = "Other"
        UltraTab7.Key = "poi"
        UltraTab7.TabPage = Me.UltraTabPageControl13
        UltraTab7.Text = "Nav. Aids/Dangers"
        Me.utabLegs.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab8, UltraTab9, UltraTab10, UltraTab11, UltraTab12, UltraTab7})
        Me.utabLegs.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.utabLegs.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.utabLegs.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(1014, 379)
        '
        'splTopBottom
        '
        Me.splTopBottom.BackColor = System.Drawing.Color.Gold
        Me.splTopBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.splTopBottom.Location = New System.Drawing.Point(0, 400)
        Me.splTopBottom.Name = "splTopBottom"
        Me.splTopBottom.Size = New System.Drawing.Size(1016, 4)
        Me.splTopBottom.TabIndex = 1
        Me.splTopBottom.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlBottomBottom)
        Me.pnlBottom.Controls.Add(Me.splBottomFixed)
        Me.pnlBottom.Controls.Add(Me.pnlBottomTop)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 404)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1016, 205)
        Me.pnlBottom.TabIndex = 2
        '
        'pnlBottomBottom
        '
        Me.pnlBottomBottom.Controls.Add(Me.cmdShowAll)
        Me.pnlBottomBottom.Controls.Add(Me.lblTooltip)
        Me.pnlBottomBottom.Controls.Add(Me.ugdLegs)
        Me.pnlBottomBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottomBottom.Location = New System.Drawing.Point(0, 32)
        Me.pnlBottomBottom.Name = "pnlBottomBottom"
        Me.pnlBottomBottom.Size = New System.Drawing.Size(1016, 173)
        Me.pnlBottomBottom.TabIndex = 2
        '
        'cmdShowAll
        '
        Me.cmdShowAll.Location = New System.Drawing.Point(34, 129)
        Me.cmdShowAll.Name = "cmdShowAll"
        Me.cmdShowAll.Size = New System.Drawing.Size(120, 32)
        Me.cmdShowAll.TabIndex = 11
        Me.cmdShowAll.Text = "Show all legs"
        Me.cmdShowAll.Visible = False
        '
        'lblTooltip
        '
        Me.lblTooltip.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTooltip.ForeColor = System.Drawing.Color.Black
        Me.lblTooltip.Location = New System.Drawing.Point(50, 25)
        Me.lblTooltip.Name = "lblTooltip"
        Me.lblTooltip.Size = New System.Drawing.Size(366, 15)
        Me.lblTooltip.TabIndex = 1
        Me.lblTooltip.Text = "Type word(s) in this row to search for legs referring to this (these) word(s)."
        Me.lblTooltip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblTooltip.UseMnemonic = False
        '
        'ugdLegs
        '
        Appearance6.BackColor = System.Drawing.Color.White
        Appearance6.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
        Me.ugdLegs.DisplayLayout.Appearance = Appearance6
        Me.ugdLegs.DisplayLayout.InterBandSpacing = 10
        Me.ugdLegs.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand
        Me.ugdLegs.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free
        Me.ugdLegs.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.WithinBand
        Me.ugdLegs.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Me.ugdLegs.DisplayLayout.Override.CardAreaAppearance = Appearance5
        Me.ugdLegs.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugdLegs.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Me.ugdLegs.DisplayLayout.Override.FilterEvaluationTrigger = Infragistics.Win.UltraWinGrid.FilterEvaluationTrigger.OnCellValueChange
        Me.ugdLegs.DisplayLayout.Override.FilterOperatorDefaultValue = Infragistics.Win.UltraWinGrid.FilterOperatorDefaultValue.Contains
        Me.ugdLegs.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance7.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance7.ForeColor = System.Drawing.Color.White
        Appearance7.TextHAlignAsString = "Left"
        Appearance7.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.ugdLegs.DisplayLayout.Override.HeaderAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.ugdLegs.DisplayLayout.Override.RowAppearance = Appearance8
        Me.ugdLegs.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.HideFilteredOutRows
        Me.ugdLegs.DisplayLayout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
        Appearance9.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance9.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ugdLegs.DisplayLayout.Override.RowSelectorAppearance = Appearance9
        Me.ugdLegs.DisplayLayout.Override.RowSelectorWidth = 12
        Me.ugdLegs.DisplayLayout.Override.RowSpacingBefore = 2
        Appearance10.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(226, Byte), Integer))
        Appearance10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(254, Byte), Integer))
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance10.ForeColor = System.Drawing.Color.Black
        Me.ugdLegs.DisplayLayout.Override.SelectedRowAppearance = Appearance10
        Me.ugdLegs.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugdLegs.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugdLegs.DisplayLayout.RowConnectorColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(208, Byte), Integer))
        Me.ugdLegs.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Solid
        Me.ugdLegs.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugdLegs.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugdLegs.DisplayLayout.UseFixedHeaders = True
        Me.ugdLegs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugdLegs.Location = New System.Drawing.Point(0, 0)
        Me.ugdLegs.Name = "ugdLegs"
        Me.ugdLegs.Size = New System.Drawing.Size(1016, 173)
        Me.ugdLegs.TabIndex = 0
        '
        'splBottomFixed
        '
        Me.splBottomFixed.Cursor = System.Windows.Forms.Cursors.Default
        Me.splBottomFixed.Dock = System.Windows.Forms.DockStyle.Top
        Me.splBottomFixed.Enabled = False
        Me.splBottomFixed.Location = New System.Drawing.Point(0, 30)
        Me.splBottomFixed.Name = "splBottomFixed"
        Me.splBottomFixed.Size = New System.Drawing.Size(1016, 2)
        Me.splBottomFixed.TabIndex = 1
        Me.splBottomFixed.TabStop = False
        '
        'pnlBottomTop
        '
        Me.pnlBottomTop.BackColor = System.Drawing.Color.White
        Me.pnlBottomTop.Controls.Add(Me.lblCannotSave)
        Me.pnlBottomTop.Controls.Add(Me.lblCannotEdit)
        Me.pnlBottomTop.Controls.Add(Me.txtDirectionForGrid)
        Me.pnlBottomTop.Controls.Add(Me.lblDirection)
        Me.pnlBottomTop.Controls.Add(Me.lblSelected)
        Me.pnlBottomTop.Controls.Add(Me.cmdAllConfirm)
        Me.pnlBottomTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBottomTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottomTop.Name = "pnlBottomTop"
        Me.pnlBottomTop.Size = New System.Drawing.Size(1016, 30)
        Me.pnlBottomTop.TabIndex = 0
        '
        'lblCannotSave
        '
        Me.lblCannotSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCannotSave.Location = New System.Drawing.Point(888, 3)
        Me.lblCannotSave.Name = "lblCannotSave"
        Me.lblCannotSave.Size = New System.Drawing.Size(128, 29)
        Me.lblCannotSave.TabIndex = 71
        Me.lblCannotSave.Text = "Nav. Aids/Dangers TAB. Use the above button."
        '
        'lblCannotEdit
        '
        Me.lblCannotEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCannotEdit.Location = New System.Drawing.Point(916, 1)
        Me.lblCannotEdit.Name = "lblCannotEdit"
        Me.lblCannotEdit.Size = New System.Drawing.Size(97, 29)
        Me.lblCannotEdit.TabIndex = 70
        Me.lblCannotEdit.Text = "The reference voy. is read only!"
        '
        'txtDirectionForGrid
        '
        Me.txtDirectionForGrid.Location = New System.Drawing.Point(148, 6)
        Me.txtDirectionForGrid.MaxLength = 6
        Me.txtDirectionForGrid.Name = "txtDirectionForGrid"
        Me.txtDirectionForGrid.ReadOnly = True
        Me.txtDirectionForGrid.Size = New System.Drawing.Size(115, 20)
        Me.txtDirectionForGrid.TabIndex = 69
        Me.txtDirectionForGrid.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDirection
        '
        Me.lblDirection.AutoSize = True
        Me.lblDirection.Location = New System.Drawing.Point(12, 8)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(122, 13)
        Me.lblDirection.TabIndex = 53
        Me.lblDirection.Text = "Direction of the passage"
        '
        'lblSelected
        '
        Me.lblSelected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelected.AutoEllipsis = True
        Me.lblSelected.BackColor = System.Drawing.Color.White
        Me.lblSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelected.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelected.ForeColor = System.Drawing.Color.Red
        Me.lblSelected.Location = New System.Drawing.Point(286, 6)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(598, 20)
        Me.lblSelected.TabIndex = 52
        Me.lblSelected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(354, 248)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(36, 16)
        Me.Label19.TabIndex = 23
        Me.Label19.Text = "E-mail"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'errLeg
        '
        Me.errLeg.ContainerControl = Me
        '
        'tmrTooltipDisplay
        '
        Me.tmrTooltipDisplay.Interval = 10000
        '
        'frmLegs
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1016, 609)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.splTopBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLegs"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl9.ResumeLayout(False)
        Me.UltraTabPageControl10.ResumeLayout(False)
        Me.UltraTabPageControl11.ResumeLayout(False)
        Me.UltraTabPageControl12.ResumeLayout(False)
        Me.UltraTabPageControl13.ResumeLayout(False)
        Me.UltraTabPageControl13.PerformLayout()
        CType(Me.udNameAZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ugdPOI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        CType(Me.utabLegs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.utabLegs.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottomBottom.ResumeLayout(False)
        CType(Me.ugdLegs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottomTop.ResumeLayout(False)
        Me.pnlBottomTop.PerformLayout()
        CType(Me.errLeg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
