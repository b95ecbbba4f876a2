''' <summary>
''' Public fields only; a new instance holds zero in each.
''' </summary>
Public Class clsBookmarkData
    Public iPage As Integer
    Public iBookmark As Integer
    Public iDummy As Integer
End Class
