' Stand-in for WSIL_UtilTx.clsRTFEditor, the maker's RTF note editor on the eight note tabs of frmLegs.
' It really edits RTF, on a RichTextBox filling the control; it has no toolbars.
Namespace WSIL_UtilTx

    Public Class clsRTFEditor
        Inherits UserControl

        ''' <summary>
        ''' Raised when the user edits the text (not when it is loaded); sText is the plain text.
        ''' </summary>
        Public Event TextHasChanged(ByRef sText As String)

        Private WithEvents mrtbEditor As New RichTextBox With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.None}
        Private mbIsLoading As Boolean = False

        Public Sub New()
            Controls.Add(mrtbEditor)
        End Sub

        ''' <summary>
        ''' This stand-in has no toolbars to show; the note tabs keep them off.
        ''' </summary>
        Public Property RTF_IsShowingToolbars As Boolean

        Public WriteOnly Property RTF_TextOnly As String
            Set(ByVal value As String)
                RTF_LoadAsRTF(value)
            End Set
        End Property

        ''' <summary>
        ''' This stand-in opens no dialogs, so it needs no parent form.
        ''' </summary>
        Public Sub RTF_ParentForm(ByVal objForm As Form)
        End Sub

        ''' <summary>
        ''' Loads RTF, or plain text when it does not start as RTF; RTF that fails to load leaves the
        ''' editor empty.
        ''' </summary>
        Public Sub RTF_LoadAsRTF(ByVal sText As String)
            mbIsLoading = True
            Try
                If sText.StartsWith("{\rtf") Then mrtbEditor.Rtf = sText Else mrtbEditor.Text = sText
            Catch ex As Exception
                mrtbEditor.Clear()
            Finally
                mbIsLoading = False
            End Try
        End Sub

        ''' <summary>
        ''' Returns the content as RTF. Mono reads a \par that closes the RichTextBox's RTF as one more
        ''' empty line, so it is dropped and a note keeps its length through load and save; a note whose
        ''' whole text was typed over has none, and a \pard or a \par within the text stays. A stylesheet
        ''' holding the default paragraph font goes before the generator group, where frmLegs' "Add
        ''' Heading 2" adds its style.
        ''' </summary>
        Public Sub RTF_SaveAsRTF(ByRef sRTF As String)
            sRTF = mrtbEditor.Rtf
            sRTF = System.Text.RegularExpressions.Regex.Replace(sRTF, "\\par(?=\s*}\s*$)", "")
            sRTF = sRTF.Replace("{\*\generator", "{\stylesheet{\s0 Normal;}{\*\cs10\additive Default Paragraph Font;}}{\*\generator")
        End Sub

        Private Sub mrtbEditor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrtbEditor.TextChanged
            If mbIsLoading Then Exit Sub
            Dim sText As String = mrtbEditor.Text
            RaiseEvent TextHasChanged(sText)
        End Sub

    End Class

End Namespace
