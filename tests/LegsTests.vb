Imports System.Reflection

''' <summary>
''' The legs screen as frmMain builds it, driven by its controls on a fresh copy of the
''' database. Editing needs a voyage of the user's own: a copy of the East-bound reference voyage made
''' by frmVoyage's copy function.
''' </summary>
<TestFixture>
Public Class LegsTests
    Inherits ProgramFixture

    ''' <summary>
    ''' Identifies the leg the screen selects first when it opens; the AddHeading2 test also reads
    ''' its notes.
    ''' </summary>
    Private Const EAST_LEG1 As String = "04d78f72-bf90-4dc4-9d4d-d649516c292d"
    ''' <summary>
    ''' Read only by the AddHeading2 test, to check that the change also reaches a leg of the other
    ''' reference voyage.
    ''' </summary>
    Private Const WEST_LEG3 As String = "69cfd92f-7bf7-4533-94e1-664321914c87"

    ''' <summary>
    ''' Read afresh on each use, so it always gives the form that the latest StartScreens call put
    ''' on frmMain.
    ''' </summary>
    Private ReadOnly Property Legs As frmLegs
        Get
            Return mobjMain.mobjFormLegs
        End Get
    End Property

    ' A copy of the East-bound reference voyage by frmVoyage's copy function
    Private Function CopyOfEastVoyage() As String
        ' The form is never shown. It is created only to run its non-public copy routine, which is
        ' reached through reflection.
        Dim oVoyage As New frmVoyage
        ' Invoke writes ByRef parameters back into this array. The empty string in slot 1 is
        ' therefore read afterwards as the new voyage's ID.
        Dim oArgs As Object() = {EAST_VOYAGE, ""}
        Assert.IsTrue(CBool(GetType(frmVoyage).GetMethod("CopyVoyage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oVoyage, oArgs)))
        ' Disposed straight away because it is never shown and only the copied ID is kept.
        oVoyage.Dispose()
        Return CStr(oArgs(1))
    End Function

    ''' <summary>
    ''' The voyage ID has to be set before StartScreens, so the screens load the editable copy
    ''' rather than a read-only reference voyage.
    ''' </summary>
    Private Sub StartOnACopy()
        gsCurrentSelectVoyageID = CopyOfEastVoyage()
        StartScreens()
    End Sub

    ''' <summary>
    ''' Rows are zero-based, so ActivateLeg(2) selects the third leg (EAST_LEG3). Setting ActiveRow
    ''' is what moves gsCurrentSelectedLegID and refills the tabs.
    ''' </summary>
    Private Sub ActivateLeg(ByVal iRow As Integer)
        Legs.ugdLegs.ActiveRow = Legs.ugdLegs.Rows(iRow)
    End Sub

    ''' <summary>
    ''' Searches by the text of the Name cell and stops at the first match, so with duplicate names
    ''' the first one is chosen.
    ''' </summary>
    Private Sub ActivatePOI(ByVal sName As String)
        For iRow As Integer = 0 To Legs.ugdPOI.Rows.Count - 1
            If Legs.ugdPOI.Rows(iRow).Cells("Name").Text = sName Then
                Legs.ugdPOI.ActiveRow = Legs.ugdPOI.Rows(iRow)
                Return
            End If
        Next
        ' Fails at once, so that later asserts never act on whatever row happened to be active.
        Assert.Fail("No POI " & sName)
    End Sub

    ' The POIs of a leg as the database holds them
    Private Function POIsOfLeg(ByVal sLegID As String) As DataTable
        ' Uses a new DataSet and clsLegs for each call, so the result shows what was saved rather
        ' than what the grid displays.
        Dim dsList As New DataSet
        Dim oLegs As New clsLegs
        oLegs.ListOfPOI(dsList, sLegID)
        Return dsList.Tables("POI")
    End Function

    ' Add on the POI tab: type, then name and position as typed, then confirm
    Private Sub AddPOI(ByVal sType As String, ByVal sName As String, ByVal sLatitude As String, ByVal sLongitude As String)
        ' Leaves the confirm click to the caller, so fields such as light, depth or orientation
        ' can be typed first.
        Legs.utabLegs.Tabs("poi").Selected = True
        Legs.cmdAddPOI.PerformClick()
        ' The type is set before the name because choosing it fills in a default name. Passing an
        ' empty sName keeps that generated name.
        Legs.cboPOIType.Text = sType
        If sName <> "" Then Legs.txtPOIName.Text = sName
        Legs.mtxtPOILatitude.Text = sLatitude
        Legs.mtxtPOILongitude.Text = sLongitude
    End Sub

    <Test>
    Public Sub LegsGrid_ShowsTheVoyage_ARowFillsTheTabs()
        StartScreens()
        ' The reference voyage has four legs, so Rows(2) is leg 3.
        Assert.AreEqual(4, Legs.ugdLegs.Rows.Count)
        Assert.AreEqual("Singapore Strait west entrance to Singapore", Legs.ugdLegs.Rows(2).Cells("Description").Text)
        Assert.AreEqual("East", Legs.txtDirection.Text)
        ' The first leg is shown at start
        Assert.AreEqual(EAST_LEG1, gsCurrentSelectedLegID)
        Assert.AreEqual("One Fathom Bank to Port Dickson", Legs.txtDescription.Text)

        ActivateLeg(2)
        Assert.AreEqual(EAST_LEG3, gsCurrentSelectedLegID)
        Assert.AreEqual("Leg 3 - Singapore Strait west entrance to Singapore", Legs.lblSelected.Text)
        Assert.AreEqual("3", Legs.txtNumber.Text)
        Assert.AreEqual("Visual bearings", Legs.txtCrossChecking.Text)
        Assert.AreEqual("Parallel index on Raffles Lighthouse, 1.2 nm to port.", Legs.txRTFParallelIndexing.Controls(0).Text.Trim())
        ' Leg 3 holds four POIs, and the first of them is a Changed POI at 01°13' N 103°45' E.
        Assert.AreEqual(4, Legs.ugdPOI.Rows.Count)
        ' The first POI fills the POI fields
        Assert.AreEqual("Changed POI", Legs.cboPOIType.Text)
        Assert.AreEqual("01°13'.0", Legs.mtxtPOILatitude.Text)
        Assert.AreEqual("103°45'.0", Legs.mtxtPOILongitude.Text)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub Confirm_SavesTheLegDetailsAndNotes_TheGridReloads()
        StartOnACopy()
        ActivateLeg(1)
        Dim sLegID As String = gsCurrentSelectedLegID
        Legs.txtDescription.Text = "Port Dickson to Tanjung Piai's lane"
        Legs.txtMaxSpeed.Text = "12 kn"
        ' Typed in the note's editor
        Legs.utabLegs.Tabs("Security").Selected = True
        Legs.txRTFSecurity.Controls(0).Text = "Security watch from Tanjung Piai."
        ' A whole note typed over: selected from its start to its end, then typed
        Legs.utabLegs.Tabs("Current").Selected = True
        Dim rtbCurrent As RichTextBox = CType(Legs.txRTFCurrent.Controls(0), RichTextBox)
        rtbCurrent.Select(0, rtbCurrent.TextLength)
        rtbCurrent.SelectedText = "Tidal stream; report to VTS"
        ' A yellow confirm button marks unsaved edits; after the click it is disabled.
        Assert.AreEqual(Color.Yellow, Legs.cmdAllConfirm.BackColor)
        Legs.cmdAllConfirm.PerformClick()

        Assert.IsFalse(Legs.cmdAllConfirm.Enabled)
        Assert.AreEqual(sLegID, gsCurrentSelectedLegID)
        Assert.AreEqual("Port Dickson to Tanjung Piai's lane", Legs.ugdLegs.Rows(1).Cells("Description").Text)
        Assert.IsTrue(Legs.ugdLegs.DisplayLayout.Bands(0).Columns("ID").Hidden)
        Assert.AreEqual("Security watch from Tanjung Piai.", Legs.ugdLegs.Rows(1).Cells("Security").Text)
        Assert.AreEqual("12 kn", Legs.txtMaxSpeed.Text)
        Assert.AreEqual("Security watch from Tanjung Piai.", Legs.txRTFSecurity.Controls(0).Text)
        Dim oLeg As New clsLegs
        oLeg.LegDetailsRead(sLegID)
        ' The note is stored as RTF, while the grid and the editor show its plain text.
        StringAssert.StartsWith("{\rtf", oLeg.Security)
        Assert.AreEqual("Tidal stream; report to VTS", Legs.txRTFCurrent.Controls(0).Text)
        Assert.AreEqual("Tidal stream; report to VTS", Legs.ugdLegs.Rows(1).Cells("TheCurrent").Text)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub AddPOI_EachTypeWithItsName()
        StartOnACopy()
        Dim sLegID As String = gsCurrentSelectedLegID
        ' Leg Start names take the leg's number plus a letter: the first added is 'a' and the next
        ' is 'b'.
        AddPOI("Leg Start", "", "02°50'.0", "100°50'.0")
        Assert.AreEqual("Leg 01aE", Legs.txtPOIName.Text)
        Legs.cmdConfirmPOI.PerformClick()
        AddPOI("Leg Start", "", "02°45'.0", "100°52'.0")
        Assert.AreEqual("Leg 01bE", Legs.txtPOIName.Text)
        Legs.cmdConfirmPOI.PerformClick()
        AddPOI("Waypoint", "", "02°30'.0", "101°05'.0")
        ' A new waypoint gets the next free number, which is 004 here.
        Assert.AreEqual("Waypoint 004E", Legs.txtPOIName.Text)
        Legs.cmdConfirmPOI.PerformClick()
        AddPOI("Nav Aid", "One Fathom Bank Light", "02°53'.2", "100°59'.6")
        Legs.txtPOILight.Text = "Fl W 5s"
        Legs.txtPOIRacon.Text = "O"
        Legs.txtPOIRange.Text = "18"
        Legs.cmdConfirmPOI.PerformClick()
        AddPOI("Wreck/Danger", "Wreck off Port Klang", "02°55'.5", "101°10'.0")
        Legs.txtPOIDepth.Text = "11.5"
        Legs.cmdConfirmPOI.PerformClick()
        AddPOI("Changed POI", "", "02°40'.0", "101°00'.0")
        Assert.AreEqual("Chart Correction - deletion", Legs.txtPOIName.Text)
        Assert.AreEqual("45", Legs.txtPOIOrientation.Text)
        Legs.cmdConfirmPOI.PerformClick()

        Assert.IsEmpty(mlstShown)
        ' The first leg already held two POIs; adding six gives eight, both in the grid and in the
        ' database.
        Assert.AreEqual(8, Legs.ugdPOI.Rows.Count)
        Dim dtPOIs As DataTable = POIsOfLeg(sLegID)
        Assert.AreEqual(8, dtPOIs.Rows.Count)
        Dim oRow As DataRow = dtPOIs.Select("Name = 'One Fathom Bank Light'")(0)
        ' Positions are stored as degrees and minutes run together. 02°53'.2 becomes 253.2 and
        ' 100°59'.6 becomes 10059.6. The range typed as "18" is saved as 18.0.
        Assert.AreEqual({"Nav Aid", 253.2, 10059.6, "O", "Fl W 5s", 18.0}, {oRow("Type"), oRow("Latitude"), oRow("Longitude"), oRow("Racon"), oRow("Light"), oRow("Range")})
        Assert.AreEqual(11.5, dtPOIs.Select("Name = 'Wreck off Port Klang'")(0)("Depth"))
        ' A wreck has no range, so the column stays DBNull rather than 0.
        Assert.IsTrue(IsDBNull(dtPOIs.Select("Name = 'Wreck off Port Klang'")(0)("Range")))
        Assert.AreEqual(45.0F, dtPOIs.Select("Type = 'Changed POI'")(0)("Orientation"))
        Assert.AreEqual(2, dtPOIs.Select("Name IN ('Leg 01aE', 'Leg 01bE')").Length)
        ' 02°30'.0 is stored as 230.0.
        Assert.AreEqual(230.0, dtPOIs.Select("Name = 'Waypoint 004E'")(0)("Latitude"))
    End Sub

    <Test>
    Public Sub UpdatePOI_SavesTheEdit_ThePositionShownStaysUnchanged()
        StartOnACopy()
        ActivateLeg(2)
        Dim sLegID As String = gsCurrentSelectedLegID
        Dim dtBefore As DataTable = POIsOfLeg(sLegID)
        Legs.utabLegs.Tabs("poi").Selected = True
        ActivatePOI("Leg 03E")
        Legs.txtPOIOrientation.Text = "90"
        Legs.cmdConfirmPOI.PerformClick()
        ActivatePOI("Waypoint 003E")
        ' Changing the number spinner renames the POI, so Waypoint 003E becomes Waypoint 007E.
        Legs.udName.Value = 7
        Legs.cmdConfirmPOI.PerformClick()
        ActivatePOI("Raffles Lighthouse")
        Legs.txtPOILight.Text = "Fl W 10s"
        Legs.cmdConfirmPOI.PerformClick()
        ActivatePOI("Chart Correction - deletion")
        Legs.txtPOIName.Text = "Chart Correction - wreck deleted"
        Legs.cmdConfirmPOI.PerformClick()

        Dim dtAfter As DataTable = POIsOfLeg(sLegID)
        Assert.AreEqual(90.0F, dtAfter.Select("Name = 'Leg 03E'")(0)("Orientation"))
        Assert.AreEqual("Fl W 10s", dtAfter.Select("Name = 'Raffles Lighthouse'")(0)("Light"))
        Assert.AreEqual(2, dtAfter.Select("Name IN ('Waypoint 007E', 'Chart Correction - wreck deleted')").Length)
        ' Every POI was saved again from its displayed text. The loop checks that this round trip
        ' left each stored latitude and longitude exactly as it was.
        For Each oRow As DataRow In dtBefore.Rows
            Dim oAfter As DataRow = dtAfter.Select("ID = " & Quote(oRow("ID").ToString()))(0)
            Assert.AreEqual({oRow("Latitude"), oRow("Longitude")}, {oAfter("Latitude"), oAfter("Longitude")}, oRow("Name").ToString())
        Next

        ' A new position as typed
        ActivatePOI("Raffles Lighthouse")
        ' Hundredths of a minute are kept: 01°09'.75 is stored as 109.75. The untouched longitude
        ' stays 10344.4.
        Legs.mtxtPOILatitude.Text = "01°09'.75"
        Legs.cmdConfirmPOI.PerformClick()
        Dim oMoved As DataRow = POIsOfLeg(sLegID).Select("Name = 'Raffles Lighthouse'")(0)
        Assert.AreEqual({109.75, 10344.4}, {oMoved("Latitude"), oMoved("Longitude")})
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub DeletePOI_RemovesIt_ButNotTheLegsOwnStart()
        StartOnACopy()
        Dim sLegID As String = gsCurrentSelectedLegID
        Legs.utabLegs.Tabs("poi").Selected = True
        ActivatePOI("Leg 01E")
        Legs.cmdDeletePOI.PerformClick()
        ' The refusal is shown once as a message box, and the leg's own start is kept.
        Assert.AreEqual(1, mlstShown.Count)
        StringAssert.StartsWith("Sorry, you cannot delete the POI marking the start of the leg.", mlstShown(0))
        ' Confirming after the refused delete must not remove it; the leg still has its two POIs.
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual(2, POIsOfLeg(sLegID).Rows.Count)

        AddPOI("Leg Start", "", "02°50'.0", "100°50'.0")
        Legs.cmdConfirmPOI.PerformClick()
        ' Deleting both a added leg start and a waypoint leaves only the leg's own start. No
        ' further message is shown, so the count stays at one.
        For Each sName As String In {"Leg 01aE", "Waypoint 001E"}
            ActivatePOI(sName)
            Legs.cmdDeletePOI.PerformClick()
            Legs.cmdConfirmPOI.PerformClick()
        Next
        Assert.AreEqual(1, Legs.ugdPOI.Rows.Count)
        Dim dtPOIs As DataTable = POIsOfLeg(sLegID)
        Assert.AreEqual(1, dtPOIs.Rows.Count)
        Assert.AreEqual("Leg 01E", dtPOIs.Rows(0)("Name"))
        Assert.AreEqual(1, mlstShown.Count)
    End Sub

    <Test>
    Public Sub AddHeading2_GoesIntoTheNotesOfEveryLeg()
        StartScreens()
        ' The maker's own button, hidden on the screen the user sees
        Legs.cmdAddHeading2.Visible = True
        ' The button is made visible first, so that PerformClick acts on it.
        Legs.cmdAddHeading2.PerformClick()
        Assert.IsEmpty(mlstShown)
        Dim oLeg As New clsLegs
        Dim iNotes As Integer = 0
        ' Eight non-empty notes across three legs of both voyages must each hold the Heading 2
        ' style entry.
        For Each sLegID As String In {EAST_LEG1, EAST_LEG3, WEST_LEG3}
            oLeg.LegDetailsRead(sLegID)
            For Each sNote As String In {oLeg.ParallelIndexing, oLeg.Positioning, oLeg.Traffic, oLeg.Reporting, oLeg.Current, oLeg.Security, oLeg.Contingencies, oLeg.Other}
                If sNote <> "" Then
                    StringAssert.Contains("{\s17\itap0\widctlpar\sb283\sa283\f0\fs24\b\ul\sbasedon0 Heading 2;}", sNote)
                    iNotes += 1
                End If
            Next
        Next
        Assert.AreEqual(8, iNotes)
        ' The notes read as before
        ActivateLeg(2)
        ' The style entry must not change the plain text that the editor shows.
        Assert.AreEqual("Parallel index on Raffles Lighthouse, 1.2 nm to port.", Legs.txRTFParallelIndexing.Controls(0).Text.Trim())
    End Sub

    <Test>
    Public Sub POIPickedOnTheChart_FiltersTheGridToItsLeg_ShowAllClears()
        StartScreens()
        gsCurrentSelectedMapObjectName = "Raffles Lighthouse"
        ' With a map object name set, the grid is filtered to the one leg holding that POI, and
        ' the POI tab is opened.
        mobjMain.ShowLegsForm()
        Assert.AreEqual(1, Legs.ugdLegs.Rows.FilteredInRowCount)
        Assert.AreEqual(EAST_LEG3, gsCurrentSelectedLegID)
        Assert.AreEqual("poi", Legs.utabLegs.SelectedTab.Key)
        Assert.AreEqual("Leg 3 - Singapore Strait west entrance to Singapore", Legs.lblSelected.Text)
        ' The tab shows the leg's first POI
        Assert.AreEqual(4, Legs.ugdPOI.Rows.Count)
        Assert.AreEqual("Chart Correction - deletion", Legs.txtPOIName.Text)
        Assert.IsTrue(Legs.cmdShowAll.Visible)

        ' Show all removes the filter and hides itself again.
        Legs.cmdShowAll.PerformClick()
        Assert.AreEqual(4, Legs.ugdLegs.Rows.FilteredInRowCount)
        Assert.IsFalse(Legs.cmdShowAll.Visible)

        ' A name of the other voyage is not found in this one
        gsCurrentSelectedMapObjectName = "Horsburgh Lighthouse"
        ' Horsburgh Lighthouse belongs to the West voyage. Here the lookup fails, one message is
        ' shown, and the grid stays unfiltered.
        mobjMain.ShowLegsForm()
        Assert.AreEqual({"Unable to identify the POI. Please make sure that each name is UNIQUE"}, mlstShown)
        Assert.AreEqual(4, Legs.ugdLegs.Rows.FilteredInRowCount)
    End Sub

    <Test>
    Public Sub ReferenceVoyages_AreReadOnly()
        StartScreens()
        ' These are the controls that must be hidden together on a reference voyage and shown
        ' together on the user's own.
        Dim oEditControls As Control() = {Legs.cmdAllConfirm, Legs.cmdAddPOI, Legs.cmdDeletePOI, Legs.cmdConfirmPOI}
        Legs.utabLegs.Tabs("poi").Selected = True
        Assert.IsTrue(oEditControls.All(Function(oControl) Not oControl.Visible))
        Assert.IsTrue(Legs.lblCannotEdit.Visible)

        ' A voyage of the user's own may be edited, the other reference voyage may not
        gsCurrentSelectVoyageID = CopyOfEastVoyage()
        ' SetupFormForVoyage has to be called again after the voyage ID changes; it re-reads the
        ' voyage, including its direction.
        Legs.SetupFormForVoyage()
        Assert.IsTrue(oEditControls.All(Function(oControl) oControl.Visible))
        Assert.IsFalse(Legs.lblCannotEdit.Visible)
        gsCurrentSelectVoyageID = WEST_VOYAGE
        Legs.SetupFormForVoyage()
        Assert.AreEqual("West", Legs.txtDirection.Text)
        Assert.IsTrue(oEditControls.All(Function(oControl) Not oControl.Visible))
        Assert.IsTrue(Legs.lblCannotEdit.Visible)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub Validation_TypeAndName_UniqueWaypointAndLegStartNames()
        StartOnACopy()
        ' With every field empty, one confirm click sets all four errors at once.
        AddPOI("", "", "", "")
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("Select the type of POI to display", Legs.errLeg.GetError(Legs.cboPOIType))
        Assert.AreEqual("Enter a name for the POI", Legs.errLeg.GetError(Legs.txtPOIName))
        Assert.AreEqual("Enter a latitude for the POI", Legs.errLeg.GetError(Legs.mtxtPOILatitude))
        Assert.AreEqual("Enter a longitude for the POI", Legs.errLeg.GetError(Legs.mtxtPOILongitude))

        Legs.cboPOIType.Text = "Waypoint"
        ' Number 3 collides with Waypoint 003E, which the copy already holds in leg 3.
        Legs.udName.Value = 3
        Legs.mtxtPOILatitude.Text = "02°30'.0"
        Legs.mtxtPOILongitude.Text = "101°05'.0"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("There is another waypoint with the same name. Each waypoint name must be unique.", Legs.errLeg.GetError(Legs.txtPOIName))
        ' The type error clears once a type is chosen, because each confirm click re-checks every
        ' field.
        Assert.AreEqual("", Legs.errLeg.GetError(Legs.cboPOIType))

        ' Leg 01aE, then a second leg start put back on its letter
        Legs.cboPOIType.Text = "Leg Start"
        Legs.cmdConfirmPOI.PerformClick()
        AddPOI("Leg Start", "", "02°45'.0", "100°52'.0")
        ' Setting the letter spinner back to 1 turns the second start into 'a' again, which
        ' collides with the first.
        Legs.udNameAZ.Value = 1
        Assert.AreEqual("Leg 01aE", Legs.txtPOIName.Text)
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("There is another leg start marker with the same name. Each leg start name must be unique.", Legs.errLeg.GetError(Legs.txtPOIName))
        Assert.AreEqual(3, POIsOfLeg(gsCurrentSelectedLegID).Rows.Count)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub Validation_Position_MinutesDegreesAndCharts()
        StartOnACopy()
        ' 65' and 75' are refused because the minutes exceed 59.
        AddPOI("Wreck/Danger", "Wreck", "01°65'.0", "103°75'.0")
        Legs.txtPOIDepth.Text = "12"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("Check minutes of latitude", Legs.errLeg.GetError(Legs.mtxtPOILatitude))
        Assert.AreEqual("Check minutes of longitude", Legs.errLeg.GetError(Legs.mtxtPOILongitude))
        ' 95° of latitude and 185° of longitude are out of range.
        Legs.mtxtPOILatitude.Text = "95°00'.0"
        Legs.mtxtPOILongitude.Text = "185°00'.0"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("Check degrees of latitude", Legs.errLeg.GetError(Legs.mtxtPOILatitude))
        Assert.AreEqual("Check degrees of longitude", Legs.errLeg.GetError(Legs.mtxtPOILongitude))
        ' North of the charts; then within the charts' latitudes but east of them
        Legs.mtxtPOILatitude.Text = "07°00'.0"
        Legs.mtxtPOILongitude.Text = "100°00'.0"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("Latitude is outside the charts area (or longitude is incorrect)", Legs.errLeg.GetError(Legs.mtxtPOILatitude))
        Assert.AreEqual("Longitude is outside the charts area (or latitude is incorrect)", Legs.errLeg.GetError(Legs.mtxtPOILongitude))
        ' 105°10' E lies east of the charts' eastern edge at 105° E. Only the latitude's error
        ' text is asserted here, and nothing is saved.
        Legs.mtxtPOILatitude.Text = "01°10'.0"
        Legs.mtxtPOILongitude.Text = "105°10'.0"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("Latitude is outside the charts area (or longitude is incorrect)", Legs.errLeg.GetError(Legs.mtxtPOILatitude))
        Assert.AreEqual(2, POIsOfLeg(gsCurrentSelectedLegID).Rows.Count)

        ' The eastern chart
        Legs.mtxtPOILongitude.Text = "104°30'.0"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("", Legs.errLeg.GetError(Legs.mtxtPOILatitude))
        Assert.AreEqual(3, POIsOfLeg(gsCurrentSelectedLegID).Rows.Count)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub Validation_DepthLightRaconRangeAndOrientation()
        StartOnACopy()
        AddPOI("Wreck/Danger", "Wreck", "02°40'.0", "101°00'.0")
        ' A depth that is not a number is refused.
        Legs.txtPOIDepth.Text = "deep"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("Enter a valid depth", Legs.errLeg.GetError(Legs.txtPOIDepth))

        ' An empty light, racon or range is filled in and refused once
        Legs.cboPOIType.Text = "Nav Aid"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual("", Legs.errLeg.GetError(Legs.txtPOIDepth))
        Assert.AreEqual("Enter the Nav Aid light characteristics or 'None'", Legs.errLeg.GetError(Legs.txtPOILight))
        Assert.AreEqual("Enter the Nav Aid Racon or 'None'", Legs.errLeg.GetError(Legs.txtPOIRacon))
        Assert.AreEqual("Enter the Nav Aid light range or '0' if unknown", Legs.errLeg.GetError(Legs.txtPOIRange))
        Assert.AreEqual({"None", "None", "0"}, {Legs.txtPOILight.Text, Legs.txtPOIRacon.Text, Legs.txtPOIRange.Text})
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual(3, POIsOfLeg(gsCurrentSelectedLegID).Rows.Count)

        AddPOI("Changed POI", "", "02°40'.0", "101°00'.0")
        ' 361, -1 and non-numeric text are each refused.
        For Each sOrientation As String In {"361", "-1", "north"}
            Legs.txtPOIOrientation.Text = sOrientation
            Legs.cmdConfirmPOI.PerformClick()
            Assert.AreEqual("Enter the orientation between 0 and 360", Legs.errLeg.GetError(Legs.txtPOIOrientation), sOrientation)
        Next
        ' 360 is accepted, so the range includes both ends. The saved POI makes four.
        Legs.txtPOIOrientation.Text = "360"
        Legs.cmdConfirmPOI.PerformClick()
        Assert.AreEqual(4, POIsOfLeg(gsCurrentSelectedLegID).Rows.Count)
        Assert.IsEmpty(mlstShown)
    End Sub

End Class
