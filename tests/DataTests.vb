Imports System.IO

''' <summary>
''' Rules of clsLegs and clsChart that the screens' tests do not reach: a comma-decimal culture, the first
''' waypoint number, the missing database file. Each test works on a fresh copy of the database the build
''' made from the seed; the message boxes the code shows are answered and their text kept.
''' </summary>
<TestFixture>
Public Class DataTests
    Inherits ProgramFixture

    Private Function POIRow(ByVal dsList As DataSet, ByVal sName As String) As DataRow
        Return dsList.Tables("POI").Select("Name = " & Quote(sName))(0)
    End Function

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
    Public Sub NextWaypoint_OfAVoyageWithoutWaypoints_IsOne()
        Assert.AreEqual(1, New clsLegs().GetNextWaypoint(Guid.NewGuid().ToString()))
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
