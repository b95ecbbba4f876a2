Imports System.IO

''' <summary>
''' The passage-plan database through clsLegs (J12-J14) and clsChart (J17), each test on a fresh copy of
''' the database the build made from the seed. The message boxes the code shows are answered and their
''' text kept, so a failing statement shows up as a message.
''' </summary>
<TestFixture>
Public Class DataTests
    Inherits ProgramFixture

    Private Const EAST_LEG1 As String = "04d78f72-bf90-4dc4-9d4d-d649516c292d"
    Private Const EAST_LEG3 As String = "b0f13da8-8db1-441b-a3ee-dc246c8befb1"

    Private Function POIRow(ByVal dsList As DataSet, ByVal sName As String) As DataRow
        Return dsList.Tables("POI").Select("Name = " & Quote(sName))(0)
    End Function

    <Test>
    Public Sub LegDetails_ReadAndUpdate()
        Dim oLegs As New clsLegs
        Assert.IsTrue(oLegs.LegDetailsRead(EAST_LEG1))
        Assert.AreEqual(1, oLegs.LegNumber)
        Assert.AreEqual("One Fathom Bank to Port Dickson", oLegs.LegDescription)
        StringAssert.StartsWith("{\rtf1", oLegs.ParallelIndexing)
        Assert.AreEqual("", oLegs.Security)

        oLegs.LegDescription = "Port Dickson's approach"
        oLegs.Security = "{\rtf1 Security watch\par}"
        Assert.IsTrue(oLegs.LegDetailsUpdate(EAST_LEG1))
        Dim oRead As New clsLegs
        Assert.IsTrue(oRead.LegDetailsRead(EAST_LEG1))
        Assert.AreEqual("Port Dickson's approach", oRead.LegDescription)
        Assert.AreEqual("{\rtf1 Security watch\par}", oRead.Security)
        Assert.AreEqual(oLegs.Traffic, oRead.Traffic)

        Assert.IsFalse(oRead.LegDetailsRead(Guid.NewGuid().ToString()))
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub POIs_ListAddUpdateAndDelete_EmptyDepthOrRangeIsNull()
        Dim oLegs As New clsLegs
        Dim dsList As New DataSet
        Assert.IsTrue(oLegs.ListOfPOI(dsList, EAST_LEG3))
        ' By type, then name
        With dsList.Tables("POI")
            Assert.AreEqual(4, .Rows.Count)
            Assert.AreEqual("Changed POI", .Rows(0)("Type"))
            Assert.AreEqual("Waypoint", .Rows(3)("Type"))
        End With

        Assert.IsTrue(oLegs.AddPOI("Wreck/Danger", "Wreck off Raffles", 109.75, 10343.5, "7.5", "", "", "", 0, EAST_LEG3))
        dsList = New DataSet
        oLegs.ListOfPOI(dsList, EAST_LEG3)
        Dim oRow As DataRow = POIRow(dsList, "Wreck off Raffles")
        Assert.AreEqual(5, dsList.Tables("POI").Rows.Count)
        Assert.AreEqual(109.75, oRow("Latitude"))
        Assert.AreEqual(7.5, oRow("Depth"))
        Assert.IsTrue(IsDBNull(oRow("Range")))
        Dim sID As String = oRow("ID").ToString()

        Assert.IsTrue(oLegs.UpdatePOI("Wreck/Danger", "Wreck moved", 109.8, 10343.5, "", "", "", "1.5", 90, sID))
        dsList = New DataSet
        oLegs.ListOfPOI(dsList, EAST_LEG3)
        oRow = POIRow(dsList, "Wreck moved")
        Assert.AreEqual(sID, oRow("ID").ToString())
        Assert.IsTrue(IsDBNull(oRow("Depth")))
        Assert.AreEqual(1.5, oRow("Range"))
        Assert.AreEqual(90, oRow("Orientation"))

        Assert.IsTrue(oLegs.DeletePOI(sID))
        dsList = New DataSet
        oLegs.ListOfPOI(dsList, EAST_LEG3)
        Assert.AreEqual(4, dsList.Tables("POI").Rows.Count)
        Assert.IsEmpty(dsList.Tables("POI").Select("Name = 'Wreck moved'"))
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test, SetCulture("de-DE")>
    Public Sub POIs_InACommaDecimalCulture()
        Dim oLegs As New clsLegs
        Dim dsList As New DataSet
        ' Depth and range are typed with the user's separator; position and orientation reach the SQL with a point
        Assert.IsTrue(oLegs.AddPOI("Changed POI", "Chart Correction - light", 109.75, 10343.5, "", "", "", "0,6", 22.5F, EAST_LEG3))
        oLegs.ListOfPOI(dsList, EAST_LEG3)
        Dim oRow As DataRow = POIRow(dsList, "Chart Correction - light")
        Assert.AreEqual(109.75, oRow("Latitude"))
        Assert.AreEqual(0.6, oRow("Range"))
        Assert.AreEqual(22.5, oRow("Orientation"))

        Assert.IsTrue(oLegs.UpdatePOI("Changed POI", "Chart Correction - light", 109.75, 10343.5, "", "", "", "0,8", 67.5F, oRow("ID").ToString()))
        dsList = New DataSet
        oLegs.ListOfPOI(dsList, EAST_LEG3)
        oRow = POIRow(dsList, "Chart Correction - light")
        Assert.AreEqual(0.8, oRow("Range"))
        Assert.AreEqual(67.5, oRow("Orientation"))
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub CheckDuplicatePOIName_AcrossTheVoyageButNotItself()
        Dim oLegs As New clsLegs
        Dim dsList As New DataSet
        ' Waypoint 001E lies on leg 1; the name is taken on every leg of the East-bound voyage only
        Assert.IsTrue(oLegs.CheckDuplicatePOIName("Waypoint 001E", "", EAST_VOYAGE))
        Assert.IsFalse(oLegs.CheckDuplicatePOIName("Waypoint 001E", "", WEST_VOYAGE))
        Assert.IsFalse(oLegs.CheckDuplicatePOIName("Waypoint 004E", "", EAST_VOYAGE))
        oLegs.ListOfPOI(dsList, EAST_LEG1)
        Assert.IsFalse(oLegs.CheckDuplicatePOIName("Waypoint 001E", POIRow(dsList, "Waypoint 001E")("ID").ToString(), EAST_VOYAGE))
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub NextWaypointNumberAndNextLegStartLetter()
        Dim oLegs As New clsLegs
        Assert.AreEqual(4, oLegs.GetNextWaypoint(EAST_VOYAGE))
        Assert.AreEqual(3, oLegs.GetNextWaypoint(WEST_VOYAGE))
        Assert.AreEqual(1, oLegs.GetNextWaypoint(Guid.NewGuid().ToString()))
        oLegs.AddPOI("Waypoint", "Waypoint 012E", 109.9, 10345.0, "", "", "", "", 0, EAST_LEG3)
        Assert.AreEqual(13, oLegs.GetNextWaypoint(EAST_VOYAGE))

        ' The leg's own start only, then the letter after the highest one
        Assert.AreEqual("a", oLegs.GetNextLeg(EAST_VOYAGE, 1))
        oLegs.AddPOI("Leg Start", "Leg 01aE", 250.0, 10100.0, "", "", "", "", 45, EAST_LEG1)
        Assert.AreEqual("b", oLegs.GetNextLeg(EAST_VOYAGE, 1))
        oLegs.AddPOI("Leg Start", "Leg 01bE", 245.0, 10105.0, "", "", "", "", 45, EAST_LEG1)
        Assert.AreEqual("c", oLegs.GetNextLeg(EAST_VOYAGE, 1))
        Assert.AreEqual("a", oLegs.GetNextLeg(WEST_VOYAGE, 1))
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub ReadPOIs_OfAVoyageWithAndWithoutPOIs()
        Dim oChart As New clsChart
        Dim dsList As New DataSet
        Dim bFatal As Boolean = False
        Assert.IsTrue(oChart.ReadPOIs(dsList, EAST_VOYAGE, bFatal))
        With dsList.Tables("POI")
            Assert.AreEqual(10, .Rows.Count)
            For Each sType As String In {"Leg Start", "Nav Aid", "Wreck/Danger", "Waypoint", "Changed POI"}
                Assert.IsNotEmpty(.Select("Type = " & Quote(sType)), sType)
            Next
            Assert.IsEmpty(.Select("VoyageID <> " & Quote(EAST_VOYAGE)))
            Assert.AreEqual(New Guid(EAST_LEG1), .Select("Name = 'Leg 01E'")(0)("LegID"))
        End With

        dsList = New DataSet
        Assert.IsFalse(oChart.ReadPOIs(dsList, Guid.NewGuid().ToString(), bFatal))
        Assert.AreEqual(0, dsList.Tables("POI").Rows.Count)
        Assert.IsFalse(bFatal)
        Assert.IsEmpty(mlstShown)
    End Sub

    <Test>
    Public Sub ReadPOIs_DatabaseFileMissing_IsFatal()
        Dim oChart As New clsChart
        Dim bFatal As Boolean = False
        File.Delete(Path.Combine(msDir, "Data", "PassPlanMS#1.sdf"))
        Assert.IsFalse(oChart.ReadPOIs(New DataSet, EAST_VOYAGE, bFatal))
        Assert.IsTrue(bFatal)
        Assert.AreEqual(1, mlstShown.Count)
        StringAssert.StartsWith("The program cannot find the database file at " & gsDBPath, mlstShown(0))
    End Sub

End Class
