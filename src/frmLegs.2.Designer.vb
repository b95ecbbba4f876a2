Partial Class frmLegs
    Inherits System.Windows.Forms.Form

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
End Class
