''' <summary>
''' Rhumb-line and great-circle sailing through clsNavcalc. Positions in decimal degrees,
''' distances in nautical miles on WGS84 (a = 6378137 m / 1852 = 3443.9185 nm, f = 1/298.257223563)
''' unless a call passes its own ellipsoid. References were computed apart from the library: the
''' rhumb line from the isometric latitude psi = ln tan(45 + lat/2) + e/2 ln((1 - e sin lat)/(1 + e sin lat)),
''' course = atan2(dLong, dPsi), distance = meridian arc difference / cos(course); geodesics by
''' Vincenty's inverse formula.
''' </summary>
<TestFixture>
Public Class NavcalcTests

    Private mobjNav As clsNavcalc

    <SetUp>
    Public Sub SetUp()
        mobjNav = New clsNavcalc
    End Sub

#Region "Rhumb line"
    ''' <summary>
    ''' 01°12' N 103°48' E to 02°54' N 101°12' E: dPsi = 0.0296866, dLong = -0.0453786 rad,
    ''' course 303.020435; meridian arc 1.2 to 2.9 = 101.50044 nm, / cos(course) = 186.260496 nm.
    ''' </summary>
    <Test>
    Public Sub Rhumb1_GivesCourseAndDistanceOfTheEllipsoidalRhumbLine()
        Dim dCrs, dDist As Double, sErr As String = ""
        Assert.IsTrue(mobjNav.Rhumb1(1.2, 103.8, 2.9, 101.2, dCrs, dDist, sErr), sErr)
        Assert.AreEqual(303.020435, dCrs, 0.00001)
        Assert.AreEqual(186.260496, dDist, 0.00001)
        Assert.AreEqual("", sErr)
    End Sub

    ''' <summary>
    ''' One degree along the equator is a * PI / 180 = 60.107716 nm; one degree of meridian from the
    ''' equator is the integral of a(1 - e²)/(1 - e² sin² lat)^1.5 = 59.705393 nm.
    ''' </summary>
    <Test>
    Public Sub Rhumb1_AlongTheEquatorAndAMeridian()
        Dim dCrs, dDist As Double, sErr As String = ""
        Assert.IsTrue(mobjNav.Rhumb1(0, 0, 0, 1, dCrs, dDist, sErr))
        Assert.AreEqual(90.0, dCrs, 0.000001)
        Assert.AreEqual(60.107716, dDist, 0.000001)
        Assert.IsTrue(mobjNav.Rhumb1(0, 0, 0, -1, dCrs, dDist, sErr))
        Assert.AreEqual(270.0, dCrs, 0.000001)
        Assert.IsTrue(mobjNav.Rhumb1(1, 10, 0, 10, dCrs, dDist, sErr))
        Assert.AreEqual(180.0, dCrs, 0.000001)
        Assert.AreEqual(59.705393, dDist, 0.000001)
    End Sub

    ''' <summary>
    ''' 00° 179°30' E to 01° N 179°30' W crosses the 180th meridian eastward by one degree:
    ''' course 45.190949, 84.718989 nm.
    ''' </summary>
    <Test>
    Public Sub Rhumb1_AcrossThe180thMeridian()
        Dim dCrs, dDist As Double, sErr As String = ""
        Assert.IsTrue(mobjNav.Rhumb1(0, 179.5, 1, -179.5, dCrs, dDist, sErr))
        Assert.AreEqual(45.190949, dCrs, 0.00001)
        Assert.AreEqual(84.718989, dDist, 0.00001)
    End Sub

    ''' <summary>
    ''' A flattening coefficient above 1000 is Mercator sailing at 60 nm a degree, with meridional
    ''' parts of Clarke's 1880 spheroid (f = 1/293.465): MP(2.9) - MP(1.2) = 101.37558', dLong =
    ''' 156' W, course = 360 - atan(156 / 101.37558) = 303.017562, distance = 102' / cos = 187.191657.
    ''' Rhumb4 solves the same sailing back for the latitude.
    ''' </summary>
    <Test>
    Public Sub Rhumb1AndRhumb4_MercatorSailing()
        Dim dCrs, dDist, dLat As Double, sErr As String = ""
        Assert.IsTrue(mobjNav.Rhumb1(1.2, 103.8, 2.9, 101.2, dCrs, dDist, sErr, 1.0E+100, 3437.7467707849396))
        Assert.AreEqual(303.017562, dCrs, 0.000001)
        Assert.AreEqual(187.191657, dDist, 0.000001)
        dDist = 0
        Assert.IsTrue(mobjNav.Rhumb4(1.2, 103.8, 303.017562, 101.2, dLat, dDist, sErr, 1.0E+100, 3437.7467707849396))
        Assert.AreEqual(2.9, dLat, 0.000001)
        Assert.AreEqual(187.191657, dDist, 0.00001)
    End Sub

    <Test>
    Public Sub Rhumb2_ReachesTheArrivalAndTheReciprocalCourseComesBack()
        Dim dLat, dLng, dLat0, dLng0 As Double, sErr As String = ""
        Assert.IsTrue(mobjNav.Rhumb2(1.2, 103.8, 303.020435, 186.260496, dLat, dLng, sErr))
        Assert.AreEqual(2.9, dLat, 0.000001)
        Assert.AreEqual(101.2, dLng, 0.000001)
        Assert.IsTrue(mobjNav.Rhumb2(dLat, dLng, 123.020435, 186.260496, dLat0, dLng0, sErr))
        Assert.AreEqual(1.2, dLat0, 0.000001)
        Assert.AreEqual(103.8, dLng0, 0.000001)
    End Sub

    <Test>
    Public Sub Rhumb4_GivesArrivalLatitudeAndDistanceFromCourseAndLongitude()
        Dim dLat, dDist As Double, sErr As String = ""
        Assert.IsTrue(mobjNav.Rhumb4(1.2, 103.8, 303.020435, 101.2, dLat, dDist, sErr), sErr)
        Assert.AreEqual(2.9, dLat, 0.000001)
        Assert.AreEqual(186.260496, dDist, 0.00001)
        ' Due east 10 degrees at 10° N: N cos(lat) dLong = 3444.2645 * 0.9848078 * 0.1745329 = 592.0052.
        dDist = 0
        Assert.IsTrue(mobjNav.Rhumb4(10, 20, 90, 30, dLat, dDist, sErr), sErr)
        Assert.AreEqual(10.0, dLat)
        Assert.AreEqual(592.0052, dDist, 0.0001)
    End Sub

    <Test>
    Public Sub RhumbLine_RefusesWhatHasNoSolution()
        Dim dA, dB As Double, sErr As String = ""
        Assert.IsFalse(mobjNav.Rhumb1(1.2, 103.8, 1.2, 103.8, dA, dB, sErr))
        StringAssert.Contains("identical", sErr)
        dA = 5 : dB = 5
        Assert.IsFalse(mobjNav.Rhumb2(1.2, 103.8, 10, 0, dA, dB, sErr))
        Assert.AreEqual(1.2, dA) : Assert.AreEqual(103.8, dB)
        StringAssert.Contains("distance is zero", sErr)
        Assert.IsFalse(mobjNav.Rhumb2(80, 0, 10, 1000, dA, dB, sErr))
        Assert.AreEqual(90.0, dA)
        StringAssert.Contains("crossing a pole", sErr)
        Assert.IsFalse(mobjNav.Rhumb4(1.2, 103.8, 0, 103.8, dA, dB, sErr))
        StringAssert.Contains("no single solution", sErr)
        Assert.IsFalse(mobjNav.Rhumb4(1.2, 103.8, 303, 105, dA, dB, sErr))
        StringAssert.Contains("headed to the West", sErr)
        Assert.IsFalse(mobjNav.Rhumb4(1.2, 103.8, 45, 101, dA, dB, sErr))
        StringAssert.Contains("headed to the East", sErr)
    End Sub
#End Region

#Region "Great circle"
    ''' <summary>
    ''' 01°12' N 103°48' E to 35° N 140° E by Vincenty: 2860.3443 nm, initial course 41.00942, sin of
    ''' the equator azimuth 0.656040, C = 0.00047837; the longitude period of a geodesic is
    ''' 360 (1 - (1 - C) f sin(alpha0)) = 359.20853.
    ''' </summary>
    <Test>
    Public Sub GreatCircle_GivesDistanceCoursesAndWaypointTable()
        Dim dLatMax As Double = 0
        Dim bComposite, bVertexOnTrack As Boolean
        Dim dDist, dSumRL, dLatV, dLngV, dDistV, dSumRLV, dCrsDep, dCrsArr, dPeriod, dGC1, dRL, dGC2, dRLStart, dRLEnd As Double
        Dim objWP As New DataTable, sErr As String = ""
        Assert.IsTrue(mobjNav.GreatCircle(1.2, 103.8, 35, 140, dLatMax, 5, 298.257223560493, 3443.918466522678, bComposite, bVertexOnTrack,
                                          dDist, dSumRL, dLatV, dLngV, dDistV, dSumRLV, dCrsDep, dCrsArr, dPeriod, objWP, dGC1, dRL, dGC2, dRLStart, dRLEnd, sErr), sErr)
        Assert.IsFalse(bComposite)
        Assert.IsFalse(bVertexOnTrack)
        Assert.AreEqual(2860.3443, dDist, 0.05)
        Assert.AreEqual(41.00942, dCrsDep, 0.001)
        Assert.AreEqual(359.20853, dPeriod, 0.0001)
        ' Rows: start, the whole degrees 104 then every 5 degrees to 139, end.
        Assert.AreEqual(10, objWP.Rows.Count)
        Assert.AreEqual("01°12'.0 N", objWP.Rows(0)("WPsLat"))
        Assert.AreEqual(104.0, CDbl(objWP.Rows(1)("WPLong")), 0.000001)
        Assert.AreEqual(139.0, CDbl(objWP.Rows(8)("WPLong")), 0.000001)
        Assert.AreEqual(35.0, objWP.Rows(9)("WPLat"))
        ' The rhumb legs between waypoints are a little longer than the great circle.
        Assert.That(dSumRL > dDist And dSumRL < dDist + 1)
        Assert.AreEqual(dSumRL, CDbl(objWP.Rows(9)("TotalGoneDist")), 0.000001)
        Assert.AreEqual(dSumRL, CDbl(objWP.Rows(0)("TotalToGoDist")), 0.000001)
    End Sub

    ''' <summary>
    ''' Flinders Peak to Buninyong, the published test line of Vincenty's formulae: 54972.271 m =
    ''' 29.682652 nm.
    ''' </summary>
    <Test>
    Public Sub GCdist_MatchesTheGeodesic()
        Dim dLat1 As Double = -(37 + 57 / 60 + 3.7203 / 3600), dLng1 As Double = 144 + 25 / 60 + 29.5244 / 3600
        Dim dLat2 As Double = -(37 + 39 / 60 + 10.1561 / 3600), dLng2 As Double = 143 + 55 / 60 + 35.3839 / 3600
        Assert.AreEqual(29.682652, mobjNav.GCdist(dLat1, dLng1, dLat2, dLng2, 0, 0), 0.0005)
        ' Along a meridian the geodesic is the meridian arc: 1°12' N to 2°54' N is 101.50044 nm.
        Assert.AreEqual(101.50044, mobjNav.GCdist(1.2, 103.8, 2.9, 103.8, 0, 0), 0.005)
    End Sub

    ''' <summary>
    ''' 45° N 0° to 45° N 90° E. On a sphere with 3437.747 nm to the radian the arc is 60° = 3600 nm,
    ''' the vertex lies at 45° E where tan(latV) = tan 45 / cos 45, latV = 54.735610, 1800 nm on.
    ''' On WGS84 Clairaut's relation on reduced latitudes gives latV = 54.763105.
    ''' </summary>
    <Test>
    Public Sub GCvertex_OnSphereAndEllipsoid()
        Dim dLatV, dLngV, dBeta, dDistV As Double, bErr As Boolean
        mobjNav.GCvertex(45, 0, 45, 90, dLatV, dLngV, dBeta, dDistV, 1.0E+100, 3437.7467707849396)
        Assert.AreEqual(54.73561, dLatV, 0.00001)
        Assert.AreEqual(45.0, dLngV, 0.00001)
        Assert.AreEqual(1800.0, dDistV, 0.001)
        Assert.AreEqual(3600.0, mobjNav.GCdist(45, 0, 45, 90, 0, 0, 1.0E+100, 3437.7467707849396), 0.001)
        mobjNav.GCvertex(45, 0, 45, 90, dLatV, dLngV, dBeta, dDistV)
        Assert.AreEqual(54.763105, dLatV, 0.001)
        Assert.AreEqual(45.0, dLngV, 0.00001)
        Assert.AreEqual(45.0, mobjNav.GClat(90, dLatV, dLngV, dBeta, bErr), 0.00001)
        Assert.IsFalse(bErr)
    End Sub

    <Test>
    Public Sub GCvertex_OffTheTrackOrWithoutTrackGivesMinusOne()
        Dim dLatV, dLngV, dBeta, dDistV As Double
        ' Vincenty's vertex for this track is 49.09669° N, beyond Tokyo.
        mobjNav.GCvertex(1.2, 103.8, 35, 140, dLatV, dLngV, dBeta, dDistV)
        Assert.AreEqual(49.09669, dLatV, 0.001)
        Assert.AreEqual(-1.0, dDistV)
        mobjNav.GCvertex(1.2, 103.8, 1.2, 103.8, dLatV, dLngV, dBeta, dDistV)
        Assert.AreEqual(-1.0, dDistV)
    End Sub

    ''' <summary>
    ''' 30° N 10° W to 35° N 80° W has its vertex at 38.23° N; a 36° limit makes a composite sailing:
    ''' great circle up to 36° N, rhumb line along it, great circle down.
    ''' </summary>
    <Test>
    Public Sub GreatCircle_CompositeSailingAndItsLimits()
        Dim dLatMax As Double = 36
        Dim bComposite, bVertexOnTrack As Boolean
        Dim dDist, dSumRL, dLatV, dLngV, dDistV, dSumRLV, dCrsDep, dCrsArr, dPeriod, dGC1, dRL, dGC2, dRLStart, dRLEnd As Double
        Dim objWP As New DataTable, sErr As String = ""
        Assert.IsTrue(mobjNav.GreatCircle(30, -10, 35, -80, dLatMax, 10, 298.257223560493, 3443.918466522678, bComposite, bVertexOnTrack,
                                          dDist, dSumRL, dLatV, dLngV, dDistV, dSumRLV, dCrsDep, dCrsArr, dPeriod, objWP, dGC1, dRL, dGC2, dRLStart, dRLEnd, sErr), sErr)
        Assert.IsTrue(bComposite)
        Assert.AreEqual(dGC1 + dRL + dGC2, dDist, 0.000001)
        ' Along the parallel: N cos(lat) dLong, N = a / Sqrt(1 - e² sin² lat).
        Dim dN As Double = 3443.918466522678 / Math.Sqrt(1 - 0.00669437999 * Math.Sin(36 * clsMath.DR) ^ 2)
        Assert.AreEqual(dN * Math.Cos(36 * clsMath.DR) * (dRLStart - dRLEnd) * clsMath.DR, dRL, 0.00001)
        Assert.That(dRLStart < -40 And dRLEnd > -70 And dRLStart > dRLEnd)
        ' Distances gone and to go run on across the rhumb-line leg.
        Assert.That(dSumRL > dDist And dSumRL < dDist + 2)
        Dim dToGo As Double = dSumRL
        For Each objRow As DataRow In objWP.Rows
            Assert.That(CDbl(objRow("TotalToGoDist")) >= 0 And CDbl(objRow("TotalToGoDist")) <= dToGo + 0.000001)
            dToGo = CDbl(objRow("TotalToGoDist"))
        Next
        Assert.AreEqual(0.0, dToGo, 0.000001)
        dLatMax = 20
        Assert.IsFalse(mobjNav.GreatCircle(30, -10, 35, -80, dLatMax, 10, 298.257223560493, 3443.918466522678, bComposite, bVertexOnTrack,
                                           dDist, dSumRL, dLatV, dLngV, dDistV, dSumRLV, dCrsDep, dCrsArr, dPeriod, objWP, dGC1, dRL, dGC2, dRLStart, dRLEnd, sErr))
        StringAssert.Contains("smaller than the departure latitude", sErr)
    End Sub
#End Region

End Class
