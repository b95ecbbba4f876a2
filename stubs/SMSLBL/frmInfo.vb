' Stand-in for frmInfo, the unlock dialog of the maker's licence library SMSLBL, which cannot be had here.
' A stand-in that always refuses: it shows the caller's texts, refuses every code and calls no web service.
Namespace SMSLBL

    Public Class frmInfo

        'Set by the caller before ShowDialog
        Public StartLetterVirtualProductCode As String
        Public SlotNr As Integer
        Public sWebServiceAddressForTest As String
        Public sProduct As String
        Public sSN As String
        Public sGarbColl As String
        Public objBL As clsSMS_Pro
        Public sWhat As String
        Public sBoxCodeForXUnlock As String
        Public sBoxCodeIsWhere As String
        Public sPhoneFaxButtons As String
        Public sPhoneFax As String
        Public VistaText As String

        ''' <summary>
        ''' The dialog's result: 0, not unlocked, whatever code is typed.
        ''' </summary>
        Public ReadOnly dVal As Double = 0

        Private Sub frmInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.Text = " Unlock the " & sWhat & " - " & sProduct
            lblBoxCodeForXUnlock.Text = sBoxCodeForXUnlock
            lblSerialNumber.Text = "Serial number: " & sSN
            lblBoxCodeIsWhere.Text = sBoxCodeIsWhere
            grpPhoneFax.Text = sPhoneFaxButtons
            lblPhoneFax.Text = sPhoneFax
            lblVista.Text = VistaText
        End Sub

        Private Sub cmdUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnlock.Click
            MessageBox.Show("The code """ & txtCode.Text & """ is not valid: the " & sWhat & " stays locked.", "Unlock", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

    End Class

End Namespace
