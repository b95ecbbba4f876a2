''' <summary>
''' Loading window, shown while the program starts.
''' </summary>
Public Class frmWaitLoad

End Class
