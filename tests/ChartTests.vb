Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' The chart screen built as frmMain_Load builds it and shown as frmMain's Chart button shows it,
''' driven by its controls: the zoom bar, the tool bar's buttons and the mouse on the map.
''' </summary>
<TestFixture>
Public Class ChartTests
    Inherits ProgramFixture

    Private Const EAST_LEG2 As String = "0cb7ef87-9e2f-4c8f-9fe2-77113244ca40"
    Private Const EAST_LEG4 As String = "db780ff3-6369-4cab-a6c4-acd638dc9293"
    Private Const WEST_LEG4 As String = "c7b5959b-e635-4d70-b5a9-cd06acf3d1f6"

#Region "Helpers"
    ' As frmMain.SelectMenu("btnMap"), which the licence check keeps from tests
    Private Sub ShowChart()
        mobjChart.Dock = DockStyle.Fill
        mobjChart.RefreshPOIList() : mobjChart.AddShapeLayers() : mobjChart.AddPointsLayers()
        mobjChart.CenterMap(gsCurrentSelectedLegID, False)
        mobjChart.Show() : mobjChart.BringToFront()
        Application.DoEvents()
    End Sub

    Private Sub ClickTool(ByVal sButton As String)
        Dim oBar As ToolBar = CType(mobjChart.Controls("toolBar"), ToolBar)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBar, {New ToolBarButtonClickEventArgs(oBar.Buttons(sButton))})
    End Sub

    ' Raises a mouse event on the map as the user's mouse does
    Private Sub Mouse(ByVal sEvent As String, ByVal oAt As Point, Optional ByVal eButton As MouseButtons = MouseButtons.None, Optional ByVal iDelta As Integer = 0)
        GetType(Control).GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(mobjChart.mapMain, {New MouseEventArgs(eButton, 1, oAt.X, oAt.Y, iDelta)})
    End Sub

    Private Function PixelOf(ByVal dLong As Double, ByVal dLat As Double) As Point
        Dim oOrigin As ActualMap.Point = mobjChart.mapMain.ToMapPoint(0, 0), oStep As ActualMap.Point = mobjChart.mapMain.ToMapPoint(1, 1)
        Return New Point(CInt((dLong - oOrigin.X) / (oStep.X - oOrigin.X)), CInt((dLat - oOrigin.Y) / (oStep.Y - oOrigin.Y)))
    End Function

    Private Function Middle() As Point
        Return New Point(mobjChart.mapMain.Width \ 2, mobjChart.mapMain.Height \ 2)
    End Function

    ' The map as drawn, one ARGB value a pixel, row after row
    Private Function Drawn() As Integer()
        Dim iWidth As Integer = mobjChart.mapMain.Width, iHeight As Integer = mobjChart.mapMain.Height
        Using oBitmap As Bitmap = mobjChart.mapMain.GetBitmap(iWidth, iHeight)
            Dim oData As BitmapData = oBitmap.LockBits(New Rectangle(0, 0, iWidth, iHeight), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim iPixels(iWidth * iHeight - 1) As Integer
            Marshal.Copy(oData.Scan0, iPixels, 0, iPixels.Length)
            oBitmap.UnlockBits(oData)
            Return iPixels
        End Using
    End Function

    ' Pixels in the POIs' strong colours: the blank charts, their grey borders and black outlines have none
    Private Function ColouredPixels() As Integer
        Return Drawn().Select(Function(i) Color.FromArgb(i)).Count(Function(o) Math.Max(o.R, Math.Max(o.G, o.B)) - Math.Min(o.R, Math.Min(o.G, o.B)) > 60)
    End Function

    ' The box around the pixels that differ between two drawings
    Private Function ChangedBox(ByVal iBefore() As Integer, ByVal iAfter() As Integer) As Rectangle
        Dim iWidth As Integer = mobjChart.mapMain.Width
        Dim iChanged = Enumerable.Range(0, iBefore.Length).Where(Function(i) iBefore(i) <> iAfter(i)).ToList
        If iChanged.Count = 0 Then Return Rectangle.Empty
        Return Rectangle.FromLTRB(iChanged.Min(Function(i) i Mod iWidth), iChanged.Min(Function(i) i \ iWidth), iChanged.Max(Function(i) i Mod iWidth) + 1, iChanged.Max(Function(i) i \ iWidth) + 1)
    End Function
#End Region

    ' Leg lines with their names, the waypoint track with its rhumb bearing and distance, the chart
    ' correction's lines, the nav aids, dangers and waypoints, centred half-way along the selected leg
    <Test>
    Public Sub Chart_DrawsTheVoyageCentredOnTheSelectedLeg()
        StartScreens()
        gsCurrentSelectedLegID = EAST_LEG3
        ShowChart()
        ' Leg 03E starts at 01°10'.5 N 103°35' E, Leg 04E at 01°18' N 104°20' E
        Dim oCentre As ActualMap.Point = mobjChart.mapMain.ToMapPoint(mobjChart.mapMain.Width / 2, mobjChart.mapMain.Height / 2)
        Assert.AreEqual(1.2375, oCentre.Y, 0.001)
        Assert.AreEqual(103.9583, oCentre.X, 0.001)
        ' Shown at 1:20,000 a mile (at least 6, 25 for more than 30): Leg 03E is over 30 nm, and 1:500,000 is
        ' step 1000 - 470,000 / 1,170 = 598 on the bar, which is 1:500,340
        Assert.AreEqual(598, mobjChart.utbZoom.Value)
        Assert.AreEqual(500340, mobjChart.mapMain.MapScale)

        mobjChart.utbZoom.Value = 1000
        With mobjChart.mapMain
            Assert.AreEqual("Leg 03E", .MapShapes.Identify(New ActualMap.Point(103.5833333, 1.175), 10).Label)
            ' Half-way from Waypoint 002E (01°45' N 102°30' E) to Waypoint 003E (01°12'.5 N 103°51' E)
            Assert.AreEqual("[111.7° - 87.3 nm]", .MapShapes.Identify(New ActualMap.Point(103.175, 1.4791667), 10).Label)
            ' The correction's two lines pass 0.12 nm either side of it
            Assert.AreEqual("", .MapShapes.Identify(New ActualMap.Point(103.75, 1.2166667), 40).Label)
            Assert.AreEqual("Raffles Lighthouse", .Identify(New ActualMap.Point(103.74, 1.16), 10).Fields(0))
            Assert.AreEqual("Wreck [14.2 m]", .Identify(New ActualMap.Point(101.9166667, 2.0833333), 10).Fields(0))
            Assert.AreEqual("WP 001E", .Identify(New ActualMap.Point(101.25, 2.6666667), 10).Fields(0))
        End With
        Assert.IsEmpty(mlstShown)
    End Sub

    ' The slider and the mouse wheel (a notch is 10 steps, the bar runs 0-1000) set the scale shown
    <Test>
    Public Sub Zoom_BySliderAndWheel_ScaleInTheStatusBar()
        StartScreens()
        ShowChart()
        mobjChart.utbZoom.Value = 1000
        Assert.AreEqual(30000, mobjChart.mapMain.MapScale)
        Assert.AreEqual("Scale: 1/30,000", mobjChart.statusZoom.Text)
        Mouse("MouseWheel", Middle, , -240)
        Assert.AreEqual(980, mobjChart.utbZoom.Value)
        Assert.AreEqual("Scale: 1/53,400", mobjChart.statusZoom.Text)
        Mouse("MouseWheel", Middle, , -120 * 200)
        Assert.AreEqual(0, mobjChart.utbZoom.Value)
        Assert.AreEqual("Scale: 1/1,200,000", mobjChart.statusZoom.Text)
    End Sub

    ' Zoom full brings every chart into view
    <Test>
    Public Sub ZoomFull_ShowsAllTheCharts()
        StartScreens()
        ShowChart()
        ClickTool("zoomFull")
        With mobjChart.mapMain
            ' The main chart runs from 95°30' E to 105° E and from 00°50' N to 06°30' N
            Dim oNW As ActualMap.Point = .ToMapPoint(0, 0), oSE As ActualMap.Point = .ToMapPoint(.Width, .Height)
            Assert.That(oNW.X <= 95.5 AndAlso oSE.X >= 105 AndAlso oSE.Y <= 0.833333 AndAlso oNW.Y >= 6.5)
            Assert.That(oSE.X - oNW.X < 9.6 OrElse oNW.Y - oSE.Y < 5.76)
            Assert.AreEqual("Scale: 1/" & Format(.MapScale, "#,0"), mobjChart.statusZoom.Text)
        End With
    End Sub

    ' The position under the pointer
    <Test>
    Public Sub Pointer_PositionInTheStatusBar()
        StartScreens()
        gsCurrentSelectedLegID = EAST_LEG3
        ShowChart()
        Mouse("MouseMove", PixelOf(103.85, 1.2083333))
        Assert.AreEqual("Pos: 01°12'.5 N, 103°51'.0 E", mobjChart.statusPosition.Text)
    End Sub

    ' The W block's overlay while the pointer rests over its area, the E block's when it goes on there,
    ' neither out at sea
    <Test>
    Public Sub BlockOverlays_ShowWhileThePointerIsOverTheirArea()
        StartScreens()
        ShowChart()
        ClickTool("zoomFull")
        Dim iChart() As Integer = Drawn()
        Dim oW As Point = PixelOf(101.7, 2.45)
        Mouse("MouseMove", oW) : Mouse("MouseMove", oW)
        Dim oChanged As Rectangle = ChangedBox(iChart, Drawn())
        Dim oBlock As Rectangle = Rectangle.FromLTRB(PixelOf(101.533333, 2.483333).X - 2, PixelOf(101.533333, 2.483333).Y - 2, PixelOf(101.916667, 1.95).X + 2, PixelOf(101.916667, 1.95).Y + 2)
        Assert.IsFalse(oChanged.IsEmpty)
        Assert.IsTrue(oBlock.Contains(oChanged))

        Mouse("MouseMove", PixelOf(103.1, 1.7))
        oChanged = ChangedBox(iChart, Drawn())
        oBlock = Rectangle.FromLTRB(PixelOf(102.908333, 1.766667).X - 2, PixelOf(102.908333, 1.766667).Y - 2, PixelOf(103.333334, 1.083333).X + 2, PixelOf(103.333334, 1.083333).Y + 2)
        Assert.IsFalse(oChanged.IsEmpty)
        Assert.IsTrue(oBlock.Contains(oChanged))

        Mouse("MouseMove", PixelOf(99, 4))
        Assert.IsTrue(ChangedBox(iChart, Drawn()).IsEmpty)
    End Sub

    ' A click on the tip shows the next; the tips turn by themselves while the pointer is on the map
    <Test>
    Public Sub Tips_NextOnClickAndInTurnWhileOverTheMap()
        StartScreens()
        ShowChart()
        Assert.AreEqual("Use your mouse wheel or the top left slidebar to zoom in and out", mobjChart.lblChartUseTip.Text)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mobjChart.lblChartUseTip, {EventArgs.Empty})
        Assert.AreEqual("Double-click on a leg or Nav.Aid or Danger to see the details", mobjChart.lblChartUseTip.Text)

        mobjChart.tmrTips.Interval = 100
        GetType(Control).GetMethod("OnMouseEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mobjChart.mapMain, {EventArgs.Empty})
        WaitUntil(Function() mobjChart.lblChartUseTip.Text = "Use the cross with arrows icon to pan the chart", 3)
        Assert.AreEqual("Use the cross with arrows icon to pan the chart", mobjChart.lblChartUseTip.Text)
    End Sub

    ' The pan tool drags the chart with the pointer; the centre tool brings the clicked point to the middle
    <Test>
    Public Sub PanAndCentreTools_MoveTheChart()
        StartScreens()
        ShowChart()
        With mobjChart.mapMain
            ClickTool("panTool")
            Dim oGrabbed As ActualMap.Point = .ToMapPoint(100, 100)
            Mouse("MouseDown", New Point(100, 100), MouseButtons.Left)
            Mouse("MouseMove", New Point(160, 140), MouseButtons.Left)
            Mouse("MouseUp", New Point(160, 140), MouseButtons.Left)
            Assert.AreEqual(oGrabbed.X, .ToMapPoint(160, 140).X, 0.0000001)
            Assert.AreEqual(oGrabbed.Y, .ToMapPoint(160, 140).Y, 0.0000001)

            ClickTool("centerTool")
            Dim oClicked As ActualMap.Point = .ToMapPoint(300, 200)
            Mouse("MouseDown", New Point(300, 200), MouseButtons.Left)
            Assert.AreEqual(oClicked.X, .ToMapPoint(.Width / 2, .Height / 2).X, 0.0000001)
            Assert.AreEqual(oClicked.Y, .ToMapPoint(.Width / 2, .Height / 2).Y, 0.0000001)
        End With
    End Sub

    ' The distance tool's total and its last leg's rhumb bearing and distance, until a right-click
    <Test>
    Public Sub DistanceTool_ShowsTheTotalAndTheLastLegsRhumbBearingAndDistance()
        StartScreens()
        gsCurrentSelectedLegID = EAST_LEG3
        ShowChart()
        mobjChart.utbZoom.Value = 1000
        ClickTool("distanceTool")
        ' At 1:30,000 a minute of arc is about 233 pixels: 2' east, then 2' north and 1' west
        Dim oA As Point = Middle(), oB As Point = Middle() + New Size(466, 0), oC As Point = oB + New Size(-233, -466)
        Mouse("MouseDown", oA, MouseButtons.Left)
        Assert.AreEqual("Distance: 0.0 nm", mobjChart.statusDistance.Text)
        Mouse("MouseMove", oB)
        Mouse("MouseDown", oB, MouseButtons.Left)
        Mouse("MouseMove", oC)
        Assert.IsTrue(mobjChart.statusDistance.Visible)
        Assert.AreEqual("Distance: 4.2 nm (Last Leg 333°.3 dist 2.22 nm) ", mobjChart.statusDistance.Text)

        Mouse("MouseDown", oC, MouseButtons.Right)
        Assert.IsFalse(mobjChart.statusDistance.Visible)
        Assert.AreEqual("", mobjChart.statusDistance.Text)
    End Sub

    ' The eraser hides the POIs, a second click brings them back
    <Test>
    Public Sub ClearShapes_HidesThePOIsThenShowsThemAgain()
        StartScreens()
        gsCurrentSelectedLegID = EAST_LEG3
        ShowChart()
        Assert.Greater(ColouredPixels(), 0)
        ClickTool("clearShapes")
        Assert.AreEqual(0, ColouredPixels())
        Assert.AreEqual(-1, mobjChart.mapMain.GetLayerIndex("Nav Aid"))
        ClickTool("clearShapes")
        Assert.Greater(ColouredPixels(), 0)
        Assert.Greater(mobjChart.mapMain.GetLayerIndex("Nav Aid"), -1)
    End Sub

    ' A double-click on a danger opens the legs screen on its leg
    <Test>
    Public Sub DoubleClickOnAPOI_OpensTheLegsScreenAtItsLeg()
        StartScreens()
        ShowChart()
        mobjChart.utbZoom.Value = 0
        Mouse("MouseDoubleClick", PixelOf(101.9166667, 2.0833333), MouseButtons.Left)
        Assert.AreEqual("Wreck", gsCurrentSelectedMapObjectName)
        Assert.AreEqual(EAST_LEG2, gsCurrentSelectedLegID)
        Assert.IsTrue(mobjMain.pnlDisplayArea.Controls.OfType(Of frmLegs).Single.Visible)
        Assert.IsFalse(mobjChart.Visible)
        Assert.IsEmpty(mlstShown)
    End Sub

    ' The last leg has no next start: its end is made up 20 nm on 045 east of 104°15' E, on 315 west of it
    <TestCase(EAST_VOYAGE, EAST_LEG4, 118.0, 10420.0, 45)>
    <TestCase(WEST_VOYAGE, WEST_LEG4, 115.0, 10320.0, 315)>
    Public Sub LastLeg_EndMadeUp20nmOn045EastElse315(ByVal sVoyage As String, ByVal sLeg As String, ByVal dLat As Double, ByVal dLong As Double, ByVal dCourse As Double)
        gsCurrentSelectVoyageID = sVoyage
        StartScreens()
        gsCurrentSelectedLegID = sLeg
        ShowChart()
        Dim dMidLat As Double, dMidLong As Double
        Call New clsNavcalc().Rhumb2(clsMath.DMT_DD(dLat / 100), clsMath.DMT_DD(dLong / 100), dCourse, 10, dMidLat, dMidLong, "")
        Dim oCentre As ActualMap.Point = mobjChart.mapMain.ToMapPoint(mobjChart.mapMain.Width / 2, mobjChart.mapMain.Height / 2)
        Assert.AreEqual(dMidLat, oCentre.Y, 0.0001)
        Assert.AreEqual(dMidLong, oCentre.X, 0.0001)
        ' 20 nm at 1:20,000 a mile: 1:400,000, step 684
        Assert.AreEqual(684, mobjChart.utbZoom.Value)
    End Sub

    ' A double-click hands the legs screen the POI's name: a danger's depth and a nav aid's racon are cut off
    <TestCase(104.4066667, 1.33, "Horsburgh Lighthouse")>
    Public Sub DoubleClick_LabelStrippedBackToThePOIName(ByVal dLong As Double, ByVal dLat As Double, ByVal sName As String)
        gsCurrentSelectVoyageID = WEST_VOYAGE
        StartScreens()
        ShowChart()
        mobjChart.utbZoom.Value = 1000
        mobjChart.mapMain.CenterAt(New ActualMap.Point(dLong, dLat))
        Mouse("MouseDoubleClick", PixelOf(dLong, dLat), MouseButtons.Left)
        Assert.AreEqual(sName, gsCurrentSelectedMapObjectName)
        Assert.IsEmpty(mlstShown)
    End Sub

    ' A voyage without POIs: nothing drawn over the charts, no point layers
    <Test>
    Public Sub VoyageWithoutPOIs_DrawsNothing()
        StartScreens()
        ShowChart()
        gsCurrentSelectVoyageID = Guid.NewGuid().ToString()
        gsCurrentSelectedLegID = ""
        ShowChart()
        ClickTool("zoomFull")
        Assert.AreEqual(0, ColouredPixels())
        For Each sLayer As String In {"Nav Aid", "Wreck/Danger", "Waypoint"}
            Assert.AreEqual(-1, mobjChart.mapMain.GetLayerIndex(sLayer))
        Next
        Assert.IsEmpty(mlstShown)
    End Sub

    ' A changed POI's two lines lie a fifth of its range either side of it, whatever its orientation
    <TestCase(0)>
    <TestCase(360)>
    Public Sub ChangedPOI_LinesEitherSideOfIt(ByVal iOrientation As Integer)
        StartScreens()
        Dim oLegs As New clsLegs, dsList As New DataSet
        oLegs.ListOfPOI(dsList, EAST_LEG3)
        Dim sID As String = dsList.Tables("POI").Select("Type = 'Changed POI'")(0)("ID").ToString()
        ' At 01°13' N 103°45' E, range 5 nm: north-south lines 1 nm west and east of it
        Assert.IsTrue(oLegs.UpdatePOI("Changed POI", "Chart Correction - deletion", 113.0, 10345.0, "", "", "", "5", iOrientation, sID))
        ShowChart()
        mobjChart.utbZoom.Value = 1000
        Assert.IsNotNull(mobjChart.mapMain.MapShapes.Identify(New ActualMap.Point(103.75 - 0.01664, 1.19), 10))
        Assert.IsNotNull(mobjChart.mapMain.MapShapes.Identify(New ActualMap.Point(103.75 + 0.01664, 1.19), 10))
    End Sub

End Class
