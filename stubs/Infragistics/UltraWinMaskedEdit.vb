' Stand-in for the Infragistics masked editor (Infragistics.Win.UltraWinMaskedEdit), built on the
' WinForms MaskedTextBox. Text and Value give the mask's literals with the characters typed in
' between; positions left blank give nothing, so an empty editor reads as its literals alone.
Namespace Infragistics.Win.UltraWinMaskedEdit

    Public Enum EditAsType
        Numeric
    End Enum

    Public Class UltraMaskedEdit
        Inherits MaskedTextBox

        Public Property EditAs As EditAsType
        Public ReadOnly Property PromptCharacterAppearance As Appearance = New Appearance()

        ' "9" and "#" take a digit; any other character stands for itself ("\" only escapes literals).
        Public WriteOnly Property InputMask As String
            Set(value As String)
                Mask = String.Concat(value.Replace("\", "").Select(Function(c) If(c = "9"c OrElse c = "#"c, "9", "\" & c)))
            End Set
        End Property

        ' Each character goes to the next blank that takes it; a literal jumps to its place.
        Public Shadows Property Text As String
            Get
                Dim oMask As MaskedTextProvider = MaskedTextProvider
                Return String.Concat(Enumerable.Range(0, oMask.Length).Where(Function(i) Not oMask.IsAvailablePosition(i)).Select(Function(i) oMask(i)))
            End Get
            Set(value As String)
                Dim oMask As MaskedTextProvider = MaskedTextProvider
                Dim iPos As Integer = 0
                Dim iLiteral As Integer
                Dim eHint As MaskedTextResultHint
                oMask.Clear()
                For Each c As Char In If(value, "")
                    iLiteral = iPos
                    Do While iLiteral < oMask.Length AndAlso (oMask.IsEditPosition(iLiteral) OrElse oMask(iLiteral) <> c)
                        iLiteral += 1
                    Loop
                    If iLiteral < oMask.Length Then
                        iPos = iLiteral + 1
                    Else
                        Do While iPos < oMask.Length AndAlso Not oMask.IsEditPosition(iPos)
                            iPos += 1
                        Loop
                        If iPos < oMask.Length AndAlso oMask.VerifyChar(c, iPos, eHint) Then
                            oMask.Replace(c, iPos)
                            iPos += 1
                        End If
                    End If
                Next
                MyBase.Text = oMask.ToString(True, True)
            End Set
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return Text
            End Get
        End Property
    End Class

End Namespace
