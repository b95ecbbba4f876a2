' Shows the voyage chart: raster chart layers, leg and waypoint lines, chart-correction marks and
' point layers for nav aids, dangers and waypoints, all drawn from the "POI" table that
' RefreshPOIList loads into mdsPOI. On load the form reads POIs, formats the map, adds layers,
' sets the zoom bar and centres on the selected leg. Map events drive the status bar, the zoom
' bar, the distance readout, the block overlays shown on hover and a rotating tip label. The
' parent form must be set through SetParentForm before the form loads. Other forms call
' RefreshPOIList, AddShapeLayers, AddPointsLayers, CenterMap and GetMapBitmap to redraw or
' snapshot the chart.
Imports ActualMap
Imports ActualMap.Windows
Imports System.Windows.Forms.Form
Imports System.Guid


Public Class frmChart

#Region "Class level variables"
    Private mAppPath As String
    ''' <summary>
    ''' Set by SetParentForm; used to close the app when POI reading fails and to open the legs form
    ''' on double-click.
    ''' </summary>
    Private mobjParentForm As frmMain
    ''' <summary>
    ''' Main chart raster; stays visible and opaque.
    ''' </summary>
    Private mobjLayerCharts As Layer
    ''' <summary>
    ''' Overlay raster, hidden until the mouse hovers over the W block area in CheckIfHoverOnBlock.
    ''' </summary>
    Private mobjLayerChartW_Block As Layer
    Private mobjLayerChartE_Block As Layer
    ''' <summary>
    ''' Holds the "POI" table; every display method picks rows from it by their Type column ('Leg
    ''' Start', 'Waypoint', 'Changed POI', 'Nav Aid', 'Wreck/Danger').
    ''' </summary>
    Private mdsPOI As DataSet
    Private mobjBL As clsChart
    ''' <summary>
    ''' Result of mobjBL.ReadPOIs; when False, AddShapeLayers and AddPointsLayers clear the vectors
    ''' and draw nothing.
    ''' </summary>
    Private mbIsPOI As Boolean

    'this is for the tips displayed on the lower left corner:
    Private msListOfTips() As String = New String() { _
    "Use your mouse wheel or the top left slidebar to zoom in and out", _
    "Double-click on a leg or Nav.Aid or Danger to see the details", _
    "Use the cross with arrows icon to pan the chart", _
    "Use the cross icon to recenter the chart", _
    "Use the ruler icon to measure bearing and distance (right-click to stop measurement)", _
    "Use the eraser icon to remove the POIs (click again to display the POIs)", _
    "Use the magnifying glass to zoom out and see all the charts", _
    "You can add your own POIs (including waypoints) in the Legs Details form", _
    "The POIs are: Nav Aid (yellow circle around a navigation aid)", _
    "The POIs are: Wreck/Danger (red square around a wreck or a danger)", _
    "The POIs are: Changed POI (two magenta lines crossing a (re)moved chart detail)", _
    "The POIs are: Waypoint (blue diamond and blue rhumb line between waypoints)"}

    'for the audit of mouse inside charts
    Private mdCurrentLat As Double
    ''' <summary>
    ''' Written by mapMain_MouseMove on each move and read by CheckIfHoverOnBlock, which takes no
    ''' coordinates of its own.
    ''' </summary>
    Private mdCurrentLong As Double

#End Region

#Region "Form handling"

    ''' <summary>
    ''' Stopping the timer keeps tips from changing once the form is closing.
    ''' </summary>
    Private Sub frmChart_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        tmrTips.Stop()
    End Sub

    Private Sub frmChart_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        tmrTips.Stop()
    End Sub

    ''' <summary>
    ''' MouseEnter gives the map focus, so moving onto the map restarts the tip rotation.
    ''' </summary>
    Private Sub mapMain_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mapMain.GotFocus
        tmrTips.Start()
    End Sub

    Private Sub frmChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the license key:
        ActualMap.License.SetLicenseKey("YOUR-ACTUALMAP-LICENSE-KEY")

        ' mdsPOI and mobjBL must exist before RefreshPOIList, and RefreshPOIList must run before
        ' AddLayers and CenterMap, since both read mdsPOI and mbIsPOI.
        mdsPOI = New DataSet()
        mobjBL = New PPMalaccaSingapore.clsChart
        RefreshPOIList()

        'Format map:
        FormatMap()

        'Add Layers:
        AddLayers()

        'set up the Zoom track bar:
        utbZoom.SmallChange = 10
        utbZoom.LargeChange = 100
        ' The bar runs from 0 (scale 1/1,200,000) to 1000 (scale 1/30,000); its start value of 726
        ' gives 30000 + 0.274 × 1170000 = 1/350,580.
        utbZoom.MinValue = 0 : utbZoom.MaxValue = 1000
        utbZoom.Value = 726 : mapMain.MapScale = GetMapScaleFromZoom(utbZoom.Value)


        'Go to current leg
        'initial display of the chart on the selected leg:
        CenterMap(gsCurrentSelectedLegID, True)

        'Make the panningTool button pressed:
        mapMain.MapTool = ActualMap.Windows.MapTool.Pan : toolBar.Buttons("panTool").Pushed = True

        'Display a useful tip:
        lblChartUseTip.Text = msListOfTips(0)

    End Sub

    Private Sub frmChart_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        mapMain.Refresh()
    End Sub

#End Region

#Region "Toolbar and zoom track bar events"
    Private Sub toolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar.ButtonClick

        ' Static, so the shown or hidden state of the vectors carries over between clicks.
        Static bVectorsHidden As Boolean = False
        'check if the button can be pressed: these cases:
        ' if the button clicked is among 3 pan, rule and center: push the button
        ' otherwise, do nothing


        'if it's a real button toggle, the box is pushed
        If e.Button.Style = ToolBarButtonStyle.ToggleButton Then
            'Change the state / look of the button on the toolbar
            Dim toolButtonOther As ToolBarButton
            ' Every button, toggle or not, is released first, so only the clicked toggle shows as
            ' pressed.
            For Each toolButtonOther In toolBar.Buttons
                toolButtonOther.Pushed = False
            Next
            e.Button.Pushed = True
        End If


        'Set the maptool and / or change the view of the map
        If e.Button Is zoomFull Then
            ' Kept apart from the ElseIf chain below, so a full zoom leaves the current map tool
            ' unchanged.
            mapMain.ZoomFull()
            mapMain.Refresh()
        End If

        'New: For clearing all the vectors:
        If e.Button Is clearShapes Then
            ' Both shape and point layers are rebuilt from mdsPOI when shown again, so POI edits
            ' made while hidden appear as well.
            If bVectorsHidden = True Then
                ' Vectors are currently hidden so Display them
                AddShapeLayers() : AddPointsLayers()
            Else
                'Vectors are currently Visible so Hide them
                RemoveShapeLayers() : RemovePointsLayers()
            End If
            mapMain.Refresh()
            bVectorsHidden = Not bVectorsHidden
        ElseIf e.Button Is panTool Then
            mapMain.MapTool = ActualMap.Windows.MapTool.Pan
        ElseIf e.Button Is centerTool Then
            mapMain.MapTool = ActualMap.Windows.MapTool.Center
        ElseIf e.Button Is distanceTool Then
            mapMain.MapTool = ActualMap.Windows.MapTool.Distance
        End If
    End Sub

    Private Sub mapMain_DistanceToolMove(ByVal sender As Object, ByVal e As ActualMap.Windows.DistanceToolEventArgs) Handles mapMain.DistanceToolMove
        'Display the distance for each leg of the distancetool's polyline
        Dim dDistTotal As Double = e.Distance
        ' The polyline holds one vertex per click; at least two are needed before a last leg
        ' exists.
        Dim iLastLegIndex As Integer = e.Polyline.Count - 1
        Dim sLastLeg As String = ""

        If iLastLegIndex > 0 Then
            Dim sLastBrg As Double, sLastDist As Double
            Dim sErr As String = ""
            Dim sLat1 As Double, sLat2 As Double, sLon1 As Double, sLon2 As Double
            Dim objNautical As clsNavcalc = New PPMalaccaSingapore.clsNavcalc

            ' Polyline X is longitude and Y is latitude, so they are swapped into the lat, lon
            ' order the Rhumb1 call takes.
            sLon1 = e.Polyline(iLastLegIndex - 1).X : sLat1 = e.Polyline(iLastLegIndex - 1).Y
            sLon2 = e.Polyline(iLastLegIndex).X : sLat2 = e.Polyline(iLastLegIndex).Y

            ' Two identical vertices are skipped, so no bearing is computed for a zero-length leg.
            If sLat1 <> sLat2 OrElse sLon1 <> sLon2 Then
                objNautical.Rhumb1(sLat1, sLon1, sLat2, sLon2, sLastBrg, sLastDist, sErr)
                ' Text is added only when Rhumb1 leaves sErr empty; a bearing of 45.3 and distance
                ' of 3.456 show as "045°.3" and "3.46".
                If sErr = "" Then sLastLeg = " (Last Leg " & Format(sLastBrg, "000\°.0") & " dist " & Format(sLastDist, "##0.00") & " nm) "
            End If
            objNautical = Nothing
        End If

        statusDistance.Visible = True
        ' The total from the tool is multiplied by 60 before it is shown in nm; sLastLeg is empty
        ' for the first segment.
        statusDistance.Text = "Distance: " & Format(dDistTotal * 60, "##0.0") & " nm" & sLastLeg

    End Sub

    Private Sub mapMain_DistanceToolFinished(ByVal sender As Object, ByVal e As ActualMap.Windows.DistanceToolEventArgs) Handles mapMain.DistanceToolFinished
        statusDistance.Text = String.Empty
        ' Hidden so the readout appears only while a measurement is running.
        statusDistance.Visible = False

    End Sub

    Private Sub mapMain_MapScaleChanged(ByVal sender As Object, ByVal e As ActualMap.Windows.MapScaleChangedEventArgs) Handles mapMain.MapScaleChanged
        statusZoom.Text = "Scale: 1/" + Format(mapMain.MapScale, "#,0.")
    End Sub

    Private Sub utbZoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles utbZoom.ValueChanged
        ' Maps the 0 to 1000 bar position to a scale through the same linear rule as the mouse
        ' wheel.
        mapMain.MapScale = GetMapScaleFromZoom(utbZoom.Value)
        'update indicative value area:
        mapMain.Refresh()
    End Sub

    Private Sub mapMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles mapMain.MouseMove

        ' Static flags and the last position persist across moves; bIsBlockDisplay is kept up to
        ' date by CheckIfHoverOnBlock through ByRef.
        Static bIsBlockDisplay As Boolean = False
        Static sLastLat As Double = 0D
        Static sLastLong As Double = 0D

        Dim oPoint As Point
        oPoint = mapMain.ToMapPoint(e.X, e.Y)

        'Update the Status Bar so the user can see the latitude/longitude
        mdCurrentLat = oPoint.Y
        mdCurrentLong = oPoint.X
        statusPosition.Text = "Pos: " + clsUI.Lat_Out(mdCurrentLat) + ", " + clsUI.Long_Out(mdCurrentLong)

        ' While an overlay is up, each move rechecks so the overlay is hidden as soon as the mouse
        ' leaves its area.
        If bIsBlockDisplay Then
            CheckIfHoverOnBlock(bIsBlockDisplay)
        Else
            ' Otherwise the hover check runs only when the mouse moved under 0.002 degrees in both
            ' latitude and longitude since the last event, which avoids hit-testing on fast
            ' sweeps.
            If System.Math.Abs(mdCurrentLat - sLastLat) < 0.002 And System.Math.Abs(mdCurrentLong - sLastLong) < 0.002 Then
                CheckIfHoverOnBlock(bIsBlockDisplay)
            End If
        End If

        sLastLat = mdCurrentLat : sLastLong = mdCurrentLong
    End Sub

    Private Sub mapMain_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mapMain.MouseEnter
        ' Focus is taken on entry so wheel events reach the map and GotFocus starts the tips
        ' timer.
        mapMain.Focus()
    End Sub

    Private Sub mapMain_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mapMain.MouseWheel
        Dim iTmpZoom As Integer = utbZoom.Value
        ' One wheel notch has a Delta of 120, so each notch moves the zoom bar by 10 units; a
        ' notch back at value 5 gives -5, clamped to 0.
        iTmpZoom = iTmpZoom + CInt((e.Delta / 120) * 10)
        If iTmpZoom < 0 Then iTmpZoom = 0 Else If iTmpZoom > 1000 Then iTmpZoom = 1000
        utbZoom.Value = iTmpZoom
        mapMain.MapScale = GetMapScaleFromZoom(iTmpZoom)
    End Sub

    Private Sub mapMain_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mapMain.MouseDoubleClick
        'Convert mouse screen position to the map's coordinate system
        Dim oPnt As Point = mapMain.ToMapPoint(e.X, e.Y)

        ' Shapes on the MapShapes layer (leg and track lines) are checked first; point and raster
        ' layers are checked only when no shape lies within 10 of the click.
        Try
            'First, try in the MapShapes layer
            If mapMain.MapShapes.Identify(oPnt, 10) Is Nothing Then

                'Otherwise, try in all visible layers
                Dim rs As Recordset = mapMain.Identify(oPnt, 10)

                ' An empty recordset clears the selection and opens no form.
                If rs.EOF Then
                    'Nothing found
                    gsCurrentSelectedMapObjectName = ""
                Else
                    ' Field 0 holds the object label; point labels built by DisplayDangers and
                    ' DisplayVisualAids carry a bracketed suffix that has to be removed to get
                    ' back the plain name.
                    rs.MoveFirst() : gsCurrentSelectedMapObjectName = rs.Fields(0).ToString
                    ' A danger label like "Wreck A [12 m]" ends in "m]"; cutting one character
                    ' before the last "[" drops the space and leaves "Wreck A".
                    If gsCurrentSelectedMapObjectName.EndsWith("m]") Then
                        gsCurrentSelectedMapObjectName = gsCurrentSelectedMapObjectName.Substring(0, gsCurrentSelectedMapObjectName.LastIndexOf("["c) - 1).Trim
                    ElseIf gsCurrentSelectedMapObjectName.EndsWith("]") Then
                        ' Nav aid labels with a racon, like "Buoy 3 [K]", are cut the same way to
                        ' "Buoy 3".
                        gsCurrentSelectedMapObjectName = gsCurrentSelectedMapObjectName.Substring(0, gsCurrentSelectedMapObjectName.LastIndexOf("["c) - 1).Trim
                    End If
                    'pop up the legs form:
                    mobjParentForm.ShowLegsForm()
                End If
            Else
                'Shape found on the shapes layer. Open up the legs form event if it is an extra POI:
                gsCurrentSelectedMapObjectName = mapMain.MapShapes.Identify(oPnt, 10).Label.ToString
                'pop up the legs form:
                mobjParentForm.ShowLegsForm()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub tmrTips_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTips.Tick
        ' Both the timer and a click on the label move to the next tip through ChangeTip's shared
        ' counter.
        ChangeTip()
    End Sub

    Private Sub lblChartUseTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblChartUseTip.Click
        ChangeTip()
    End Sub
#End Region

#Region "Public methods, not to be invoked externally"

    ''' <summary>
    ''' Must be called before the form loads, because RefreshPOIList in Load closes the parent form
    ''' on error.
    ''' </summary>
    Friend Sub SetParentForm(ByRef objParentForm As frmMain)
        mobjParentForm = objParentForm
    End Sub

    Private Sub FormatMap()
        'Set coordinate system and unit:
        mapMain.CoordinateSystem = ActualMap.CoordSystem.WGS1984 : mapMain.MapUnit = ActualMap.MeasureUnit.NauticalMile
        'set the default smoothing mode:
        'SmoothingMode: HighQuality for map exports, HighSpeed for Navigation:
        mapMain.SmoothingMode = ActualMap.SmoothingMode.HighQuality

    End Sub

    Friend Sub GetMapBitmap(ByVal sLegID As String, ByRef objGetBitmap As Bitmap)
        Try
            ' Only the scale is saved and put back afterwards; the centre is left on the snapshot
            ' leg.
            Dim dScale As Double = mapMain.MapScale
            ' Passing True selects the snapshot scaling rule in CenterMapForBitmap, not the
            ' interactive one.
            CenterMapForBitmap(sLegID, True)
            mapMain.Refresh()
            ' Fixed 600 x 375 pixel size, independent of the control's size on screen.
            objGetBitmap = mapMain.GetBitmap(600, 375)  '375 for 4x2.5"  or  737 for 1/2Page  (600x2.725)
            mapMain.MapScale = dScale
        Catch
            objGetBitmap = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Finds the leg whose LegID matches, centres on its midpoint and sets the scale from the leg
    ''' length; when snapshot is False it also moves the zoom bar to match.
    ''' </summary>
    Private Sub CenterMapForBitmap(ByVal sLegID As String, ByVal bIsForBitMapSnapshot As Boolean)

        Dim sErr As String = ""
        Dim sLegLength As Double, sLegBrg As Double
        Dim sStartLat As Double, sStartLong As Double
        Dim sEndLat As Double, sEndLong As Double
        Dim sLegGuid As Guid
        Dim boolCentered As Boolean = False
        ' Rhumb1 is used here to fill a bearing and distance from two points, and Rhumb2 to fill
        ' an end point from a start, bearing and distance.
        Dim objNautical As clsNavcalc = New PPMalaccaSingapore.clsNavcalc

        'If leg is missing or something goes wrong: center on current ship position
        If sLegID = "" Then
            ' With no leg, the map is centred on the point already at the middle of the control,
            ' so the view stays where it is.
            mapMain.CenterAt(mapMain.ToMapPoint(mapMain.Width / 2, mapMain.Height / 2))
            Exit Sub
        End If

        'Convert the string in GUID:
        sLegGuid = New Guid(sLegID)

        'Find leg start and end from the POI table
        Dim oDataRowPOI As DataRow() = mdsPOI.Tables("POI").Select("Type = 'Leg Start'", "Name ASC")
        ' Rows are sorted by Name, so the end of a leg is taken to be the next 'Leg Start' row in
        ' name order.
        If oDataRowPOI.Length > 0 Then
            Dim oDataRowLeg As DataRow
            For iTmpCt As Integer = 0 To oDataRowPOI.Length - 1
                oDataRowLeg = oDataRowPOI(iTmpCt)
                ' sLegID must be in GUID format, or the New Guid call above throws a
                ' FormatException.
                If CType(oDataRowLeg("LegID"), Guid) = sLegGuid Then
                    ' All POI coordinates are stored scaled, divided by 100 and converted with
                    ' clsMath.DMT_DD before use, here and in every display method.
                    sStartLat = clsMath.DMT_DD(CDbl(oDataRowLeg("Latitude")) / 100)
                    sStartLong = clsMath.DMT_DD(CDbl(oDataRowLeg("Longitude")) / 100)

                    'Get end of leg
                    iTmpCt += 1
                    ' The last leg in name order has no next row, so an end point 20 nm away is
                    ' projected from its start instead.
                    If iTmpCt < oDataRowPOI.Length Then
                        oDataRowLeg = oDataRowPOI(iTmpCt)
                        sEndLat = clsMath.DMT_DD(CDbl(oDataRowLeg("Latitude")) / 100)
                        sEndLong = clsMath.DMT_DD(CDbl(oDataRowLeg("Longitude")) / 100)
                    Else
                        'Axis case
                        If sStartLong > 104.25 Then
                            ' Start longitudes above 104.25 project at bearing 45, all others at
                            ' bearing 315.
                            objNautical.Rhumb2(sStartLat, sStartLong, 45, 20, sEndLat, sEndLong, sErr)
                        Else
                            objNautical.Rhumb2(sStartLat, sStartLong, 315, 20, sEndLat, sEndLong, sErr)
                        End If
                    End If

                    boolCentered = True
                    Exit For
                End If
            Next
        End If

        ' When no row matched, boolCentered stays False and the map is centred on its current
        ' middle point instead.
        If boolCentered Then
            'Try to center map using above coordinates
            If sStartLat = sEndLat AndAlso sStartLong = sEndLong Then

                'No leg, just center map
                mapMain.CenterAt(New Point(sStartLong, sStartLat))

            Else
                'Leg, center on the leg with a distance from leg to screen of 1/3 of leg length

                'get leg length
                objNautical.Rhumb1(sStartLat, sStartLong, sEndLat, sEndLong, sLegBrg, sLegLength, sErr)

                'get midpoint
                objNautical.Rhumb2(sStartLat, sStartLong, sLegBrg, sLegLength / 2, sEndLat, sEndLong, sErr)

                'Center on midpoint
                mapMain.CenterAt(New Point(sEndLong, sEndLat))

                'Modify the scale for good visualization: 
                'ensure a min zoom scale of 20'
                If bIsForBitMapSnapshot Then
                    ' For snapshots, lengths within 0.01 of 5.93 or 5.56 nm are raised to 8, other
                    ' lengths under 6 are raised to 6, and longer legs are kept.
                    If Math.Abs(sLegLength - 5.93) < 0.01 Then
                        sLegLength = 8
                    ElseIf Math.Abs(sLegLength - 5.56) < 0.01 Then
                        sLegLength = 8
                    ElseIf sLegLength < 6.0 Then : sLegLength = 6
                    End If
                    ' Scale grows linearly with length: a 10 nm leg gives about 1/185,714 and the
                    ' raised 8 nm case about 1/148,571.
                    mapMain.MapScale = 18571.428571428572 * sLegLength
                Else
                    If sLegLength < 6.0 Then sLegLength = 6
                    If sLegLength > 30 Then sLegLength = 25
                    ' Scale is 20000 per nm of leg: 10 nm gives 1/200,000, and the bar then shows
                    ' 1000 - CInt(170000/1170) = 855.
                    mapMain.MapScale = 100000 / 5 * sLegLength
                    'change also the zoom indicator:
                    utbZoom.Value = GetZoomFromMapScale(mapMain.MapScale)
                End If

            End If
        Else
            'Leg not found in the list of POI's: just center on the ship
            mapMain.CenterAt(mapMain.ToMapPoint(mapMain.Width / 2, mapMain.Height / 2))
        End If

        oDataRowPOI = Nothing
        objNautical = Nothing

    End Sub

    Friend Sub RefreshPOIList()
        Dim bIsError As Boolean = False
        mdsPOI.Clear()
        ' Clearing first keeps rows from a previous voyage from mixing with rows for
        ' gsCurrentSelectVoyageID.
        mbIsPOI = mobjBL.ReadPOIs(mdsPOI, gsCurrentSelectVoyageID, bIsError)
        ' A read error closes this form and the parent form and then ends the whole application
        ' with End.
        If bIsError Then Me.Close() : mobjParentForm.Close() : End
    End Sub

    Friend Sub CenterMap(ByVal sLegID As String, ByVal bIsForceRefresh As Boolean)
        ' Static, so it remembers the last leg across calls; repeated calls for the same leg skip
        ' recentring unless bIsForceRefresh is True.
        Static sLastLegID As String = ""
        
        ' An empty leg ID does not reset sLastLegID, so selecting the previous leg again after an
        ' empty selection is still skipped without a forced refresh.
        If sLegID = "" Then
            'No leg currently selected: center map on ship
            mapMain.CenterAt(mapMain.ToMapPoint(mapMain.Width / 2, mapMain.Height / 2))
        ElseIf sLegID = sLastLegID And bIsForceRefresh = False Then
            'nothing changed: do nothing
            Exit Sub
        Else
            'center title on that given leg:
            sLastLegID = sLegID
            ' False selects the interactive scaling, which also updates the zoom bar.
            CenterMapForBitmap(sLegID, False)
        End If

    End Sub

    Private Sub AddLayers()
        AddChartLayers()
        AddShapeLayers()
        AddPointsLayers()
    End Sub

    Private Sub AddChartLayers()
        Try
            'add the MSC layer:
            mobjLayerCharts = mapMain.AddLayer(gsPath & "\Data\msc.ecw")
            ' The three chart rasters are read from gsPath & "\Data"; if any file fails to load,
            ' the message box is shown and the layers after it are not added.
            mobjLayerCharts.Opacity = 1.0 : mobjLayerCharts.CoordinateSystem = ActualMap.CoordSystem.WGS1984
            mobjLayerCharts.Visible = True

            mobjLayerChartW_Block = mapMain.AddLayer(gsPath & "\Data\bwc.ecw")
            mobjLayerChartW_Block.CoordinateSystem = ActualMap.CoordSystem.WGS1984
            mobjLayerChartW_Block.Opacity = 0.7
            ' Both block overlays start hidden at 70% opacity; only CheckIfHoverOnBlock makes one
            ' of them visible.
            mobjLayerChartW_Block.Visible = False

            mobjLayerChartE_Block = mapMain.AddLayer(gsPath & "\Data\bec.ecw")
            mobjLayerChartE_Block.CoordinateSystem = ActualMap.CoordSystem.WGS1984
            mobjLayerChartE_Block.Opacity = 0.7
            mobjLayerChartE_Block.Visible = False

        Catch ex As Exception

            MessageBox.Show("Cannot load charts due to:" & vbCrLf & ex.Message, "File error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    'public because called from Waypoint and Legs forms
    Friend Sub AddShapeLayers()
        'Add Legs, waypoints, tracks and chart corrections to shape layers 
        RemoveShapeLayers()
        ' Shapes are always cleared first, so a call with mbIsPOI False leaves the shape layer
        ' empty.
        If mbIsPOI Then
            DisplayLegsAndWaypointsTracks()
            DisplayChartCorrections()
        End If
    End Sub

    Private Sub RemoveShapeLayers()
        'No layers to remove for shape layers, only get rid of the shapes
        Dim oDynLayer As DynamicLayer
        ' MapShapes is cast to DynamicLayer so Clear removes every shape on it: leg lines,
        ' waypoint tracks and chart corrections.
        oDynLayer = CType(mapMain.MapShapes, DynamicLayer)

        'Layer with trackpoints is empty
        oDynLayer.Clear()
    End Sub

    Private Sub DisplayLegsAndWaypointsTracks()
        'Get needed variables
        Dim dLat1 As Double, dLong1 As Double, dLat2 As Double, dLong2 As Double, dBrg As Double

        Dim objNautical As New clsNavcalc
        Dim sErr As String = ""

        Dim iTmpCt As Integer = 0
        Dim oGraphicFont As New ActualMap.Font("Verdana", 18)
        Dim oGraphicFontSmall As New ActualMap.Font("Arial", 16)
        oGraphicFont.Bold = True : oGraphicFont.Color = System.Drawing.Color.Red

        oGraphicFont.OutlineColor = System.Drawing.Color.Black : oGraphicFont.Outline = True
        oGraphicFontSmall.Color = System.Drawing.Color.Navy
        oGraphicFontSmall.OutlineColor = System.Drawing.Color.FromArgb(255, 255, 128) : oGraphicFontSmall.Outline = True


        'Display the waypoint tracks:
        Dim oDataRowLeg As DataRow()
        ' Waypoint rows are joined in the order Select returns them, each row to the one before
        ' it.
        oDataRowLeg = mdsPOI.Tables("POI").Select("Type = 'Waypoint'")
        If oDataRowLeg.Length > 0 Then
            ' Sized to the number of waypoints though n waypoints give n - 1 lines, so the last
            ' slot stays unused.
            Dim oGraphicLine(oDataRowLeg.Length - 1) As Points
            Dim dDist As Double
            Dim oShape As MapShape

            For Each oDataRow As DataRow In oDataRowLeg
                dLat2 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                dLong2 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)

                ' dLat1 and dLong1 start at 0, so the first waypoint only sets the previous point;
                ' a later waypoint whose previous latitude or longitude is exactly 0 is also
                ' skipped.
                If dLat1 <> 0 AndAlso dLong1 <> 0 Then
                    oGraphicLine(iTmpCt) = New Points(ShapeType.[Line])
                    oGraphicLine(iTmpCt).Add(dLong1, dLat1)
                    oGraphicLine(iTmpCt).Add(dLong2, dLat2)
                    ' Each track is added to MapShapes, so double-click's first Identify finds it.
                    oShape = CType(mapMain.MapShapes, DynamicLayer).Add(oGraphicLine(iTmpCt))
                    oShape.Symbol.LineColor = System.Drawing.Color.Blue
                    oShape.Symbol.Size = 2
                    oShape.Font = oGraphicFontSmall

                    objNautical.Rhumb1(dLat1, dLong1, dLat2, dLong2, dBrg, dDist, sErr)
                    ' Labels read like "[045.0° - 3.2 nm]"; when Rhumb1 reports an error the line
                    ' is drawn with no label.
                    If sErr = "" Then oShape.Label = "[" & Format(dBrg, "000.0") & "° - " & Format(dDist, "##0.0") & " nm]"


                    iTmpCt += 1
                End If

                ' The current point becomes the start of the next track line.
                dLat1 = dLat2 : dLong1 = dLong2
            Next
        End If

        'Display the legs:
        iTmpCt = 0 : dLat1 = 0 : dLong1 = 0
        ' Each leg is drawn as a 12 nm red line centred on its start point, 6 nm out along
        ' Orientation and 6 nm along the reverse bearing.
        oDataRowLeg = mdsPOI.Tables("POI").Select("Type = 'Leg Start'")
        If oDataRowLeg.Length > 0 Then
            Dim oGraphicLine(oDataRowLeg.Length - 1) As Points
            Dim oShape As MapShape
            For Each oDataRow As DataRow In oDataRowLeg
                dLat1 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                dLong1 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)

                ' Rhumb2 overwrites dLat2 and dLong2, so the first end is added to the line before
                ' the second projection reuses them.
                objNautical.Rhumb2(dLat1, dLong1, CSng(oDataRow("Orientation")), 6, dLat2, dLong2, sErr)
                oGraphicLine(iTmpCt) = New Points(ShapeType.[Line])
                oGraphicLine(iTmpCt).Add(dLong2, dLat2)

                'Opposite point at 180 degree from dLat1, dLong1:
                objNautical.Rhumb2(dLat1, dLong1, clsMath.Mod360(CSng(oDataRow("Orientation")) + 180), 6, dLat2, dLong2, sErr)
                oGraphicLine(iTmpCt).Add(dLong2, dLat2)

                ' The leg name is the label, so double-clicking a leg line yields the leg name for
                ' the legs form.
                oShape = CType(mapMain.MapShapes, DynamicLayer).Add(oGraphicLine(iTmpCt))
                oShape.Symbol.LineColor = System.Drawing.Color.Red
                oShape.Symbol.Size = 3
                oShape.Font = oGraphicFont
                oShape.Label = CStr(oDataRow("Name"))
                iTmpCt += 1
            Next
        End If
        oDataRowLeg = Nothing

        objNautical = Nothing
    End Sub

    Private Sub DisplayChartCorrections()
        'draw the chart corrections:

        'Get needed variables
        Dim dLat1 As Double, dLong1 As Double, dLat2 As Double, dLong2 As Double
        Dim objNautical As New clsNavcalc
        Dim dPOIRange As Double = 0D
        Dim oDataRowCC As DataRow()
        Dim oGraphicLine As Points()
        Dim oShape As MapShape
        Dim sErr As String = ""

        Dim iTmpCt As Integer = 0
        ' Each 'Changed POI' becomes two parallel magenta lines, so the array is sized at twice
        ' the row count.
        oDataRowCC = mdsPOI.Tables("POI").Select("Type = 'Changed POI'")
        If oDataRowCC.Length > 0 Then
            ReDim oGraphicLine(2 * oDataRowCC.Length - 1)
            For Each oDataRow As DataRow In oDataRowCC
                'get the POI:
                dLat1 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                dLong1 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)
                dPOIRange = CDbl(oDataRow("Range"))
                ' The offset point is written back into dLat1 and dLong1, which is why the
                ' position is read again from the row before the second line.
                objNautical.Rhumb2(dLat1, dLong1, clsMath.Mod360(CSng(oDataRow("Orientation")) - 90.0), dPOIRange / 5, dLat1, dLong1, sErr)
                If sErr = "" Then
                    ' Each line runs Range along Orientation and Range along the reverse bearing
                    ' from the offset point.
                    objNautical.Rhumb2(dLat1, dLong1, CSng(oDataRow("Orientation")), dPOIRange, dLat2, dLong2, sErr)
                    oGraphicLine(iTmpCt) = New Points(ShapeType.[Line])
                    oGraphicLine(iTmpCt).Add(dLong2, dLat2)

                    objNautical.Rhumb2(dLat1, dLong1, clsMath.Mod360(CSng(oDataRow("Orientation")) + 180), dPOIRange, dLat2, dLong2, sErr)
                    oGraphicLine(iTmpCt).Add(dLong2, dLat2)

                    oShape = CType(mapMain.MapShapes, DynamicLayer).Add(oGraphicLine(iTmpCt))
                    oShape.Symbol.LineColor = System.Drawing.Color.Magenta
                    ' Ranges of 0.6 or more draw 3 wide, smaller ones 2.
                    Select Case dPOIRange
                        Case Is >= 0.6 : oShape.Symbol.Size = 3
                        Case Else : oShape.Symbol.Size = 2
                    End Select
                    iTmpCt += 1

                    'repeat the same for the second line (offset by a fifth of the range)
                    dLat1 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                    ' Reloaded because the first line's offset overwrote dLat1 and dLong1.
                    dLong1 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)

                    ' Offset to the other side, Orientation plus 90, mirroring the minus 90 used
                    ' for the first line.
                    objNautical.Rhumb2(dLat1, dLong1, clsMath.Mod360(CSng(oDataRow("Orientation")) + 90.0), dPOIRange / 5, dLat1, dLong1, sErr)
                    If sErr = "" Then
                        objNautical.Rhumb2(dLat1, dLong1, CSng(oDataRow("Orientation")), dPOIRange, dLat2, dLong2, sErr)
                        oGraphicLine(iTmpCt) = New Points(ShapeType.[Line])
                        oGraphicLine(iTmpCt).Add(dLong2, dLat2)

                        objNautical.Rhumb2(dLat1, dLong1, clsMath.Mod360(CSng(oDataRow("Orientation")) + 180), dPOIRange, dLat2, dLong2, sErr)
                        oGraphicLine(iTmpCt).Add(dLong2, dLat2)

                        oShape = CType(mapMain.MapShapes, DynamicLayer).Add(oGraphicLine(iTmpCt))
                        oShape.Symbol.LineColor = System.Drawing.Color.Magenta
                        Select Case dPOIRange
                            Case Is >= 0.6 : oShape.Symbol.Size = 3
                            Case Else : oShape.Symbol.Size = 2
                        End Select
                        iTmpCt += 1
                    End If
                End If
            Next
        End If
        oDataRowCC = Nothing

        objNautical = Nothing
    End Sub

    'We always have to call two functions in a row:
    Friend Sub AddPointsLayers()
        'Add nav aids, dangers and waypoints to point layers 
        RemovePointsLayers()
        ' Point layers are removed by name first, so repeated calls replace the three layers
        ' rather than stacking copies.
        If mbIsPOI Then DisplayVisualAids() : DisplayDangers() : DisplayWaypoints()
    End Sub

    Private Sub RemovePointsLayers()
        ' Each name must match the Name given in DisplayVisualAids, DisplayDangers and
        ' DisplayWaypoints; GetLayerIndex returns -1 when the layer is absent, and then nothing is
        ' removed.
        Dim iLayer As Integer = mapMain.GetLayerIndex("Nav Aid")
        If iLayer > -1 Then mapMain.RemoveLayer(iLayer)
        iLayer = mapMain.GetLayerIndex("Wreck/Danger")
        If iLayer > -1 Then mapMain.RemoveLayer(iLayer)
        iLayer = mapMain.GetLayerIndex("Waypoint")
        If iLayer > -1 Then mapMain.RemoveLayer(iLayer)
    End Sub

    Private Sub DisplayVisualAids()
        Dim dLat2 As Double, dLong2 As Double
        Dim oGraphicLayer As Layer
        Dim oDataRowVL As DataRow()
        Dim sLabel As String
        Dim sRacon As String = ""

        Dim objDynPoints As ActualMap.DynamicPoints
        objDynPoints = New ActualMap.DynamicPoints(ActualMap.LayerType.Default)

        'Display the nav aids:
        oDataRowVL = mdsPOI.Tables("POI").Select("Type = 'Nav Aid'")
        ' With no nav aid rows no layer is added, and RemovePointsLayers then finds no "Nav Aid"
        ' layer to remove.
        If oDataRowVL.Length > 0 Then
            For Each oDataRow As DataRow In oDataRowVL
                'get the POI:
                dLat2 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                dLong2 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)
                sLabel = oDataRow("Name").ToString.Trim()
                ' A racon value is appended in brackets unless it is null, blank or "none" in any
                ' letter case; "Buoy 3" with racon "K" becomes "Buoy 3 [K]".
                If Not IsDBNull(oDataRow("Racon")) Then
                    sRacon = oDataRow("Racon").ToString.Trim()
                    If sRacon <> "" AndAlso sRacon.ToLower <> "none" Then sLabel = sLabel & " [" & sRacon & "]"
                End If
                ' DynamicPoints takes longitude first, then latitude, then the label.
                objDynPoints.Add(dLong2, dLat2, sLabel)
            Next

            oGraphicLayer = mapMain.AddLayer(objDynPoints)
            ' This name is how RemovePointsLayers finds the layer again.
            oGraphicLayer.Name = "Nav Aid"
            oGraphicLayer.Symbol.Size = 16
            oGraphicLayer.Symbol.PointStyle = PointStyle.PentagonStar
            oGraphicLayer.Symbol.FillColor = System.Drawing.Color.Yellow
            oGraphicLayer.LabelFont.Color = System.Drawing.Color.DarkGreen
            oGraphicLayer.ShowLabels = True
            oGraphicLayer.LabelFont.Size = 16
            oGraphicLayer.LabelFont.Bold = True
            oGraphicLayer.LabelFont.Outline = True
            oGraphicLayer.Opacity = 0.5
        End If
        oDataRowVL = Nothing

    End Sub

    Private Sub DisplayDangers()    'I added labels
        Dim dLat2 As Double, dLong2 As Double
        Dim oGraphicLayer As Layer
        Dim objDynPoints As ActualMap.DynamicPoints
        Dim sLabel As String
        objDynPoints = New ActualMap.DynamicPoints(ActualMap.LayerType.Default)

        'Display the dangers:
        Dim oDataRowVL As DataRow()
        ' Each danger label gets the depth in brackets, such as "Wreck A [12 m]", which
        ' mapMain_MouseDoubleClick strips back to the name.
        oDataRowVL = mdsPOI.Tables("POI").Select("Type = 'Wreck/Danger'")
        If oDataRowVL.Length > 0 Then
            For Each oDataRow As DataRow In oDataRowVL
                'get the POI:
                dLat2 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                dLong2 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)
                sLabel = CStr(oDataRow("Name")) & " [" & CStr(oDataRow("depth")) & " m]"
                objDynPoints.Add(dLong2, dLat2, sLabel)
            Next

            oGraphicLayer = mapMain.AddLayer(objDynPoints)
            ' Must match the name RemovePointsLayers looks up.
            oGraphicLayer.Name = "Wreck/Danger"
            oGraphicLayer.Symbol.Size = 16
            oGraphicLayer.Symbol.PointStyle = PointStyle.Square
            oGraphicLayer.Symbol.FillColor = System.Drawing.Color.Red
            oGraphicLayer.LabelFont.Color = System.Drawing.Color.Red
            oGraphicLayer.ShowLabels = True
            oGraphicLayer.LabelFont.Size = 16
            oGraphicLayer.LabelFont.Bold = True
            oGraphicLayer.LabelFont.Outline = True
            oGraphicLayer.Opacity = 0.8
        End If
        oDataRowVL = Nothing
    End Sub

    Private Sub DisplayWaypoints()
        Dim dLat2 As Double, dLong2 As Double
        Dim oGraphicLayer As Layer
        Dim oDataRowVL As DataRow()
        Dim sLabel As String

        Dim objDynPoints As ActualMap.DynamicPoints
        objDynPoints = New ActualMap.DynamicPoints(ActualMap.LayerType.Default)

        'Display the waypoints:
        oDataRowVL = mdsPOI.Tables("POI").Select("Type = 'Waypoint'")
        ' These are the same rows DisplayLegsAndWaypointsTracks joins with lines, here drawn as
        ' blue diamonds.
        If oDataRowVL.Length > 0 Then
            For Each oDataRow As DataRow In oDataRowVL
                'get the POI:
                dLat2 = clsMath.DMT_DD(CDbl(oDataRow("Latitude")) / 100)
                dLong2 = clsMath.DMT_DD(CDbl(oDataRow("Longitude")) / 100)
                sLabel = CStr(oDataRow("Name"))
                ' Shortens labels on the map only, so "Waypoint 3" shows as "WP 3".
                sLabel = sLabel.Replace("Waypoint", "WP")
                objDynPoints.Add(dLong2, dLat2, sLabel)
            Next

            oGraphicLayer = mapMain.AddLayer(objDynPoints)
            ' Must match the name RemovePointsLayers looks up.
            oGraphicLayer.Name = "Waypoint"
            oGraphicLayer.Symbol.Size = 12
            oGraphicLayer.Symbol.PointStyle = ActualMap.PointStyle.Diamond
            oGraphicLayer.Symbol.FillColor = System.Drawing.Color.Blue
            oGraphicLayer.LabelFont.Color = System.Drawing.Color.Blue
            oGraphicLayer.ShowLabels = True
            oGraphicLayer.LabelFont.Size = 14
            oGraphicLayer.LabelFont.Bold = True

            oGraphicLayer.Opacity = 0.8
        End If
        oDataRowVL = Nothing
    End Sub

    'transform an integer representing the zoom level in the corresponding map scale:
    Private Function GetMapScaleFromZoom(ByVal iZoomLevel As Integer) As Double
        ' Zoom 1000 maps to this scale denominator and zoom 0 to iMSMin; in between the value is
        ' linear.
        Const iMSMax As Integer = 30000 'the maximum amount chosen
        Const iMSMin As Integer = 1200000
        Const iMSRange As Integer = iMSMin - iMSMax
        ' Floating division keeps fractions: zoom 500 gives 30000 + 0.5 × 1170000 = 615000.
        GetMapScaleFromZoom = iMSMax + (((1000 - iZoomLevel) / 1000) * iMSRange)
    End Function

    Private Function GetZoomFromMapScale(ByVal dMapScale As Double) As Integer
        ' Inverse of GetMapScaleFromZoom: 1170 is the scale range divided by 1000, and CInt
        ' rounds, so a scale of 350580 gives 1000 - 274 = 726.
        GetZoomFromMapScale = 1000 - CInt((dMapScale - 30000) / 1170)
    End Function

    Private Sub CheckIfHoverOnBlock(ByRef bIsBlockDisplay As Boolean)

        ' Reads the position MouseMove stored, so it has to be called after mdCurrentLat and
        ' mdCurrentLong are updated.
        Dim sCurrentLat As Double : sCurrentLat = mdCurrentLat
        Dim sCurrentLong As Double : sCurrentLong = mdCurrentLong

        'Display W block:
        If sCurrentLat < 2.483333 AndAlso sCurrentLong > 101.533333 Then
            ' The W area is an L-shape made of two lat/long boxes sharing the outer bounds checked
            ' above; inside it the E overlay is hidden and the W one shown.
            If (sCurrentLat > 2.433333 AndAlso sCurrentLong < 101.916667) OrElse (sCurrentLat > 1.95 AndAlso sCurrentLong < 101.583333) Then
                mobjLayerChartE_Block.Visible = False : mobjLayerChartW_Block.Visible = True
                mapMain.Refresh()
                bIsBlockDisplay = True
                Exit Sub
            End If
        End If

        'Display E block:
        If sCurrentLat < 1.766667 AndAlso sCurrentLong > 102.908333 Then
            ' Same L-shaped test for the E area; each branch exits at once, so at most one overlay
            ' is visible at a time.
            If (sCurrentLat > 1.6 AndAlso sCurrentLong < 103.333334) OrElse (sCurrentLat > 1.083333 AndAlso sCurrentLong < 102.966667) Then
                mobjLayerChartW_Block.Visible = False : mobjLayerChartE_Block.Visible = True
                mapMain.Refresh()
                bIsBlockDisplay = True
                Exit Sub
            End If
        End If

        'Default display:
        If bIsBlockDisplay Then
            ' Outside both areas, the overlays are hidden and the map refreshed only if one was
            ' shown, so ordinary moves cause no extra refresh.
            mobjLayerChartE_Block.Visible = False : mobjLayerChartW_Block.Visible = False
            mapMain.Refresh()
            bIsBlockDisplay = False
        End If

    End Sub

    Private Sub ChangeTip()
        ' Starts at 1 because Load already shows tip 0; static, so the timer and label clicks
        ' share one counter.
        Static iTipNumber As Integer = 1

        'display the tip in the label:
        lblChartUseTip.Text = msListOfTips(iTipNumber)

        ' GetUpperBound is 11 for the twelve tips, so after tip 11 the index returns to 0 and the
        ' tips repeat.
        If iTipNumber < msListOfTips.GetUpperBound(0) Then
            iTipNumber = iTipNumber + 1
        Else
            iTipNumber = 0
        End If

    End Sub

#End Region
End Class
