' Stand-in for the TX Text Control library (TXTextControl.dll): the text control frmMain compiles the
' passage plan in (txPreview) and prints page by page. A plain stand-in on RichTextBox: the text and its
' formatting live in the RichTextBox; images are kept beside the text, anchored at a character position,
' and displace complete lines; pages are laid out and drawn with GDI+ (Mono has no EM_FORMATRANGE).
Namespace TXTextControl

    Public Enum StringStreamType
        PlainText
        RichTextFormat
    End Enum

    Public Enum AppendSettings
        None
    End Enum

    Public Enum FindOptions
        NoMessageBox
    End Enum

    Public Enum HorizontalAlignment
        Left
        Center
    End Enum

    Public Enum ImageInsertionMode
        DisplaceCompleteLines
    End Enum

    ''' <summary>
    ''' An image for TextControl.Images.Add, read from a file.
    ''' </summary>
    Public Class Image
        Friend ReadOnly Picture As Drawing.Image
        Friend Alignment As HorizontalAlignment
        Friend Position As Integer

        ''' <summary>
        ''' Any format GDI+ reads, so iFilter is not needed. The picture is copied, so the file may be
        ''' overwritten; GDI+ opens it natively, hence "\" becomes "/".
        ''' </summary>
        Public Sub New(ByVal sFileName As String, ByVal iFilter As Integer)
            Using objFile As Drawing.Image = Drawing.Image.FromFile(sFileName.Replace("\", "/"))
                Picture = New Bitmap(objFile)
            End Using
        End Sub

        Friend Sub New(ByVal objPicture As Drawing.Image)
            Picture = objPicture
        End Sub
    End Class

    Public Class ImageCollection
        Private ReadOnly mobjControl As TextControl
        Friend ReadOnly Items As New List(Of Image)

        Friend Sub New(ByVal objControl As TextControl)
            mobjControl = objControl
        End Sub

        ''' <summary>
        ''' Anchors the image at the selection's start (the program passes -1). Images always displace
        ''' complete lines here: they stand on their own lines before the text of their paragraph.
        ''' </summary>
        Public Sub Add(ByVal objImage As Image, ByVal iAlignment As HorizontalAlignment, ByVal iTextPosition As Integer, ByVal iMode As ImageInsertionMode)
            objImage.Alignment = iAlignment
            objImage.Position = mobjControl.SelectionStart
            Items.Add(objImage)
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly mobjControl As TextControl

        Friend Sub New(ByVal objControl As TextControl)
            mobjControl = objControl
        End Sub

        Public ReadOnly Property Start As Integer
            Get
                Return mobjControl.SelectionStart
            End Get
        End Property

        ''' <summary>
        ''' Replaces the selection with the text. Mono's RTF reader drops \page, so page breaks are
        ''' loaded as form feeds, where the page layout breaks; and it keeps paragraph alignment only
        ''' when it reads a whole document, so RTF going into an empty control is read as one.
        ''' </summary>
        Public Sub Load(ByVal sText As String, ByVal iType As StringStreamType)
            If iType = StringStreamType.PlainText Then
                mobjControl.SelectedText = sText
                Return
            End If
            sText = System.Text.RegularExpressions.Regex.Replace(sText, "\\page\b", "\'0c")
            If mobjControl.TextLength = 0 Then mobjControl.Rtf = sText Else mobjControl.SelectedRtf = sText
        End Sub
    End Class

    Public Class TextControl
        Inherits RichTextBox

        Private Structure Piece
            Dim sText As String
            Dim objFont As Font
            Dim objColor As Color
            Dim sngWidth As Single
        End Structure

        Public ReadOnly Property Selection As New Selection(Me)
        Public ReadOnly Property Images As New ImageCollection(Me)

        Public Shadows Sub Clear()
            MyBase.Clear()
            Images.Items.Clear()
        End Sub

        ''' <summary>
        ''' Adds the text at the end, as it stands: this stand-in has no other way of appending.
        ''' </summary>
        Public Sub Append(ByVal sText As String, ByVal iType As StringStreamType, ByVal iSettings As AppendSettings)
            [Select](TextLength, 0)
            Selection.Load(sText, iType)
        End Sub

        ''' <summary>
        ''' Selects the first sText from iStart on and returns its position, or -1. No message box is
        ''' ever shown.
        ''' </summary>
        Public Overloads Function Find(ByVal sText As String, ByVal iStart As Integer, ByVal iOptions As FindOptions) As Integer
            Dim iPosition As Integer = If(iStart > TextLength, -1, Text.IndexOf(sText, iStart, StringComparison.Ordinal))
            If iPosition >= 0 Then [Select](iPosition, sText.Length)
            Return iPosition
        End Function

        ''' <summary>
        ''' Inserts the clipboard's image at the selection. Mono's X11 clipboard says it holds an image
        ''' but hands none back through the X selection, so the image is read where Mono keeps it
        ''' (XplatUIX11.Clipboard); with none there the operation has failed, as .NET reports it.
        ''' </summary>
        Public Shadows Sub Paste()
            Dim objPicture As Drawing.Image = Clipboard.GetImage()
            Dim objStore As Object = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms")?.GetField("Clipboard", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
            If objPicture Is Nothing AndAlso objStore IsNot Nothing Then objPicture = objStore.GetImage()
            If objPicture Is Nothing Then Throw New Runtime.InteropServices.ExternalException("Requested Clipboard operation did not succeed.")
            Images.Add(New Image(objPicture), HorizontalAlignment.Left, -1, ImageInsertionMode.DisplaceCompleteLines)
        End Sub

        ''' <summary>
        ''' The number of pages the content fills within the margins of the default printer's page.
        ''' </summary>
        Public ReadOnly Property Pages As Integer
            Get
                Dim objPage As New Printing.PageSettings
                Return LayOutPages(New Rectangle(objPage.Margins.Left, objPage.Margins.Top, _
                                                 objPage.Bounds.Width - objPage.Margins.Left - objPage.Margins.Right, _
                                                 objPage.Bounds.Height - objPage.Margins.Top - objPage.Margins.Bottom), Nothing, 0)
            End Get
        End Property

        Public Sub Print(ByVal iPage As Integer, ByVal e As Printing.PrintPageEventArgs)
            LayOutPages(e.MarginBounds, e.Graphics, iPage)
        End Sub

        ''' <summary>
        ''' Lays the paragraphs out on pages of rBounds (hundredths of an inch), words wrapped with
        ''' their font and colour, lines aligned as their paragraph; draws page iDrawPage on
        ''' objTarget (none when 0) and returns the number of pages. Text is measured on a bitmap of
        ''' its own, so Pages and Print agree; it is drawn in the target's pixels, because Mono's
        ''' GDI+ ignores PageScale and measures in pixels whatever the PageUnit.
        ''' </summary>
        Private Function LayOutPages(ByVal rBounds As Rectangle, ByVal objTarget As Graphics, ByVal iDrawPage As Integer) As Integer
            Dim objFormat As StringFormat = CType(StringFormat.GenericTypographic.Clone, StringFormat)
            Dim iSelectionStart As Integer = SelectionStart
            Dim iSelectionLength As Integer = SelectionLength
            Dim iPage As Integer = 1
            Dim sngY As Single = rBounds.Top
            Dim iStart As Integer = 0
            Dim bPageBreak As Boolean = False

            objFormat.FormatFlags = objFormat.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            If objTarget IsNot Nothing Then objTarget.PageUnit = GraphicsUnit.Pixel

            Using objBitmap As New Bitmap(1, 1), objMeasure As Graphics = Graphics.FromImage(objBitmap)
                For Each sParagraph As String In Text.Split(ChrW(10))
                    If bPageBreak Then
                        iPage += 1
                        sngY = rBounds.Top
                    End If
                    bPageBreak = sParagraph.Contains(vbFormFeed)

                    For Each objImage As Image In Images.Items
                        If objImage.Position >= iStart AndAlso objImage.Position <= iStart + sParagraph.Length Then
                            ' At screen size (96 dpi: Mono's JPEG files carry no resolution), shrunk to fit the page
                            Dim sngWidth As Single = objImage.Picture.Width * 100 / 96
                            Dim sngHeight As Single = objImage.Picture.Height * 100 / 96
                            Dim sngScale As Single = Math.Min(1, Math.Min(rBounds.Width / sngWidth, rBounds.Height / sngHeight))
                            sngWidth *= sngScale
                            sngHeight *= sngScale
                            If sngY + sngHeight > rBounds.Bottom AndAlso sngY > rBounds.Top Then
                                iPage += 1
                                sngY = rBounds.Top
                            End If
                            If iPage = iDrawPage Then
                                objTarget.DrawImage(objImage.Picture, (rBounds.Left + (rBounds.Width - sngWidth) * objImage.Alignment / 2) * objTarget.DpiX / 100, _
                                                    sngY * objTarget.DpiY / 100, sngWidth * objTarget.DpiX / 100, sngHeight * objTarget.DpiY / 100)
                            End If
                            sngY += sngHeight
                        End If
                    Next

                    ' Words (with their trailing spaces), split where the format changes, wrapped into lines
                    [Select](iStart, 0)
                    Dim sngShare As Single = If(SelectionAlignment = Windows.Forms.HorizontalAlignment.Center, 0.5F, If(SelectionAlignment = Windows.Forms.HorizontalAlignment.Right, 1.0F, 0.0F))
                    Dim sngEmptyHeight As Single = SelectionFont.GetHeight(100)
                    Dim lstLines As New List(Of List(Of Piece))
                    lstLines.Add(New List(Of Piece))
                    Dim sngX As Single = 0
                    Dim iChar As Integer = 0
                    Do While iChar < sParagraph.Length
                        [Select](iStart + iChar, 1)
                        Dim objFont As Font = SelectionFont
                        Dim objColor As Color = SelectionColor
                        Dim iEnd As Integer = iChar
                        Do
                            iEnd += 1
                            If iEnd = sParagraph.Length OrElse (sParagraph(iEnd) <> " "c AndAlso sParagraph(iEnd - 1) = " "c) Then Exit Do
                            [Select](iStart + iEnd, 1)
                        Loop While SelectionFont.Equals(objFont) AndAlso SelectionColor = objColor
                        Dim sPiece As String = sParagraph.Substring(iChar, iEnd - iChar).Replace(vbFormFeed, "")
                        Dim sngWidth As Single = objMeasure.MeasureString(sPiece, objFont, PointF.Empty, objFormat).Width * 100 / objMeasure.DpiX
                        If sngX + sngWidth > rBounds.Width AndAlso lstLines.Last.Count > 0 Then
                            lstLines.Add(New List(Of Piece))
                            sngX = 0
                        End If
                        lstLines.Last.Add(New Piece With {.sText = sPiece, .objFont = objFont, .objColor = objColor, .sngWidth = sngWidth})
                        sngX += sngWidth
                        iChar = iEnd
                    Loop

                    For Each lstLine In lstLines
                        Dim sngHeight As Single = If(lstLine.Count = 0, sngEmptyHeight, lstLine.Max(Function(p) p.objFont.GetHeight(100)))
                        If sngY + sngHeight > rBounds.Bottom AndAlso sngY > rBounds.Top Then
                            ' An empty line that does not fit only pads the bottom of the page
                            If lstLine.Count = 0 Then Continue For
                            iPage += 1
                            sngY = rBounds.Top
                        End If
                        If iPage = iDrawPage Then
                            sngX = rBounds.Left + (rBounds.Width - lstLine.Sum(Function(p) p.sngWidth)) * sngShare
                            For Each objPiece In lstLine
                                Using objBrush As New SolidBrush(objPiece.objColor)
                                    objTarget.DrawString(objPiece.sText, objPiece.objFont, objBrush, sngX * objTarget.DpiX / 100, _
                                                         (sngY + sngHeight - objPiece.objFont.GetHeight(100)) * objTarget.DpiY / 100, objFormat)
                                End Using
                                sngX += objPiece.sngWidth
                            Next
                        End If
                        sngY += sngHeight
                    Next
                    iStart += sParagraph.Length + 1
                Next
            End Using

            [Select](iSelectionStart, iSelectionLength)
            Return iPage
        End Function

    End Class

End Namespace
