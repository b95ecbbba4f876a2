''' <summary>
''' Note shown before the print is compiled. It closes by itself after a few seconds, or by OK.
''' </summary>
Public Class frmWait

    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick, cmdOK.Click
        tmrClose.Stop()
        Me.Close()
    End Sub

End Class
