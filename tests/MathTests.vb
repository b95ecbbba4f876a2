''' <summary>
''' Angle units and numerics (clsMath). Packed forms: DMS is DD.MMSS (12.3045 = 12°30'45''),
''' DMT is DD.MMm (12.3075 = 12°30.75'). The failure paths are called with DisplayError False, as
''' the message box would wait for an answer.
''' </summary>
<TestFixture>
Public Class MathTests

    ''' <summary>
    ''' Gives the residual of equation iFct at the unknowns in v_X(1) and v_X(2), where index 0 is
    ''' unused. Any iFct other than 1 gives the line's equation.
    ''' </summary>
    Private Shared Function CircleAndLine(ByVal iFct As Short, ByRef v_X() As Double) As Double
        ' x² + y² = 5 and x = 2y meet at (2, 1) and (-2, -1).
        If iFct = 1 Then Return v_X(1) * v_X(1) + v_X(2) * v_X(2) - 5
        Return v_X(1) - 2 * v_X(2)
    End Function

#Region "Angle units"
    <Test>
    Public Sub DegreeConversions_DMSAndDMT()
        ' 12.5125° = 12° 30.75' = 12° 30' 45''.
        Assert.AreEqual(12.3045, clsMath.DD_DMS(12.5125), 0.000000001)
        ' DMS_DD reverses the packing: 30' 45'' is 30/60 + 45/3600 = 0.5125°.
        Assert.AreEqual(12.5125, clsMath.DMS_DD(12.3045), 0.000000001)
        ' A negative packed angle keeps its sign on the whole value, not on the degrees alone.
        Assert.AreEqual(-12.5125, clsMath.DMS_DD(-12.3045), 0.000000001)
        ' The second argument sets the decimals kept in the minutes: 0.5125 × 60 = 30.75', packed
        ' as .3075.
        Assert.AreEqual(12.3075, clsMath.DD_DMT(12.5125, 2), 0.000000001)
        Assert.AreEqual(-12.3075, clsMath.DD_DMT(-12.5125, 2), 0.000000001)
        Assert.AreEqual(12.5125, clsMath.DMT_DD(12.3075), 0.000000001)
        ' 1°15'00'': 1.15 - 1 is 0.1499999... in binary, yet it is 15 minutes, not 14' 99.99''.
        Assert.AreEqual(1.25, clsMath.DMS_DD(1.15), 0.000000001)
        ' Rounding to 0.1' that reaches 60' carries into the degrees.
        Assert.AreEqual(13.0, clsMath.DD_DMT(12.99999, 1), 0.000000001)
    End Sub

    <Test>
    Public Sub ModFunctions_BringAnglesIntoRange()
        ' Mod180 wraps by whole turns: 190 − 360 = −170 and −190 + 360 = 170.
        Assert.AreEqual(-170.0, clsMath.Mod180(190), 0.000000001)
        Assert.AreEqual(170.0, clsMath.Mod180(-190), 0.000000001)
        ' Mod360 gives −30 + 360 = 330 and 725 − 2 × 360 = 5.
        Assert.AreEqual(330.0, clsMath.Mod360(-30), 0.000000001)
        Assert.AreEqual(5.0, clsMath.Mod360(725), 0.000000001)
        ' This is compared without tolerance, so −360 must come out as exactly 0 and not as 360.
        Assert.AreEqual(0.0, clsMath.Mod360(-360))
        ' Mod90 reflects about ±90 instead of wrapping by 180: 180 − 100 = 80, and −100 gives −80.
        Assert.AreEqual(80.0, clsMath.Mod90(100), 0.000000001)
        Assert.AreEqual(-80.0, clsMath.Mod90(-100), 0.000000001)
    End Sub

    <Test>
    Public Sub PolarAndRectangular_TakeAndGiveAnAzimuth()
        ' Azimuth 90 is due east, and back; (-3, -4) lies south-west at 180 + atan(3 / 4).
        Dim x, y, r, TH As Double
        ' The azimuth is measured clockwise from north, so x = 10 sin 90 = 10 and y = 10 cos 90 =
        ' 0.
        clsMath.PolRec2D(10, 90, x, y)
        Assert.AreEqual(10.0, x, 0.000000001)
        Assert.AreEqual(0.0, y, 0.000000001)
        ' RecPol2D is the inverse and returns the radius and azimuth through its ByRef arguments.
        clsMath.RecPol2D(x, y, r, TH)
        Assert.AreEqual(10.0, r, 0.000000001)
        Assert.AreEqual(90.0, TH, 0.000000001)
        clsMath.RecPol2D(-3, -4, r, TH)
        Assert.AreEqual(5.0, r, 0.000000001)
        ' atan(3/4) = 36.869898°, so the azimuth is 216.869898 and the radius is √(9 + 16) = 5.
        Assert.AreEqual(216.869898, TH, 0.000001)
    End Sub
#End Region

#Region "Numerics"
    <Test>
    Public Sub Root_FindsTheRootOfTheGivenFunction()
        ' x² − 2 changes sign between 1 and 2, where its root √2 lies.
        Assert.AreEqual(Math.Sqrt(2), clsMath.Root(Function(x) x * x - 2, 1, 2), 0.000000001)
        ' cos x = x at the Dottie number; RootAuto brackets it from 0 first.
        Assert.AreEqual(0.739085133215, clsMath.RootAuto(Function(x) Math.Cos(x) - x, 0, 0.5), 0.000000001)
    End Sub

    <Test>
    Public Sub Root_ReportsFailureWhenThereIsNoRoot()
        Dim bErr As Boolean, sErr As String = ""
        ' x² + 1 is positive everywhere, so there is no sign change; the failure returns 0 and
        ' sets bErr.
        Assert.AreEqual(0.0, clsMath.Root(Function(x) x * x + 1, -1, 1, 0.00000001, 100, False, bErr))
        Assert.IsTrue(bErr)
        ' bErr is reset so that the next assertion shows RootAuto set it itself.
        bErr = False
        Assert.AreEqual(0.0, clsMath.RootAuto(Function(x) x * x + 1, 0, 0.5, Double.MinValue, Double.MaxValue, False, 0.00000001, 100, False, bErr, sErr))
        Assert.IsTrue(bErr)
    End Sub

    <Test>
    Public Sub NumInteg_IntegratesAndGivesZeroPastTheLevelLimit()
        ' The exact values are ∫ sin x from 0 to π = 2, ∫ √x from 0 to 1 = 2/3 and ∫ 1/x from 1 to
        ' 5 = ln 5.
        Assert.AreEqual(2.0, clsMath.NumInteg(Function(x) Math.Sin(x), 0, Math.PI), 0.0000001)
        Assert.AreEqual(2 / 3, clsMath.NumInteg(Function(x) Math.Sqrt(x), 0, 1), 0.0000001)
        Assert.AreEqual(Math.Log(5), clsMath.NumInteg(Function(x) 1 / x, 1, 5), 0.0000001)
        ' A tolerance of 1e-14 with a limit of 3 levels is not met, and the result is then exactly
        ' 0, compared without tolerance.
        Assert.AreEqual(0.0, clsMath.NumInteg(Function(x) Math.Sqrt(x), 0, 1, 1.0E-14, 3S))
    End Sub

    <Test>
    Public Sub NonlinearSys_SolvesTwoEquations()
        ' The start (1.5, 0.5) lies nearer (2, 1) than (−2, −1), which is why (2, 1) is the root
        ' asserted.
        Dim v_X() As Double = {0, 1.5, 0.5}
        ' NonlinearSys overwrites v_X with the solution and returns True when it succeeds.
        Assert.IsTrue(clsMath.NonlinearSys(AddressOf CircleAndLine, v_X))
        Assert.AreEqual(2.0, v_X(1), 0.0000001)
        Assert.AreEqual(1.0, v_X(2), 0.0000001)
    End Sub

    <Test>
    Public Sub Statistics_MeanMADAndSampleStDev()
        Dim v_X() As Double = {2, 4, 4, 4, 5, 5, 7, 9}
        ' The values sum to 40 over 8, giving a mean of 5; MAD divides the 12 by n = 8, which
        ' gives 1.5.
        Assert.AreEqual(5.0, clsMath.Mean(v_X), 0.000000001)
        ' |deviations| 3 1 1 1 0 0 2 4 sum to 12; squares sum to 32 over n - 1 = 7.
        Assert.AreEqual(1.5, clsMath.MAD(v_X), 0.000000001)
        Assert.AreEqual(Math.Sqrt(32 / 7), clsMath.StDev(v_X), 0.000000001)
    End Sub

    <Test>
    Public Sub SortAndSearch_KeepRowsTogether()
        Dim v_Key() As Double = {3, 1, 2}, v_2() As Double = {30, 10, 20}, v_3() As Double = {300, 100, 200}
        Dim v_S() As String = {"c", "a", "b"}
        ' SelectionSort4 sorts by v_Key and makes the same swaps in the other three arrays, so
        ' each row stays together.
        clsMath.SelectionSort4(v_Key, v_2, v_3, v_S)
        Assert.AreEqual(New Double() {1, 2, 3}, v_Key)
        Assert.AreEqual(New Double() {10, 20, 30}, v_2)
        Assert.AreEqual(New Double() {100, 200, 300}, v_3)
        Assert.AreEqual(New String() {"a", "b", "c"}, v_S)
        ' A binary search needs ascending keys; the zero-padded numbers keep string order the same
        ' as number order.
        Dim v_Names() As String = {"Leg 01E", "Leg 02E", "Leg 03E"}
        ' A match gives its zero-based index, and an absent name gives −1.
        Assert.AreEqual(1, clsMath.BinarySearchString("Leg 02E", v_Names))
        Assert.AreEqual(-1, clsMath.BinarySearchString("Leg 04E", v_Names))
    End Sub

    <Test>
    Public Sub InterpoLinTable_IsBilinear()
        ' f(L, C) = L * C + L is reproduced exactly by bilinear interpolation.
        Dim v_L() As Double = {0, 1, 2}, v_C() As Double = {0, 10, 20}
        ' m_F(i, j) holds f at v_L(i) and v_C(j), so rows follow the first key table.
        Dim m_F(2, 2) As Double
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                m_F(i, j) = v_L(i) * v_C(j) + v_L(i)
            Next
        Next
        ' Between grid points, f(1.5, 15) = 22.5 + 1.5 = 24 and f(0.5, 5.5) = 2.75 + 0.5 = 3.25.
        Assert.AreEqual(24.0, clsMath.InterpoLinTable(m_F, v_L, v_C, 1.5, 15), 0.000000001)
        Assert.AreEqual(3.25, clsMath.InterpoLinTable(m_F, v_L, v_C, 0.5, 5.5), 0.000000001)
        ' Keys on grid nodes, including the upper edges (2, 20), return the entries 11 and 42, so
        ' the edges count as inside.
        Assert.AreEqual(11.0, clsMath.InterpoLinTable(m_F, v_L, v_C, 1, 10), 0.000000001)
        Assert.AreEqual(42.0, clsMath.InterpoLinTable(m_F, v_L, v_C, 2, 20), 0.000000001)
        ' A key outside its table gives the error value, not a value of the table's edge
        Assert.AreEqual(123456789.0, clsMath.InterpoLinTable(m_F, v_L, v_C, 2.5, 10))
        ' A key below the first entry counts as outside, just as one above the last entry does.
        Assert.AreEqual(123456789.0, clsMath.InterpoLinTable(m_F, v_L, v_C, 1, -5))
    End Sub
#End Region

End Class
