''' <summary>
''' E-book screen: the e-book document from the Data folder, read only.
''' </summary>
Public Class frmEbook

    Private mobjParentForm As frmMain

    Private Sub frmEbook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rtbEbook.LoadFile(gsPath & "\Data\Ebook.rtf")
    End Sub

    Friend Sub SetParentForm(ByRef objParentForm As frmMain)
        mobjParentForm = objParentForm
    End Sub

End Class
