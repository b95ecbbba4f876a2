' Stand-in for frmInfo, the unlock dialog of the maker's licence library SMSLBL, which cannot be had here.
' A stand-in that always refuses: its controls are laid out here.
Namespace SMSLBL

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmInfo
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

        Friend WithEvents lblBoxCodeForXUnlock As System.Windows.Forms.Label
        Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
        Friend WithEvents lblBoxCodeIsWhere As System.Windows.Forms.Label
        Friend WithEvents txtCode As System.Windows.Forms.TextBox
        Friend WithEvents cmdUnlock As System.Windows.Forms.Button
        Friend WithEvents grpPhoneFax As System.Windows.Forms.GroupBox
        Friend WithEvents lblPhoneFax As System.Windows.Forms.Label
        Friend WithEvents lblVista As System.Windows.Forms.Label
        Friend WithEvents cmdClose As System.Windows.Forms.Button

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.lblBoxCodeForXUnlock = New System.Windows.Forms.Label
            Me.lblSerialNumber = New System.Windows.Forms.Label
            Me.lblBoxCodeIsWhere = New System.Windows.Forms.Label
            Me.txtCode = New System.Windows.Forms.TextBox
            Me.cmdUnlock = New System.Windows.Forms.Button
            Me.grpPhoneFax = New System.Windows.Forms.GroupBox
            Me.lblPhoneFax = New System.Windows.Forms.Label
            Me.lblVista = New System.Windows.Forms.Label
            Me.cmdClose = New System.Windows.Forms.Button
            Me.grpPhoneFax.SuspendLayout()
            Me.SuspendLayout()
            '
            'lblBoxCodeForXUnlock
            '
            Me.lblBoxCodeForXUnlock.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblBoxCodeForXUnlock.Location = New System.Drawing.Point(12, 12)
            Me.lblBoxCodeForXUnlock.Name = "lblBoxCodeForXUnlock"
            Me.lblBoxCodeForXUnlock.Size = New System.Drawing.Size(496, 50)
            Me.lblBoxCodeForXUnlock.TabIndex = 0
            '
            'lblSerialNumber
            '
            Me.lblSerialNumber.Location = New System.Drawing.Point(12, 68)
            Me.lblSerialNumber.Name = "lblSerialNumber"
            Me.lblSerialNumber.Size = New System.Drawing.Size(496, 18)
            Me.lblSerialNumber.TabIndex = 1
            '
            'lblBoxCodeIsWhere
            '
            Me.lblBoxCodeIsWhere.Location = New System.Drawing.Point(12, 92)
            Me.lblBoxCodeIsWhere.Name = "lblBoxCodeIsWhere"
            Me.lblBoxCodeIsWhere.Size = New System.Drawing.Size(496, 18)
            Me.lblBoxCodeIsWhere.TabIndex = 2
            '
            'txtCode
            '
            Me.txtCode.Location = New System.Drawing.Point(12, 114)
            Me.txtCode.Name = "txtCode"
            Me.txtCode.Size = New System.Drawing.Size(386, 20)
            Me.txtCode.TabIndex = 3
            '
            'cmdUnlock
            '
            Me.cmdUnlock.Location = New System.Drawing.Point(408, 112)
            Me.cmdUnlock.Name = "cmdUnlock"
            Me.cmdUnlock.Size = New System.Drawing.Size(100, 24)
            Me.cmdUnlock.TabIndex = 4
            Me.cmdUnlock.Text = "Unlock"
            '
            'grpPhoneFax
            '
            Me.grpPhoneFax.Controls.Add(Me.lblPhoneFax)
            Me.grpPhoneFax.Location = New System.Drawing.Point(12, 146)
            Me.grpPhoneFax.Name = "grpPhoneFax"
            Me.grpPhoneFax.Size = New System.Drawing.Size(496, 70)
            Me.grpPhoneFax.TabIndex = 5
            Me.grpPhoneFax.TabStop = False
            '
            'lblPhoneFax
            '
            Me.lblPhoneFax.Location = New System.Drawing.Point(8, 18)
            Me.lblPhoneFax.Name = "lblPhoneFax"
            Me.lblPhoneFax.Size = New System.Drawing.Size(480, 44)
            Me.lblPhoneFax.TabIndex = 0
            '
            'lblVista
            '
            Me.lblVista.ForeColor = System.Drawing.Color.DimGray
            Me.lblVista.Location = New System.Drawing.Point(12, 226)
            Me.lblVista.Name = "lblVista"
            Me.lblVista.Size = New System.Drawing.Size(496, 128)
            Me.lblVista.TabIndex = 6
            '
            'cmdClose
            '
            Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdClose.Location = New System.Drawing.Point(408, 362)
            Me.cmdClose.Name = "cmdClose"
            Me.cmdClose.Size = New System.Drawing.Size(100, 24)
            Me.cmdClose.TabIndex = 7
            Me.cmdClose.Text = "Close"
            '
            'frmInfo
            '
            Me.AcceptButton = Me.cmdUnlock
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.CancelButton = Me.cmdClose
            Me.ClientSize = New System.Drawing.Size(520, 398)
            Me.Controls.Add(Me.cmdClose)
            Me.Controls.Add(Me.lblVista)
            Me.Controls.Add(Me.grpPhoneFax)
            Me.Controls.Add(Me.cmdUnlock)
            Me.Controls.Add(Me.txtCode)
            Me.Controls.Add(Me.lblBoxCodeIsWhere)
            Me.Controls.Add(Me.lblSerialNumber)
            Me.Controls.Add(Me.lblBoxCodeForXUnlock)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmInfo"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.grpPhoneFax.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class

End Namespace
