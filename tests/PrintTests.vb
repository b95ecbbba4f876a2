Imports System.IO
Imports System.Reflection

''' <summary>
''' Print: the passage plan compiled into txPreview, the printer rule of the print dialog and the
''' preview's pages; the help file. The print dialog stands in the way of the Print tool, so
''' CompilePreviewRTF and PreviewVoyageDetails are called by reflection; frmWait, the print dialog and the
''' preview are answered as a user would. Needs the local CUPS queues of build-and-test.sh: OfficeLaser
''' (the default) and PDF-Writer.
''' </summary>
<TestFixture>
Public Class PrintTests
    Inherits ProgramFixture

    Private Const SECTION_2 As String = "2) Port Dickson to Tanjung Piai" & vbLf & vbLf & " " & vbLf & _
        "Distance: 140.0" & vbLf & "Draught: 12.0" & vbLf & vbLf & "Sector 2: Malacca Strait south " & vbLf & vbLf & _
        "Primary Fixing" & vbLf & "Radar ranges" & vbLf & "Cross Checking" & vbLf & "GPS" & vbLf & _
        "Fix Frequency" & vbLf & "Every 20 min" & vbLf & "Bridge Manning" & vbLf & "Master, OOW and lookout" & vbLf & _
        "Maximum Speed" & vbLf & "14 kn" & vbLf & "Engine Condition" & vbLf & "Manoeuvring standby" & vbLf & _
        "Parallel Indexing" & vbLf & "-" & vbLf & "Positioning" & vbLf & "Radar fixes on the Malaysian coast." & vbLf & _
        "Traffic" & vbLf & "-" & vbLf & "Reporting" & vbLf & "-" & vbLf & _
        "Current" & vbLf & "Tidal stream up to 2 kn along the lane." & vbLf & "Security" & vbLf & "-" & vbLf & _
        "Contingencies" & vbLf & "-" & vbLf & "Other" & vbLf & "-" & vbLf

    ' The printer and the pages (0: all) picked in the print dialog, and the pages of the preview as shown (Nothing: no preview)
    Private msPrinter As String
    Private miFromPage, miToPage As Integer
    Private mlstPages As List(Of Bitmap)

    Private Function CallMain(ByVal sMethod As String, ByVal ParamArray objArgs() As Object) As Object
        Return GetType(frmMain).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mobjMain, objArgs)
    End Function

    ' The images anchored in txPreview, by text position
    Private Function ChartPositions() As List(Of Integer)
        Dim lstItems As IList = CType(mobjMain.txPreview.Images.GetType().GetField("Items", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mobjMain.txPreview.Images), IList)
        Return lstItems.Cast(Of Object).Select(Function(o) CInt(o.GetType().GetField("Position", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o))).ToList()
    End Function

    ' The Print tool past the menu: frmMain_Load's business layer is there, its licence check never run
    Private Sub Print(ByVal sPrinter As String, Optional ByVal iFromPage As Integer = 0, Optional ByVal iToPage As Integer = 0)
        GetType(frmMain).GetField("mobjBLMain", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(mobjMain, New clsMain)
        msPrinter = sPrinter
        miFromPage = iFromPage
        miToPage = iToPage
        mlstPages = Nothing
        mobjAnswerOther = AddressOf AnswerPrint
        CallMain("CompilePreviewRTF")
    End Sub

    Private Sub AnswerPrint(ByVal oForm As Form)
        If TypeOf oForm Is frmWait Then
            CType(oForm, frmWait).cmdOK.PerformClick()
        ElseIf TypeOf oForm Is PrintPreviewDialog Then
            ' Paged to the end, the preview stops at its last page once the pages are made
            With CType(oForm, PrintPreviewDialog).PrintPreviewControl
                .StartPage = 999
                If .StartPage = 999 Then Return
                mlstPages = New List(Of Bitmap)
                For iPage As Integer = 0 To .StartPage
                    .StartPage = iPage
                    Dim objPage As New Bitmap(.Width, .Height)
                    .DrawToBitmap(objPage, .ClientRectangle)
                    mlstPages.Add(objPage)
                Next
            End With
            oForm.Close()
        Else
            ' The print dialog: the printer and the pages (from, to) picked, then OK
            Dim objControls As List(Of Control) = oForm.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).ToList()
            objControls.OfType(Of ComboBox).First().SelectedItem = msPrinter
            ' The Pages choice as a user picks it, not while it is greyed out, then its range
            Dim objPages As RadioButton = objControls.OfType(Of RadioButton).First(Function(c) c.Text = "Pa&ges")
            If miFromPage > 0 AndAlso objPages.Enabled Then
                objPages.PerformClick()
                Dim objRange As List(Of TextBox) = objControls.OfType(Of TextBox).ToList()
                objRange(0).Text = CStr(miFromPage)
                objRange(1).Text = CStr(miToPage)
            End If
            oForm.AcceptButton.PerformClick()
        End If
    End Sub

    ' Text drawn on the page: dark pixels
    Private Function HasText(ByVal objPage As Bitmap) As Boolean
        For iY As Integer = 0 To objPage.Height - 1 Step 2
            For iX As Integer = 0 To objPage.Width - 1
                Dim objPixel As Color = objPage.GetPixel(iX, iY)
                If objPixel.R < 80 AndAlso objPixel.G < 80 AndAlso objPixel.B < 80 Then Return True
            Next
        Next
        Return False
    End Function

    Private Function Png(ByVal objPage As Bitmap) As Byte()
        Using objStream As New MemoryStream
            objPage.Save(objStream, Imaging.ImageFormat.Png)
            Return objStream.ToArray()
        End Using
    End Function

    <Test>
    Public Sub Print_CompilesTheVoyageWithAChartPerLegAndPreviewsThePagesChosen()
        StartScreens()
        Print("OfficeLaser")

        Assert.IsEmpty(mlstShown)
        Dim sText As String = mobjMain.txPreview.Text
        StringAssert.StartsWith("Passage Plan Malacca and Singapore Straits" & vbLf & vbLf & vbLf & _
                                "Voyage REF-E (Eastbound) by Reference" & vbLf & "From 15 Jan 2008 to 17 Jan 2008" & vbLf & vbLf & _
                                "Vessel Draught: 12.0" & vbLf & vbLf & vbLf & vbLf & "1) One Fathom Bank to Port Dickson" & vbLf, sText)
        StringAssert.DoesNotContain("§", sText)
        ' Every leg in number order, each with its chart under its heading
        Dim lstCharts As List(Of Integer) = ChartPositions()
        Dim iFrom As Integer = 0
        Dim sHeadings() As String = {"1) One Fathom Bank", "2) Port Dickson", "3) Singapore Strait west", "4) Horsburgh Lighthouse"}
        Assert.AreEqual(sHeadings.Length, lstCharts.Count)
        For iLeg As Integer = 0 To sHeadings.Length - 1
            iFrom = sText.IndexOf(sHeadings(iLeg), iFrom)
            Assert.That(iFrom, [Is].GreaterThanOrEqualTo(0), sHeadings(iLeg))
            Assert.That(lstCharts(iLeg), [Is].InRange(iFrom, sText.IndexOf("Distance:", iFrom)), sHeadings(iLeg))
        Next
        ' A leg's 20 markers: values, notes from RTF, "-" for the empty ones
        StringAssert.Contains(SECTION_2, sText)
        StringAssert.EndsWith("Other" & vbLf & "End of the straits passage." & vbLf & vbLf & New String("_"c, 54) & vbLf & vbLf, sText)

        ' The preview holds every page, each drawn
        Assert.IsNotNull(mlstPages)
        Assert.AreEqual(mobjMain.txPreview.Pages, mlstPages.Count)
        Assert.That(mlstPages.Count, [Is].GreaterThanOrEqualTo(sHeadings.Length))
        Assert.IsTrue(mlstPages.All(AddressOf HasText))

        ' Pages 2 to 3 chosen in the dialog: just those in the preview
        Dim lstAll As List(Of Bitmap) = mlstPages
        Print("OfficeLaser", 2, 3)
        Assert.AreEqual({Png(lstAll(1)), Png(lstAll(2))}, mlstPages.Select(AddressOf Png).ToArray())
    End Sub

    <Test>
    Public Sub Print_APdfLikePrinterIsRefused()
        StartScreens()
        Print("PDF-Writer")
        Assert.AreEqual({"Sorry, unable to print to the selected printer." & vbCrLf & "Please select a normal printer for output"}, mlstShown)
        Assert.IsNull(mlstPages)
    End Sub

    <Test>
    Public Sub Preview_AVoyageWithNoLegs_TheHeaderAloneOnOnePage()
        StartScreens()
        Dim sVoyageID As String = Guid.NewGuid().ToString()
        Dim objConn As New SqlServerCe.SqlCeConnection
        Dim objComm As New SqlServerCe.SqlCeCommand
        objConn.ConnectionString = gsConnectionString
        objConn.Open()
        objComm.Connection = objConn
        objComm.CommandText = "INSERT INTO tbl_VOYAGES (ID, Direction, VesselName, VoyageNumber, VoyageStartDate, VoyageEndDate) VALUES (@ID, 'West', 'Sea Star', '', @Start, @End);"
        objComm.Parameters.AddWithValue("@ID", sVoyageID)
        objComm.Parameters.AddWithValue("@Start", New Date(2009, 3, 2))
        objComm.Parameters.AddWithValue("@End", New Date(2009, 3, 4))
        objComm.ExecuteNonQuery()
        objConn.Close()

        ' After a plan with charts, as a second print in a session
        Assert.IsTrue(CBool(CallMain("PreviewVoyageDetails", EAST_VOYAGE)))
        Assert.IsFalse(CBool(CallMain("PreviewVoyageDetails", sVoyageID)))

        Assert.AreEqual("Passage Plan Malacca and Singapore Straits" & vbLf & vbLf & vbLf & _
                        "Voyage - (Westbound) by Sea Star" & vbLf & "From 02 Mar 2009 to 04 Mar 2009" & vbLf & vbLf & _
                        "Vessel Draught: -" & vbLf & vbLf & vbLf, mobjMain.txPreview.Text)
        Assert.IsEmpty(ChartPositions())
        Assert.AreEqual(1, mobjMain.txPreview.Pages)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub Help_TheHelpFileIsBesideTheProgram()
        Dim sFile As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "PPMS.chm")
        Assert.IsTrue(File.Exists(sFile))
        Assert.AreEqual("ITSF", New String(File.ReadAllBytes(sFile).Take(4).Select(Function(b) ChrW(b)).ToArray()))
    End Sub

End Class
