<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEbook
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

    Friend WithEvents rtbEbook As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rtbEbook = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'rtbEbook
        '
        Me.rtbEbook.BackColor = System.Drawing.Color.White
        Me.rtbEbook.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbEbook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbEbook.Location = New System.Drawing.Point(0, 0)
        Me.rtbEbook.Name = "rtbEbook"
        Me.rtbEbook.ReadOnly = True
        Me.rtbEbook.Size = New System.Drawing.Size(914, 656)
        Me.rtbEbook.TabIndex = 0
        Me.rtbEbook.Text = ""
        '
        'frmEbook
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(914, 656)
        Me.Controls.Add(Me.rtbEbook)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmEbook"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
End Class
