Public Class frmAbout

    Private Sub frmAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblCopyright.Text = "© Northwind Marine Press Ltd, 2008"
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves the picture and five labels.
    ''' </summary>
    Private Sub lblpic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        picAbout.Click, lblPublished.Click, lblCreated.Click, lblCopyright.Click, lblPPMS.Click, lblInternet.Click
        Me.Close()
    End Sub

End Class
