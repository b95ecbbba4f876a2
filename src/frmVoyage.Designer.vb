<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVoyage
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
        Me.components = New System.ComponentModel.Container
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.txtVesselDraught = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtDirection = New System.Windows.Forms.TextBox
        Me.cmdVoyageConfirm = New System.Windows.Forms.Button
        Me.lblDirection = New System.Windows.Forms.Label
        Me.udatEndVoyage = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.udatStartVoyage = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtVesselName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtVoyageNumber = New System.Windows.Forms.TextBox
        Me.errProvVoyage = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.lblTitle = New System.Windows.Forms.Label
        Me.cboDefaultDirection = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdVoyageCreate = New System.Windows.Forms.Button
        Me.cboExistingVoyage = New System.Windows.Forms.ComboBox
        Me.optImport = New System.Windows.Forms.RadioButton
        Me.optExisting = New System.Windows.Forms.RadioButton
        Me.optDefault = New System.Windows.Forms.RadioButton
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cboSelectExisting = New System.Windows.Forms.ComboBox
        Me.cboExportExisting = New System.Windows.Forms.ComboBox
        Me.cboDeleteExisting = New System.Windows.Forms.ComboBox
        Me.cmdVoyageSelect = New System.Windows.Forms.Button
        Me.cmdVoyageExport = New System.Windows.Forms.Button
        Me.cmdVoyageDelete = New System.Windows.Forms.Button
        Me.ugrpCreateVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ugrpPanelCreateVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.ugrpVoyageDetails = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ugrpPanelVoyageDetails = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.lblVoyageDraughtWarning = New System.Windows.Forms.Label
        Me.ugrpSelectVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ugrpPanelSelectVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.pnlSelectCreateVoyage = New System.Windows.Forms.Panel
        Me.ugrpExportVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ugrpPanelExportVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.ugrpDeleteVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ugrpPanelDeleteVoyage = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.pnlDeleteExport = New System.Windows.Forms.Panel
        Me.ugrpBackground = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ugrpPanelBackground = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.mobjSaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.mobjFileDialog = New System.Windows.Forms.OpenFileDialog
        CType(Me.udatEndVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udatStartVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errProvVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ugrpCreateVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugrpCreateVoyage.SuspendLayout()
        Me.ugrpPanelCreateVoyage.SuspendLayout()
        CType(Me.ugrpVoyageDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugrpVoyageDetails.SuspendLayout()
        Me.ugrpPanelVoyageDetails.SuspendLayout()
        CType(Me.ugrpSelectVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugrpSelectVoyage.SuspendLayout()
        Me.ugrpPanelSelectVoyage.SuspendLayout()
        Me.pnlSelectCreateVoyage.SuspendLayout()
        CType(Me.ugrpExportVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugrpExportVoyage.SuspendLayout()
        Me.ugrpPanelExportVoyage.SuspendLayout()
        CType(Me.ugrpDeleteVoyage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugrpDeleteVoyage.SuspendLayout()
        Me.ugrpPanelDeleteVoyage.SuspendLayout()
        Me.pnlDeleteExport.SuspendLayout()
        CType(Me.ugrpBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugrpBackground.SuspendLayout()
        Me.ugrpPanelBackground.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtVesselDraught
        '
        Me.txtVesselDraught.BackColor = System.Drawing.Color.White
        Me.txtVesselDraught.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtVesselDraught.ForeColor = System.Drawing.Color.Black
        Me.txtVesselDraught.Location = New System.Drawing.Point(480, 78)
        Me.txtVesselDraught.MaxLength = 32
        Me.txtVesselDraught.Name = "txtVesselDraught"
        Me.txtVesselDraught.Size = New System.Drawing.Size(170, 20)
        Me.txtVesselDraught.TabIndex = 69
        Me.txtVesselDraught.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtVesselDraught.WordWrap = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(381, 81)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 20)
        Me.Label6.TabIndex = 68
        Me.Label6.Text = "Vessel Draught"
        '
        'txtDirection
        '
        Me.txtDirection.ForeColor = System.Drawing.Color.Black
        Me.txtDirection.Location = New System.Drawing.Point(134, 6)
        Me.txtDirection.MaxLength = 6
        Me.txtDirection.Name = "txtDirection"
        Me.txtDirection.ReadOnly = True
        Me.txtDirection.Size = New System.Drawing.Size(115, 20)
        Me.txtDirection.TabIndex = 67
        Me.txtDirection.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdVoyageConfirm
        '
        Me.cmdVoyageConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVoyageConfirm.Enabled = False
        Me.cmdVoyageConfirm.Location = New System.Drawing.Point(618, 148)
        Me.cmdVoyageConfirm.Name = "cmdVoyageConfirm"
        Me.cmdVoyageConfirm.Size = New System.Drawing.Size(72, 32)
        Me.cmdVoyageConfirm.TabIndex = 66
        Me.cmdVoyageConfirm.Text = "Confirm"
        '
        'lblDirection
        '
        Me.lblDirection.AutoSize = True
        Me.lblDirection.BackColor = System.Drawing.Color.Transparent
        Me.lblDirection.ForeColor = System.Drawing.Color.Black
        Me.lblDirection.Location = New System.Drawing.Point(6, 9)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(122, 13)
        Me.lblDirection.TabIndex = 64
        Me.lblDirection.Text = "Direction of the passage"
        '
        'udatEndVoyage
        '
        Appearance23.BackColor = System.Drawing.Color.White
        Appearance23.ForeColor = System.Drawing.Color.Black
        Me.udatEndVoyage.Appearance = Appearance23
        Me.udatEndVoyage.BackColor = System.Drawing.Color.White
        Me.udatEndVoyage.ForeColor = System.Drawing.Color.Black
        Me.udatEndVoyage.FormatString = "dd MMM yyyy"
        Me.udatEndVoyage.Location = New System.Drawing.Point(136, 160)
        Me.udatEndVoyage.Name = "udatEndVoyage"
        Me.udatEndVoyage.Size = New System.Drawing.Size(144, 21)
        Me.udatEndVoyage.TabIndex = 63
        Me.ToolTip1.SetToolTip(Me.udatEndVoyage, "Just type a new date or use the arrow to display a calendar")
        '
        'udatStartVoyage
        '
        Appearance20.BackColor = System.Drawing.Color.White
        Appearance20.ForeColor = System.Drawing.Color.Black
        Me.udatStartVoyage.Appearance = Appearance20
        Me.udatStartVoyage.BackColor = System.Drawing.Color.White
        Me.udatStartVoyage.ForeColor = System.Drawing.Color.Black
        Me.udatStartVoyage.FormatString = "dd MMM yyyy"
        Me.udatStartVoyage.Location = New System.Drawing.Point(136, 120)
        Me.udatStartVoyage.Name = "udatStartVoyage"
        Me.udatStartVoyage.Size = New System.Drawing.Size(144, 21)
        Me.udatStartVoyage.TabIndex = 62
        Me.ToolTip1.SetToolTip(Me.udatStartVoyage, "Just type a new date or use the arrow to display a calendar")
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(24, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 20)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = "Voyage Period"
        '
        'txtVesselName
        '
        Me.txtVesselName.BackColor = System.Drawing.Color.White
        Me.txtVesselName.ForeColor = System.Drawing.Color.Black
        Me.txtVesselName.Location = New System.Drawing.Point(134, 43)
        Me.txtVesselName.MaxLength = 128
        Me.txtVesselName.Name = "txtVesselName"
        Me.txtVesselName.Size = New System.Drawing.Size(516, 20)
        Me.txtVesselName.TabIndex = 60
        Me.txtVesselName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtVesselName.WordWrap = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 20)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "Vessel Name"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 20)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Voyage Number"
        '
        'txtVoyageNumber
        '
        Me.txtVoyageNumber.BackColor = System.Drawing.Color.White
        Me.txtVoyageNumber.ForeColor = System.Drawing.Color.Black
        Me.txtVoyageNumber.Location = New System.Drawing.Point(134, 78)
        Me.txtVoyageNumber.MaxLength = 32
        Me.txtVoyageNumber.Name = "txtVoyageNumber"
        Me.txtVoyageNumber.Size = New System.Drawing.Size(219, 20)
        Me.txtVoyageNumber.TabIndex = 55
        Me.txtVoyageNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'errProvVoyage
        '
        Me.errProvVoyage.ContainerControl = Me
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblTitle.Location = New System.Drawing.Point(36, 24)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(429, 19)
        Me.lblTitle.TabIndex = 23
        Me.lblTitle.Text = "S E L E C T  T H E  V O Y A G E  D E T A I L S  B E L O W:"
        '
        'cboDefaultDirection
        '
        Me.cboDefaultDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultDirection.FormattingEnabled = True
        Me.cboDefaultDirection.Items.AddRange(New Object() {"East", "West"})
        Me.cboDefaultDirection.Location = New System.Drawing.Point(300, 10)
        Me.cboDefaultDirection.Name = "cboDefaultDirection"
        Me.cboDefaultDirection.Size = New System.Drawing.Size(121, 21)
        Me.cboDefaultDirection.TabIndex = 67
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(150, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(142, 13)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "with direction of the passage"
        '
        'cmdVoyageCreate
        '
        Me.cmdVoyageCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVoyageCreate.Location = New System.Drawing.Point(618, 53)
        Me.cmdVoyageCreate.Name = "cmdVoyageCreate"
        Me.cmdVoyageCreate.Size = New System.Drawing.Size(72, 32)
        Me.cmdVoyageCreate.TabIndex = 22
        Me.cmdVoyageCreate.Text = "Create"
        '
        'cboExistingVoyage
        '
        Me.cboExistingVoyage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExistingVoyage.FormattingEnabled = True
        Me.cboExistingVoyage.Location = New System.Drawing.Point(161, 43)
        Me.cboExistingVoyage.Name = "cboExistingVoyage"
        Me.cboExistingVoyage.Size = New System.Drawing.Size(444, 21)
        Me.cboExistingVoyage.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboExistingVoyage, "Vessel, Voyage Nr, Date")
        '
        'optImport
        '
        Me.optImport.AutoSize = True
        Me.optImport.BackColor = System.Drawing.Color.Transparent
        Me.optImport.Location = New System.Drawing.Point(16, 73)
        Me.optImport.Name = "optImport"
        Me.optImport.Size = New System.Drawing.Size(145, 17)
        Me.optImport.TabIndex = 2
        Me.optImport.Text = "Import an existing voyage"
        Me.ToolTip1.SetToolTip(Me.optImport, "Import from a file given by another user")
        Me.optImport.UseVisualStyleBackColor = False
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.BackColor = System.Drawing.Color.Transparent
        Me.optExisting.Location = New System.Drawing.Point(16, 43)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(139, 17)
        Me.optExisting.TabIndex = 1
        Me.optExisting.TabStop = True
        Me.optExisting.Text = "From an existing voyage"
        Me.optExisting.UseVisualStyleBackColor = False
        '
        'optDefault
        '
        Me.optDefault.AutoSize = True
        Me.optDefault.BackColor = System.Drawing.Color.Transparent
        Me.optDefault.Checked = True
        Me.optDefault.Location = New System.Drawing.Point(16, 11)
        Me.optDefault.Name = "optDefault"
        Me.optDefault.Size = New System.Drawing.Size(139, 17)
        Me.optDefault.TabIndex = 0
        Me.optDefault.TabStop = True
        Me.optDefault.Text = "From the default voyage"
        Me.optDefault.UseVisualStyleBackColor = False
        '
        'cboSelectExisting
        '
        Me.cboSelectExisting.BackColor = System.Drawing.Color.White
        Me.cboSelectExisting.ForeColor = System.Drawing.Color.Black
        Me.cboSelectExisting.FormattingEnabled = True
        Me.cboSelectExisting.Location = New System.Drawing.Point(19, 29)
        Me.cboSelectExisting.Name = "cboSelectExisting"
        Me.cboSelectExisting.Size = New System.Drawing.Size(575, 21)
        Me.cboSelectExisting.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboSelectExisting, "Direction, Vessel, Voyage Nr, Date")
        '
        'cboExportExisting
        '
        Me.cboExportExisting.BackColor = System.Drawing.Color.White
        Me.cboExportExisting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExportExisting.ForeColor = System.Drawing.Color.Black
        Me.cboExportExisting.FormattingEnabled = True
        Me.cboExportExisting.Location = New System.Drawing.Point(17, 21)
        Me.cboExportExisting.Name = "cboExportExisting"
        Me.cboExportExisting.Size = New System.Drawing.Size(573, 21)
        Me.cboExportExisting.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboExportExisting, "Vessel, Voyage Nr, Date")
        '
        'cboDeleteExisting
        '
        Me.cboDeleteExisting.BackColor = System.Drawing.Color.White
        Me.cboDeleteExisting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDeleteExisting.ForeColor = System.Drawing.Color.Black
        Me.cboDeleteExisting.FormattingEnabled = True
        Me.cboDeleteExisting.Location = New System.Drawing.Point(21, 19)
        Me.cboDeleteExisting.Name = "cboDeleteExisting"
        Me.cboDeleteExisting.Size = New System.Drawing.Size(573, 21)
        Me.cboDeleteExisting.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboDeleteExisting, "Vessel, Voyage Nr, Date")
        '
        'cmdVoyageSelect
        '
        Me.cmdVoyageSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVoyageSelect.Location = New System.Drawing.Point(623, 22)
        Me.cmdVoyageSelect.Name = "cmdVoyageSelect"
        Me.cmdVoyageSelect.Size = New System.Drawing.Size(72, 32)
        Me.cmdVoyageSelect.TabIndex = 22
        Me.cmdVoyageSelect.Text = "Select"
        Me.ToolTip1.SetToolTip(Me.cmdVoyageSelect, "Change current voyage to display/edit")
        '
        'cmdVoyageExport
        '
        Me.cmdVoyageExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVoyageExport.Location = New System.Drawing.Point(613, 17)
        Me.cmdVoyageExport.Name = "cmdVoyageExport"
        Me.cmdVoyageExport.Size = New System.Drawing.Size(72, 32)
        Me.cmdVoyageExport.TabIndex = 22
        Me.cmdVoyageExport.Text = "Export"
        Me.ToolTip1.SetToolTip(Me.cmdVoyageExport, "Export the voyage to a file for exchange with other users")
        '
        'cmdVoyageDelete
        '
        Me.cmdVoyageDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdVoyageDelete.Location = New System.Drawing.Point(611, 12)
        Me.cmdVoyageDelete.Name = "cmdVoyageDelete"
        Me.cmdVoyageDelete.Size = New System.Drawing.Size(72, 32)
        Me.cmdVoyageDelete.TabIndex = 22
        Me.cmdVoyageDelete.Text = "Delete"
        '
        'ugrpCreateVoyage
        '
        Me.ugrpCreateVoyage.Controls.Add(Me.ugrpPanelCreateVoyage)
        Me.ugrpCreateVoyage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpCreateVoyage.Expanded = False
        Me.ugrpCreateVoyage.ExpandedSize = New System.Drawing.Size(718, 40)
        Me.ugrpCreateVoyage.Location = New System.Drawing.Point(0, 103)
        Me.ugrpCreateVoyage.Name = "ugrpCreateVoyage"
        Me.ugrpCreateVoyage.Size = New System.Drawing.Size(718, 24)
        Me.ugrpCreateVoyage.TabIndex = 23
        Me.ugrpCreateVoyage.Text = "Create a new voyage"
        Me.ugrpCreateVoyage.UseMnemonic = False
        Me.ugrpCreateVoyage.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ugrpPanelCreateVoyage
        '
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.Label5)
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.cboDefaultDirection)
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.optDefault)
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.optExisting)
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.cmdVoyageCreate)
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.optImport)
        Me.ugrpPanelCreateVoyage.Controls.Add(Me.cboExistingVoyage)
        Me.ugrpPanelCreateVoyage.Location = New System.Drawing.Point(-10000, -10000)
        Me.ugrpPanelCreateVoyage.Name = "ugrpPanelCreateVoyage"
        Me.ugrpPanelCreateVoyage.Size = New System.Drawing.Size(714, 95)
        Me.ugrpPanelCreateVoyage.TabIndex = 0
        Me.ugrpPanelCreateVoyage.Visible = False
        '
        'ugrpVoyageDetails
        '
        Me.ugrpVoyageDetails.Controls.Add(Me.ugrpPanelVoyageDetails)
        Me.ugrpVoyageDetails.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ugrpVoyageDetails.ExpandedSize = New System.Drawing.Size(718, 211)
        Me.ugrpVoyageDetails.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Near
        Me.ugrpVoyageDetails.HeaderClickAction = Infragistics.Win.Misc.GroupBoxHeaderClickAction.ToggleExpansion
        Me.ugrpVoyageDetails.Location = New System.Drawing.Point(0, 143)
        Me.ugrpVoyageDetails.Name = "ugrpVoyageDetails"
        Me.ugrpVoyageDetails.Size = New System.Drawing.Size(718, 211)
        Me.ugrpVoyageDetails.TabIndex = 28
        Me.ugrpVoyageDetails.Text = "Voyage Details"
        Me.ugrpVoyageDetails.UseMnemonic = False
        Me.ugrpVoyageDetails.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ugrpPanelVoyageDetails
        '
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.lblVoyageDraughtWarning)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.txtVesselDraught)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.txtDirection)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.Label6)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.txtVoyageNumber)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.Label1)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.cmdVoyageConfirm)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.Label2)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.lblDirection)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.txtVesselName)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.udatEndVoyage)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.Label4)
        Me.ugrpPanelVoyageDetails.Controls.Add(Me.udatStartVoyage)
        Me.ugrpPanelVoyageDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpPanelVoyageDetails.Location = New System.Drawing.Point(2, 18)
        Me.ugrpPanelVoyageDetails.Name = "ugrpPanelVoyageDetails"
        Me.ugrpPanelVoyageDetails.Size = New System.Drawing.Size(714, 191)
        Me.ugrpPanelVoyageDetails.TabIndex = 0
        '
        'lblVoyageDraughtWarning
        '
        Me.lblVoyageDraughtWarning.BackColor = System.Drawing.Color.Transparent
        Me.lblVoyageDraughtWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoyageDraughtWarning.ForeColor = System.Drawing.Color.DimGray
        Me.lblVoyageDraughtWarning.Location = New System.Drawing.Point(381, 114)
        Me.lblVoyageDraughtWarning.Name = "lblVoyageDraughtWarning"
        Me.lblVoyageDraughtWarning.Size = New System.Drawing.Size(150, 45)
        Me.lblVoyageDraughtWarning.TabIndex = 70
        Me.lblVoyageDraughtWarning.Text = "Note: updating the draught will overwrite each leg draught in the Voyage Legs Det" & _
            "ails."
        '
        'ugrpSelectVoyage
        '
        Me.ugrpSelectVoyage.Controls.Add(Me.ugrpPanelSelectVoyage)
        Me.ugrpSelectVoyage.Dock = System.Windows.Forms.DockStyle.Top
        Me.ugrpSelectVoyage.ExpandedSize = New System.Drawing.Size(718, 103)
        Me.ugrpSelectVoyage.Location = New System.Drawing.Point(0, 0)
        Me.ugrpSelectVoyage.Name = "ugrpSelectVoyage"
        Me.ugrpSelectVoyage.Size = New System.Drawing.Size(718, 103)
        Me.ugrpSelectVoyage.TabIndex = 29
        Me.ugrpSelectVoyage.Text = "Select an existing voyage"
        Me.ugrpSelectVoyage.UseHotTracking = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugrpSelectVoyage.UseMnemonic = False
        Me.ugrpSelectVoyage.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ugrpPanelSelectVoyage
        '
        Me.ugrpPanelSelectVoyage.Controls.Add(Me.cmdVoyageSelect)
        Me.ugrpPanelSelectVoyage.Controls.Add(Me.cboSelectExisting)
        Me.ugrpPanelSelectVoyage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpPanelSelectVoyage.Location = New System.Drawing.Point(2, 22)
        Me.ugrpPanelSelectVoyage.Name = "ugrpPanelSelectVoyage"
        Me.ugrpPanelSelectVoyage.Size = New System.Drawing.Size(714, 79)
        Me.ugrpPanelSelectVoyage.TabIndex = 0
        '
        'pnlSelectCreateVoyage
        '
        Me.pnlSelectCreateVoyage.Controls.Add(Me.ugrpCreateVoyage)
        Me.pnlSelectCreateVoyage.Controls.Add(Me.ugrpSelectVoyage)
        Me.pnlSelectCreateVoyage.Controls.Add(Me.ugrpVoyageDetails)
        Me.pnlSelectCreateVoyage.Location = New System.Drawing.Point(20, 58)
        Me.pnlSelectCreateVoyage.Name = "pnlSelectCreateVoyage"
        Me.pnlSelectCreateVoyage.Size = New System.Drawing.Size(718, 354)
        Me.pnlSelectCreateVoyage.TabIndex = 30
        '
        'ugrpExportVoyage
        '
        Me.ugrpExportVoyage.Controls.Add(Me.ugrpPanelExportVoyage)
        Me.ugrpExportVoyage.Dock = System.Windows.Forms.DockStyle.Top
        Me.ugrpExportVoyage.ExpandedSize = New System.Drawing.Size(716, 83)
        Me.ugrpExportVoyage.Location = New System.Drawing.Point(0, 83)
        Me.ugrpExportVoyage.Name = "ugrpExportVoyage"
        Me.ugrpExportVoyage.Size = New System.Drawing.Size(716, 83)
        Me.ugrpExportVoyage.TabIndex = 31
        Me.ugrpExportVoyage.Text = "Export an existing voyage"
        Me.ugrpExportVoyage.UseMnemonic = False
        Me.ugrpExportVoyage.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ugrpPanelExportVoyage
        '
        Me.ugrpPanelExportVoyage.Controls.Add(Me.cmdVoyageExport)
        Me.ugrpPanelExportVoyage.Controls.Add(Me.cboExportExisting)
        Me.ugrpPanelExportVoyage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpPanelExportVoyage.Location = New System.Drawing.Point(2, 22)
        Me.ugrpPanelExportVoyage.Name = "ugrpPanelExportVoyage"
        Me.ugrpPanelExportVoyage.Size = New System.Drawing.Size(712, 59)
        Me.ugrpPanelExportVoyage.TabIndex = 0
        '
        'ugrpDeleteVoyage
        '
        Me.ugrpDeleteVoyage.Controls.Add(Me.ugrpPanelDeleteVoyage)
        Me.ugrpDeleteVoyage.Dock = System.Windows.Forms.DockStyle.Top
        Me.ugrpDeleteVoyage.ExpandedSize = New System.Drawing.Size(716, 83)
        Me.ugrpDeleteVoyage.Location = New System.Drawing.Point(0, 0)
        Me.ugrpDeleteVoyage.Name = "ugrpDeleteVoyage"
        Me.ugrpDeleteVoyage.Size = New System.Drawing.Size(716, 83)
        Me.ugrpDeleteVoyage.TabIndex = 32
        Me.ugrpDeleteVoyage.Text = "Delete an existing voyage"
        Me.ugrpDeleteVoyage.UseMnemonic = False
        Me.ugrpDeleteVoyage.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ugrpPanelDeleteVoyage
        '
        Me.ugrpPanelDeleteVoyage.Controls.Add(Me.cmdVoyageDelete)
        Me.ugrpPanelDeleteVoyage.Controls.Add(Me.cboDeleteExisting)
        Me.ugrpPanelDeleteVoyage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpPanelDeleteVoyage.Location = New System.Drawing.Point(2, 22)
        Me.ugrpPanelDeleteVoyage.Name = "ugrpPanelDeleteVoyage"
        Me.ugrpPanelDeleteVoyage.Size = New System.Drawing.Size(712, 59)
        Me.ugrpPanelDeleteVoyage.TabIndex = 0
        '
        'pnlDeleteExport
        '
        Me.pnlDeleteExport.Controls.Add(Me.ugrpExportVoyage)
        Me.pnlDeleteExport.Controls.Add(Me.ugrpDeleteVoyage)
        Me.pnlDeleteExport.Location = New System.Drawing.Point(22, 418)
        Me.pnlDeleteExport.Name = "pnlDeleteExport"
        Me.pnlDeleteExport.Size = New System.Drawing.Size(716, 172)
        Me.pnlDeleteExport.TabIndex = 33
        '
        'ugrpBackground
        '
        Me.ugrpBackground.BackColorInternal = System.Drawing.Color.LightSteelBlue
        Me.ugrpBackground.Controls.Add(Me.ugrpPanelBackground)
        Me.ugrpBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpBackground.ExpandedSize = New System.Drawing.Size(914, 656)
        Me.ugrpBackground.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Near
        Me.ugrpBackground.Location = New System.Drawing.Point(0, 0)
        Me.ugrpBackground.Name = "ugrpBackground"
        Me.ugrpBackground.Size = New System.Drawing.Size(914, 656)
        Me.ugrpBackground.TabIndex = 34
        Me.ugrpBackground.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ugrpPanelBackground
        '
        Me.ugrpPanelBackground.Controls.Add(Me.lblTitle)
        Me.ugrpPanelBackground.Controls.Add(Me.pnlDeleteExport)
        Me.ugrpPanelBackground.Controls.Add(Me.pnlSelectCreateVoyage)
        Me.ugrpPanelBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ugrpPanelBackground.Location = New System.Drawing.Point(2, 0)
        Me.ugrpPanelBackground.Name = "ugrpPanelBackground"
        Me.ugrpPanelBackground.Size = New System.Drawing.Size(910, 654)
        Me.ugrpPanelBackground.TabIndex = 0
        '
        'frmVoyage
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(914, 656)
        Me.Controls.Add(Me.ugrpBackground)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmVoyage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.udatEndVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udatStartVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errProvVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ugrpCreateVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugrpCreateVoyage.ResumeLayout(False)
        Me.ugrpPanelCreateVoyage.ResumeLayout(False)
        Me.ugrpPanelCreateVoyage.PerformLayout()
        CType(Me.ugrpVoyageDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugrpVoyageDetails.ResumeLayout(False)
        Me.ugrpPanelVoyageDetails.ResumeLayout(False)
        Me.ugrpPanelVoyageDetails.PerformLayout()
        CType(Me.ugrpSelectVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugrpSelectVoyage.ResumeLayout(False)
        Me.ugrpPanelSelectVoyage.ResumeLayout(False)
        Me.pnlSelectCreateVoyage.ResumeLayout(False)
        CType(Me.ugrpExportVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugrpExportVoyage.ResumeLayout(False)
        Me.ugrpPanelExportVoyage.ResumeLayout(False)
        CType(Me.ugrpDeleteVoyage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugrpDeleteVoyage.ResumeLayout(False)
        Me.ugrpPanelDeleteVoyage.ResumeLayout(False)
        Me.pnlDeleteExport.ResumeLayout(False)
        CType(Me.ugrpBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugrpBackground.ResumeLayout(False)
        Me.ugrpPanelBackground.ResumeLayout(False)
        Me.ugrpPanelBackground.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtVoyageNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents errProvVoyage As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents optExisting As System.Windows.Forms.RadioButton
    Friend WithEvents optDefault As System.Windows.Forms.RadioButton
    Friend WithEvents optImport As System.Windows.Forms.RadioButton
    Friend WithEvents cmdVoyageCreate As System.Windows.Forms.Button
    Friend WithEvents cboExistingVoyage As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtVesselName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents udatEndVoyage As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents udatStartVoyage As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdVoyageSelect As System.Windows.Forms.Button
    Friend WithEvents cboSelectExisting As System.Windows.Forms.ComboBox
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents cboDefaultDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdVoyageConfirm As System.Windows.Forms.Button
    Friend WithEvents cmdVoyageExport As System.Windows.Forms.Button
    Friend WithEvents cboExportExisting As System.Windows.Forms.ComboBox
    Friend WithEvents txtDirection As System.Windows.Forms.TextBox
    Friend WithEvents cmdVoyageDelete As System.Windows.Forms.Button
    Friend WithEvents cboDeleteExisting As System.Windows.Forms.ComboBox
    Friend WithEvents txtVesselDraught As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ugrpCreateVoyage As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ugrpVoyageDetails As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ugrpPanelVoyageDetails As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents pnlSelectCreateVoyage As System.Windows.Forms.Panel
    Friend WithEvents ugrpSelectVoyage As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ugrpPanelSelectVoyage As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents ugrpDeleteVoyage As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ugrpPanelDeleteVoyage As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents ugrpExportVoyage As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ugrpPanelExportVoyage As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents pnlDeleteExport As System.Windows.Forms.Panel
    Friend WithEvents ugrpBackground As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ugrpPanelBackground As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents mobjSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mobjFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblVoyageDraughtWarning As System.Windows.Forms.Label
    Friend WithEvents ugrpPanelCreateVoyage As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
End Class
