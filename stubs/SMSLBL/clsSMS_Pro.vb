' Stand-in for clsSMS_Pro of the maker's licence library SMSLBL, which cannot be had here.
' A stand-in that always refuses: it makes no key and PCk never reports the program as unlocked.
Namespace SMSLBL

    Public Class clsSMS_Pro

        'Licence values set by the caller, kept only
        Public Key1 As String
        Public Key2 As String
        Public Key3 As String
        Public R1 As String
        Public R2 As String
        Public R3 As String
        Public R4 As String
        Public R5 As String
        Public Product As String
        Public TMaxDays As Integer
        Public StartLetterVirtualProductCode As String

        ''' <summary>
        ''' The licence check: always 0, not unlocked, so the caller opens the unlock dialog.
        ''' </summary>
        Public Function PCk(ByRef sError As String) As Long
            Return 0
        End Function

        ''' <summary>
        ''' The number the user quotes to the publisher: this computer's name.
        ''' </summary>
        Public Function GetSerialNumber() As String
            Return Environment.MachineName
        End Function

    End Class

End Namespace
