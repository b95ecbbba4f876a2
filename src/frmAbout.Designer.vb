<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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

    Friend WithEvents lblPPMS As System.Windows.Forms.Label
    Friend WithEvents lblCreated As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblPublished As System.Windows.Forms.Label
    Friend WithEvents picAbout As System.Windows.Forms.PictureBox
    Friend WithEvents lblInternet As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.lblPPMS = New System.Windows.Forms.Label
        Me.lblCreated = New System.Windows.Forms.Label
        Me.lblPublished = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.picAbout = New System.Windows.Forms.PictureBox
        Me.lblInternet = New System.Windows.Forms.Label
        CType(Me.picAbout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPPMS
        '
        Me.lblPPMS.BackColor = System.Drawing.Color.White
        Me.lblPPMS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPPMS.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPPMS.Location = New System.Drawing.Point(27, 18)
        Me.lblPPMS.Name = "lblPPMS"
        Me.lblPPMS.Size = New System.Drawing.Size(485, 50)
        Me.lblPPMS.TabIndex = 0
        Me.lblPPMS.Text = "PASSAGE PLANNING GUIDE - Malacca && Singapore Straits   (Electronic Version)"
        Me.lblPPMS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCreated
        '
        Me.lblCreated.AutoSize = True
        Me.lblCreated.BackColor = System.Drawing.Color.Transparent
        Me.lblCreated.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreated.Location = New System.Drawing.Point(203, 86)
        Me.lblCreated.Name = "lblCreated"
        Me.lblCreated.Size = New System.Drawing.Size(145, 19)
        Me.lblCreated.TabIndex = 1
        Me.lblCreated.Text = "2nd Edition - 2008"
        '
        'lblPublished
        '
        Me.lblPublished.AutoSize = True
        Me.lblPublished.BackColor = System.Drawing.Color.Transparent
        Me.lblPublished.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPublished.Location = New System.Drawing.Point(28, 199)
        Me.lblPublished.Name = "lblPublished"
        Me.lblPublished.Size = New System.Drawing.Size(408, 19)
        Me.lblPublished.TabIndex = 2
        Me.lblPublished.Text = "Published by Northwind Marine Press Ltd"
        '
        'lblCopyright
        '
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.Location = New System.Drawing.Point(176, 123)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(359, 49)
        Me.lblCopyright.TabIndex = 3
        Me.lblCopyright.Text = "Copyright Notice"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(498, 216)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 32)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'picAbout
        '
        Me.picAbout.Image = CType(resources.GetObject("picAbout.Image"), System.Drawing.Image)
        Me.picAbout.Location = New System.Drawing.Point(48, 107)
        Me.picAbout.Name = "picAbout"
        Me.picAbout.Size = New System.Drawing.Size(113, 75)
        Me.picAbout.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picAbout.TabIndex = 6
        Me.picAbout.TabStop = False
        '
        'lblInternet
        '
        Me.lblInternet.AutoSize = True
        Me.lblInternet.BackColor = System.Drawing.Color.White
        Me.lblInternet.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInternet.ForeColor = System.Drawing.Color.DimGray
        Me.lblInternet.Location = New System.Drawing.Point(28, 235)
        Me.lblInternet.Name = "lblInternet"
        Me.lblInternet.Size = New System.Drawing.Size(386, 16)
        Me.lblInternet.TabIndex = 7
        Me.lblInternet.Text = "TechHelp:  www.northwindmarine.example/cm/support_ppms.htm"
        '
        'frmAbout
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(574, 260)
        Me.Controls.Add(Me.lblInternet)
        Me.Controls.Add(Me.picAbout)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblPublished)
        Me.Controls.Add(Me.lblCreated)
        Me.Controls.Add(Me.lblPPMS)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " E-Book Loading..."
        CType(Me.picAbout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
