Option Explicit On

Imports System.Math

''' <summary>
''' The root searches and integrations take a function of one argument, so their other inputs travel
''' through the mdFct fields of this instance. Each method sets those fields just before a search,
''' and Mu and Lambda overwrite mdFctLatVx with their own vertex argument. One instance must
''' therefore run one calculation at a time.
''' </summary>
Public Class clsNavcalc

    ' Relative Position 
    Const G2WestG1 As Integer = -1
    Const G2EastG1 As Integer = 1

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Rhumb1
    ' * PURPOSE: Computes the Rhumb Line direction and distance between 2 positions
    ' *
    ' * FORMAL PARAMETERS: dL1     -> Latitude (in Decimal Degrees) of the Departure position
    ' *                    dG1     -> Longitude (in Decimal Degrees) of the Departure position
    ' *                    dL2     -> Latitude (in Decimal Degrees) of the Arrival position
    ' *                    dG2     -> Longitude (in Decimal Degrees) of the Arrival position
    ' *                    dCRS    -> Course between position 1 and Position 2 on the Rhumb Line (in Decimal Degrees)
    ' *                    dDist   -> Distance between position 1 and Position 2 on the Rhumb Line (in same units as Semi Major Axis)
    ' *                    dSemiDiam -> Optional parameter (default is value for WGS84 ellipsoid in nautical miles). Semi major axis of ellipsoid
    ' *                    dFlatCoef -> Optional parameter (default is value for WGS84 ellipsoid). Flattening coefficient (dSemiDiam/(dSemiDiam-dDiamMin))
    ' *
    ' * RETURN VALUE: Boolean -> True if the course and distance calculation are successful
    ' *
    ' * IMPLICIT PARAMETERS: sErrMsg -> String containing the error message as to why the course computation failed.
    ' *
    ' * DESCRIPTION: A flat coefficient above 1000 is treated as a sphere and solved directly. On the ellipsoid,
    ' *              a first estimate of the course and distance is refined iteratively with Rhumb2.
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function Rhumb1(ByVal dL1 As Double, ByVal dG1 As Double, ByVal dL2 As Double, ByVal dG2 As Double, _
                           ByRef dCRS As Double, ByRef dDist As Double, ByRef sErrMsg As String) As Boolean

        'Parameters for WGS84 ellipsoid
        Return Rhumb1(dL1, dG1, dL2, dG2, dCRS, dDist, sErrMsg, 298.257223560493, 3443.918466522678)

    End Function

    ''' <summary>
    ''' In this overload dFlatCoef comes before dSemiDiam. The wrappers pass 298.257223560493 and
    ''' then 3443.918466522678.
    ''' </summary>
    Public Function Rhumb1(ByVal dL1 As Double, ByVal dG1 As Double, ByVal dL2 As Double, ByVal dG2 As Double, _
                           ByRef dCRS As Double, ByRef dDist As Double, ByRef sErrMsg As String, _
                           ByVal dFlatCoef As Double, ByVal dSemiDiam As Double) As Boolean

        Dim dDiffMP, dDiffLat, dDiffLng As Double
        Dim bWestEast As Boolean
        Dim dRad As Double
        Dim bErrOnRoot As Boolean

        If IsLatEqual(dL1, dL2) Then
            bWestEast = True
            If IsLngEqual(dG1, dG2) Then
                'Assign changed variables to zero
                dCRS = 0
                dDist = 0
                'Fill error string message
                sErrMsg = "The departure and arrival positions are identical."
                'Can not compute
                Return False
            End If
        Else
            bWestEast = False
        End If

        ' Log(Tan(PI/4 + lat/2)) at -90 degrees is Log(0). The latitude is moved just off the
        ' south pole to keep the Mercator terms finite.
        If dL1 = -90 Then dL1 = -89.999999
        If dL2 = -90 Then dL2 = -89.999999
        dRad = dSemiDiam

        'Spherical exact formula
        If dFlatCoef > 1000 Then
            ' NoriesMP returns minutes and uses its own fixed flattening, not dFlatCoef. Dividing
            ' by 60 gives the meridional-parts difference in degrees, which matches the longitude
            ' difference from Mod180.
            dDiffMP = (NoriesMP(dL2) - NoriesMP(dL1)) / 60
            dDiffLat = Abs(dL2 - dL1)   'Difference in latitude
            dDiffLng = clsMath.Mod180(dG2 - dG1)  'Difference in Longitude
            If bWestEast Then
                ' This is PI/2 radians, turned into 90 degrees below. Quadr_Azim counts an equal
                ' latitude as southward, giving 180 - 90 = 90 for an eastward track and 180 + 90 =
                ' 270 for a westward one.
                dCRS = PI / 2
                ' The departure in degrees of longitude is scaled by cos(latitude) and 60 minutes
                ' per degree. For example, 10 degrees at latitude 60 gives 10 * 0.5 * 60 = 300.
                dDist = Abs(dDiffLng * Cos(dL1 * clsMath.DR)) * 60
            Else
                ' Atan returns a course between -90 and 90 degrees. Quadr_Azim restores the
                ' quadrant from the two positions.
                dCRS = Atan(dDiffLng / dDiffMP)
                ' Distance = latitude difference / cos(course), at 60 per degree. For example, 1
                ' degree on course 60 gives 1 / 0.5 * 60 = 120.
                dDist = Abs(dDiffLat / Cos(dCRS)) * 60
            End If
            dCRS = dCRS * clsMath.RD
            dCRS = Quadr_Azim(dCRS, dL1, dG1, dL2, dG2)
            sErrMsg = ""
            Return True
        End If

        mdFctFlatCoef = dFlatCoef
        mdFctSemiDiam = dSemiDiam

        If bWestEast Then
            dCRS = PI / 2
            dDist = Abs(clsMath.Mod180(dG2 - dG1) * clsMath.DR * dRad * Cos(dL1 * clsMath.DR))
        Else
            ' This first estimate uses the spherical Mercator formula with the semi-major axis as
            ' radius. The root searches below correct it for the ellipsoid.
            dCRS = Atan(clsMath.Mod180(dG2 - dG1) * clsMath.DR / (Log(Tan(PI / 4 + dL2 * clsMath.DR / 2)) - Log(Tan(PI / 4 + dL1 * clsMath.DR / 2))))
            dDist = Abs((dL2 * clsMath.DR - dL1 * clsMath.DR) * dRad / Cos(dCRS))
        End If
        dCRS = dCRS * clsMath.RD
        dCRS = Quadr_Azim(dCRS, dL1, dG1, dL2, dG2)

        If bWestEast Then
            mdFctLat1 = dL1
            mdFctLng1 = dG1
            mdFctCourse = dCRS
            mdFctLng2 = dG2
            ' The start point is the spherical estimate, with a step of 10 and the range 0 to
            ' Double.MaxValue, not periodic. The root is where Rhumb2 lands on dG2.
            dDist = clsMath.RootAuto(AddressOf FctDist, dDist, 10, 0, Double.MaxValue, False)
        Else
            mdFctLat1 = dL1
            mdFctLng1 = dG1
            mdFctLat2 = dL2
            mdFctLng2 = dG2
            mdFctDistance = dDist
            dCRS = clsMath.RootAuto(AddressOf FctCRS, dCRS, 0.001, 0, 360, True, 1.0E-08, 1000, True, bErrOnRoot, sErrMsg)
            If bErrOnRoot Then Return False
            ' FctCRS hands mdFctLat2 to Rhumb2 by reference, and Rhumb2 converts it to radians and
            ' back on each call. Both targets are set again so the distance search compares
            ' against the original arrival position.
            mdFctLat2 = dL2
            mdFctLng2 = dG2
            mdFctCourse = dCRS
            ' The course is held fixed at the solved value, and the distance is refined against
            ' the arrival latitude.
            dDist = clsMath.RootAuto(AddressOf FctDistNoLng, dDist, 10, 0, Double.MaxValue, False)
        End If

        sErrMsg = ""
        Return True

    End Function

    Dim mdFctFlatCoef, mdFctSemiDiam As Double
    Dim mdFctLng1, mdFctCourse, mdFctLat1 As Double
    Dim mdFctDistance, mdFctLng2, mdFctLat2 As Double


    ''' <summary>
    ''' This is the residual for a distance search. It is zero when Rhumb2, run from the mdFct
    ''' departure and course, reaches longitude mdFctLng2.
    ''' </summary>
    Private Function FctDist(ByVal x As Double) As Double
        'x is more or less the arc length for meridian with common latitude
        Dim dL2_temp, dG2_temp As Double
        Dim sErrMsg As String = ""

        Rhumb2(mdFctLat1, mdFctLng1, mdFctCourse, x, dL2_temp, dG2_temp, sErrMsg, mdFctFlatCoef, mdFctSemiDiam, False, False, True)
        If IsCrossing180thMeridian(mdFctLng2, dG2_temp) Then
            ' Across the 180th meridian, the plain difference of the two longitudes would be near
            ' ±360, so the sum is used as the residual there.
            FctDist = dG2_temp + mdFctLng2
        Else
            FctDist = dG2_temp - mdFctLng2
        End If

    End Function

    Private Function FctDistNoLng(ByVal x As Double) As Double
        'x is more or less the arc length for meridian with common latitude
        Dim dL2_temp As Double
        Dim sErrMsg As String = ""

        ' With IsSpecialNoCalcLong2 set, Rhumb2 leaves mdFctLng2 untouched and only the arrival
        ' latitude is compared. The course is already fixed, so the distance is matched on
        ' latitude alone.
        Rhumb2(mdFctLat1, mdFctLng1, mdFctCourse, x, dL2_temp, mdFctLng2, sErrMsg, mdFctFlatCoef, mdFctSemiDiam, False, True, False)
        FctDistNoLng = dL2_temp - mdFctLat2

    End Function

    ''' <summary>
    ''' This is the residual for a course search. With the arrival latitude imposed, it is zero when
    ''' the longitude reached equals mdFctLng2.
    ''' </summary>
    Private Function FctCRS(ByVal x As Double) As Double
        Dim dG2_temp As Double
        Dim sErrMsg As String = ""

        Rhumb2(mdFctLat1, mdFctLng1, x, mdFctDistance, mdFctLat2, dG2_temp, sErrMsg, mdFctFlatCoef, mdFctSemiDiam, True, False, False)
        If IsCrossing180thMeridian(mdFctLng2, dG2_temp) Then
            FctCRS = dG2_temp + mdFctLng2
        Else
            FctCRS = dG2_temp - mdFctLng2
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Rhumb2
    ' * PURPOSE: Computes the arrival position using rhumb line direction and distance
    ' *
    ' * FORMAL PARAMETERS: dL1     -> Latitude (in Decimal Degrees) of the Departure position
    ' *                    dG1     -> Longitude (in Decimal Degrees) of the Departure position
    ' *                    dCRS    -> Course between position 1 and Position 2 on the Rhumb Line (in Decimal Degrees)
    ' *                    dDist   -> Distance between position 1 and Position 2 on the Rhumb Line
    ' *                    dL2     -> Latitude (in Decimal Degrees) of the Arrival position
    ' *                    dG2     -> Longitude (in Decimal Degrees) of the Arrival position
    ' *                    dFlatCoef -> Optional parameter (default is value for WGS84 ellipsoid). Flattening coefficient (dSemiDiam/(dSemiDiam-dDiamMin))
    ' *                    dSemiDiam -> Optional parameter (default is value for WGS84 ellipsoid in nautical miles). Semi major axis of ellipsoid
    ' *                    IsSpecialNoCalcLat2, IsSpecialNoCalcLong2, IsSpecialNoCalcDist -> flags used by the iterative solvers
    ' *
    ' * RETURN VALUE: Boolean -> True if the rhumb line position computation is successful
    ' *
    ' * IMPLICIT PARAMETERS: sErrMsg -> String containing the error message as to why the position computation failed.
    ' *
    ' * DESCRIPTION: The arrival geographic position is computed from the departure position on a
    ' *              rhumb line using the rhumb line course and distance.
    ' *              Courses close to East or West use the local radii of curvature of the ellipsoid.
    ' *              Other courses use the ellipsoidal Mercator formulas.
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function Rhumb2(ByVal dL1 As Double, ByVal dG1 As Double, ByVal dCRS As Double, ByVal dDist As Double, _
                           ByRef dL2 As Double, ByRef dG2 As Double, ByRef sErrMsg As String) As Boolean

        'Parameters for WGS84 ellipsoid
        Return Rhumb2(dL1, dG1, dCRS, dDist, dL2, dG2, sErrMsg, 298.257223560493, 3443.918466522678, False, False, False)

    End Function

    Public Function Rhumb2(ByVal dL1 As Double, ByVal dG1 As Double, ByVal dCRS As Double, ByVal dDist As Double, _
                           ByRef dL2 As Double, ByRef dG2 As Double, ByRef sErrMsg As String, _
                           ByVal dFlatCoef As Double, ByVal dSemiDiam As Double, _
                           ByVal IsSpecialNoCalcLat2 As Boolean, ByVal IsSpecialNoCalcLong2 As Boolean, _
                           ByVal IsSpecialNoCalcDist As Boolean) As Boolean

        ' A zero distance returns False but still copies the departure into the arrival. The
        ' residual functions ignore the return value and rely on that copy.
        If dDist = 0 Then
            'Arrival position equal to departure position
            dL2 = dL1
            dG2 = dG1
            'No journey along the rhumb line because distance is zero
            sErrMsg = "The input distance is zero."
            Return False
        End If

        Dim dLatMu, dA_param, dEt2, dDiffMP, dDiffLng, dDiffLat, dLatMid As Double
        Dim dEp, dRad, dRd, dRm As Double
        Dim bEastWestCourse As Boolean

        ' Within half a degree of East or West, Tan(course) grows too large for the Mercator
        ' longitude step. That band is handled with the local radii of curvature instead.
        If dCRS > 89.5 And dCRS < 90.5 Or dCRS > 269.5 And dCRS < 270.5 Then
            bEastWestCourse = True      'Course close to East or West
        Else
            bEastWestCourse = False     'Other courses
        End If

        If dL1 = -90 Then dL1 = -89.999999

        dL1 = dL1 * clsMath.DR
        dG1 = dG1 * clsMath.DR
        ' The eccentricity comes from e^2 = 2f - f^2 with f = 1/dFlatCoef. For 298.257223560493,
        ' e^2 = 0.0066944 and e = 0.08182.
        dEp = Sqrt(2 / dFlatCoef - 1 / dFlatCoef / dFlatCoef)
        ' A sphere given as 1.0E+100 yields about 1.4E-50 here, which is set to exactly 0.
        If dEp < clsMath.Zero Then dEp = 0
        dRad = dSemiDiam   'Earth radius in the East/West direction
        dEt2 = dEp * dEp
        dA_param = 1 - dEt2 * Sin(dL1) * Sin(dL1)
        ' This is the meridian radius of curvature, M = a(1 - e^2)/(1 - e^2 sin^2 lat1)^1.5, taken
        ' at the departure latitude.
        dRm = dRad * (1 - dEt2) / (dA_param ^ 1.5) 'Earth radius in the North/South direction
        ' This is a first-order arrival latitude in radians: lat1 + distance * cos(course) / M.
        dLatMu = dL1 + dDist * Cos(dCRS * clsMath.DR) / dRm

        If bEastWestCourse = True Then 'Course close to East or West
            If IsSpecialNoCalcLat2 Then
                ' In solver mode, dL2 arrives in degrees as the imposed latitude and is not
                ' recomputed.
                dLatMu = dL2 * clsMath.DR
            Else
                dL2 = dLatMu * clsMath.RD
            End If

            If IsSpecialNoCalcLong2 = False Then
                'Longitude step with dL2 known
                dLatMid = (dL1 + dLatMu) / 2
                'Radius of Earth curvature in the East/West direction
                dRd = dRad / Sqrt(dA_param)
                If dCRS = 90 Or dCRS = 270 Then
                    dG2 = clsMath.Mod180((dG1 + dDist * Sin(dCRS * clsMath.DR) / dRd / Cos(dL1)) * clsMath.RD)
                Else
                    ' Off exact East/West, the longitude step is dLat * tan(course) * M / (N
                    ' cos(mid latitude)).
                    dG2 = clsMath.Mod180((dG1 + (dLatMu - dL1) * Tan(dCRS * clsMath.DR) * dRm / dRd / Cos(dLatMid)) * clsMath.RD)
                End If
            End If
            sErrMsg = ""
            Return True
        End If

        ' Compute arrival latitude
        ' --------------------------------------------------------
        If IsSpecialNoCalcLat2 Then
            ' The imposed latitude is converted in place. The caller's variable is therefore
            ' changed to radians here and back to degrees at the end.
            dL2 = dL2 * clsMath.DR
        Else
            ' The first-order latitude is corrected by a series in e^2, with coefficients 1 - 3/4
            ' e^2 and 3/8 e^2.
            dL2 = dL1 + dRm / dRad / (1 - dEt2) * ((1 - 0.75 * dEt2) * (dLatMu - dL1) + 0.375 * dEt2 * (Sin(2 * dLatMu) - Sin(2 * dL1)))
        End If

        'Track crossing a pole
        If Abs(dL2) > PI / 2 And IsSpecialNoCalcLat2 = 0 And IsSpecialNoCalcLong2 = 0 And IsSpecialNoCalcDist = 0 Then
            ' The latitude returned here is ±90 in degrees, not radians.
            dL2 = 90 * Sign(dL2)
            dG2 = 0
            sErrMsg = "The track is crossing a pole. Due to the definition of the rhumb line," & vbCrLf & "the solution is latitude 90° and indefinite longitude."
            Return False
        End If


        ' Spherical computation of the arrival position (Latitude and Longitude)
        If dFlatCoef > 1000 Then
            ' dL1 and dG1 were converted to radians above, so they are converted back for the
            ' degree-based spherical formulas.
            dL1 = dL1 * clsMath.RD
            dG1 = dG1 * clsMath.RD
            dDiffLat = dDist / 60 * Cos(dCRS * clsMath.DR) 'Difference in latitude
            dL2 = dL1 + dDiffLat
            If bEastWestCourse = True Then
                dDiffLng = dDist / 60 * Sin(dCRS * clsMath.DR) / Cos(dL1 * clsMath.DR)
            Else
                dDiffMP = (NoriesMP(dL2) - NoriesMP(dL1)) / 60
                dDiffLng = Tan(dCRS * clsMath.DR) * dDiffMP
            End If
            dG2 = clsMath.Mod180(dG1 + dDiffLng)
            sErrMsg = ""
            Return True
        End If

        'Longitude step
        If IsSpecialNoCalcLong2 = False Then
            ' This is the ellipsoidal Mercator relation: dLong = tan(course) * (psi2 - psi1),
            ' where psi = ln tan(PI/4 + lat/2) + e/2 ln((1 - e sin lat)/(1 + e sin lat)).
            dG2 = dG1 + Tan(dCRS * clsMath.DR) * _
                    (Log(Tan(PI / 4 + dL2 / 2)) + dEp / 2 * Log((1 - dEp * Sin(dL2)) / (1 + dEp * Sin(dL2))) - _
                    Log(Tan(PI / 4 + dL1 / 2)) - dEp / 2 * Log((1 - dEp * Sin(dL1)) / (1 + dEp * Sin(dL1))))
            dG2 = clsMath.Mod180(dG2 * clsMath.RD)
        End If
        ' dL2 stays in radians until this point.
        dL2 = dL2 * clsMath.RD

        sErrMsg = ""
        Return True

    End Function

    Dim mdFctMPtoFind As Double

    ''' <summary>
    ''' This residual is zero at the latitude whose meridional parts, in minutes, equal
    ''' mdFctMPtoFind.
    ''' </summary>
    Private Function FctMP(ByVal x As Double) As Double

        FctMP = NoriesMP(x) - mdFctMPtoFind

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Rhumb4
    ' * PURPOSE: Computes the arrival latitude and distance using a rhumb line, a departure position, a course and an arrival longitude
    ' *
    ' * FORMAL PARAMETERS: dL1     -> Latitude (in Decimal Degrees) of the Departure position
    ' *                    dG1     -> Longitude (in Decimal Degrees) of the Departure position
    ' *                    dCRS    -> Course between position 1 and Position 2 on the Rhumb Line (in Decimal Degrees)
    ' *                    dG2     -> Longitude (in Decimal Degrees) of the Arrival position
    ' *                    dL2     -> Latitude (in Decimal Degrees) of the Arrival position
    ' *                    dDist   -> Distance between position 1 and Position 2 on the Rhumb Line (in same units as Semi Major Axis)
    ' *                    dFlatCoef -> Optional parameter (default is value for WGS84 ellipsoid). Flattening coefficient (dSemiDiam/(dSemiDiam-dDiamMin))
    ' *                    dSemiDiam -> Optional parameter (default is value for WGS84 ellipsoid in nautical miles). Semi major axis of ellipsoid
    ' *
    ' * RETURN VALUE: Boolean -> True if the rhumb line position computation is successful
    ' *
    ' * IMPLICIT PARAMETERS: sErrMsg -> String containing the error message as to why the position computation failed.
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function Rhumb4(ByVal dL1 As Double, ByVal dG1 As Double, ByVal dCRS As Double, ByVal dG2 As Double, _
                           ByRef dL2 As Double, ByRef dDist As Double, ByRef sErrMsg As String) As Boolean

        'Parameters for WGS84 ellipsoid
        Return Rhumb4(dL1, dG1, dCRS, dG2, dL2, dDist, sErrMsg, 298.257223560493, 3443.918466522678)

    End Function

    Public Function Rhumb4(ByVal dL1 As Double, ByVal dG1 As Double, ByVal dCRS As Double, ByVal dG2 As Double, _
                           ByRef dL2 As Double, ByRef dDist As Double, ByRef sErrMsg As String, _
                           ByVal dFlatCoef As Double, ByVal dSemiDiam As Double) As Boolean

        Dim dRad As Double
        Dim bErrOnRoot As Boolean = False
        ' With the same longitude, a North or South course gives infinitely many answers, and any
        ' other course gives none.
        If IsLngEqual(dG1, dG2) Then
            dL2 = dL1
            dDist = 0
            If dCRS = 0 Or dCRS = 180 Then
                sErrMsg = "2 same longitudes entered. There is no single solution to the problem."
            Else
                sErrMsg = "2 same longitudes entered and a course which is neither N nor S." & vbCrLf & "There is no solution to the problem."
            End If
            Return False
        End If
        ' Mod180(dG2 - dG1) > 0 means the arrival is to the East, while courses above 180 are
        ' westerly.
        If clsMath.Mod180(dG2 - dG1) > 0 And dCRS > 180 Then
            dL2 = 0
            dDist = 0
            sErrMsg = "The arrival longitude is East of the departure longitude but the course is headed to the West." & vbCrLf & "There is no solution to the problem."
            Return False
        End If
        If clsMath.Mod180(dG2 - dG1) < 0 And dCRS < 180 Then
            dL2 = 0
            dDist = 0
            sErrMsg = "The arrival longitude is West of the departure longitude but your course is headed to the East." & vbCrLf & "There is no solution to the problem."
            Return False
        End If

        Dim dDiffLng, dDiffMP As Double
        Dim bWestEast As Boolean

        If dCRS > 89.5 And dCRS < 90.5 Or dCRS > 269.5 And dCRS < 270.5 Then
            bWestEast = True      'Course close to East or West
        Else
            bWestEast = False     'Other courses
        End If

        If dL1 = -90 Then dL1 = -89.999999

        dRad = dSemiDiam

        mdFctFlatCoef = dFlatCoef
        mdFctSemiDiam = dSemiDiam
        mdFctLat1 = dL1
        mdFctLng1 = dG1
        mdFctLng2 = dG2
        mdFctCourse = dCRS

        If dCRS = 90 Or dCRS = 270 Then  'East West course
            dL2 = dL1
            If dFlatCoef > 1000 Then
                dDist = Abs(clsMath.Mod180(dG2 - dG1) * 60 * Cos(dL1 * clsMath.DR))
            Else
                ' The caller's dDist is the starting guess, with a step of 10 and up to 100
                ' iterations.
                dDist = clsMath.RootAuto(AddressOf FctDist, dDist, 10, 0, Double.MaxValue, False, 1.0E-08, 100, True, bErrOnRoot, sErrMsg)
                If bErrOnRoot Then
                    Return False
                End If
            End If
            Return True
        End If
        ' mdFctCourse and mdFctLat1 were stored above, before dCRS and dL1 are turned into radians
        ' here. The residual functions pass them to Rhumb2, which expects degrees, so this order
        ' must be kept.
        dCRS = dCRS * clsMath.DR
        dL1 = dL1 * clsMath.DR

        If bWestEast Then
            ' Near East/West the distance is the departure divided by sin(course). dL1 and dCRS
            ' are in radians here.
            dDist = Abs(clsMath.Mod180(dG2 - dG1) * clsMath.DR * dRad * Cos(dL1) / Sin(dCRS))
            dL2 = dL1 + dDist / dRad * Cos(dCRS)
        Else
            ' This is the inverse spherical Mercator: lat2 = 2 atan(exp(psi1 + dLong/tan(course)))
            ' - PI/2.
            dL2 = 2 * Atan(Exp((clsMath.Mod180(dG2 - dG1) * clsMath.DR + Tan(dCRS) * Log(Tan(PI / 4 + dL1 / 2))) / Tan(dCRS))) - PI / 2
            dDist = Abs((dL2 - dL1) * dRad / Cos(dCRS))
        End If

        dL2 = dL2 * clsMath.RD
        ' An arrival within 1E-06 degree of a pole is rejected.
        If Abs(Abs(dL2) - 90) < 0.000001 Then
            dL2 = 0
            dDist = 0
            sErrMsg = "The arrival latitude is too close to the pole. Enable to compute a solution to the problem."
            Return False
        End If

        'Spherical formula
        If dFlatCoef > 1000 Then
            If bWestEast Then
                dDist = Abs(clsMath.Mod180(dG2 - dG1) * 60 * Cos(dL1) / Sin(dCRS))
                dL2 = dL1 * clsMath.RD + dDist / 60 * Cos(dCRS)
            Else
                dDiffLng = clsMath.Mod180(dG2 - dG1)  'Difference in Longitude
                ' dLong/tan(course) is the meridional-parts difference in degrees. The next line
                ' converts it to minutes, as NoriesMP expects.
                dDiffMP = dDiffLng / Tan(dCRS) 'Difference in meridional parts (in degrees)
                mdFctMPtoFind = 60 * dDiffMP + NoriesMP(dL1 * clsMath.RD)
                ' The search starts from the latitude estimated above, within -90 to 90.
                dL2 = clsMath.RootAuto(AddressOf FctMP, dL2, 0.1, -90, 90, True)
                dDist = Abs((dL2 - dL1 * clsMath.RD) * 60 / Cos(dCRS))
            End If
            Return True
        End If

        ' This is a two-stage solve. First find the distance whose computed longitude matches dG2.
        ' Then FctLat2 finds the latitude consistent with that distance. mdFctDistance must be
        ' stored between the two stages.
        dDist = clsMath.RootAuto(AddressOf FctDist, dDist, 10, 0, Double.MaxValue, False, 1.0E-08, 100, True, bErrOnRoot, sErrMsg)
        If bErrOnRoot Then
            Return False
        End If
        mdFctDistance = dDist
        dL2 = clsMath.RootAuto(AddressOf FctLat2, dL2, 0.1, -90, 90, True, 1.0E-08, 100, True, bErrOnRoot, sErrMsg)
        If bErrOnRoot Then
            Return False
        End If
        Return True

    End Function

    Private Function FctLat2(ByVal x As Double) As Double
        Dim dG2_temp As Double
        Dim sErrMsg As String = ""

        ' x is imposed as the arrival latitude and the distance is held fixed. The residual is the
        ' longitude mismatch.
        Rhumb2(mdFctLat1, mdFctLng1, mdFctCourse, mdFctDistance, x, dG2_temp, sErrMsg, mdFctFlatCoef, mdFctSemiDiam, True, False, True)
        If IsCrossing180thMeridian(mdFctLng2, dG2_temp) Then
            FctLat2 = dG2_temp + mdFctLng2
        Else
            FctLat2 = dG2_temp - mdFctLng2
        End If

    End Function

    ' Longitude where the first great circle of a composite sailing reaches the maximum latitude
    ' (departure and maximum latitude on the same side of the equator)
    Private Function FctStartLngRL1(ByVal x As Double) As Double

        ' Spherical-style relation tan(latV) cos(Mu * dLong) = tan(lat1). All values are
        ' geocentric radians, and Mu reads mdFctOneEp2, which must be set first.
        Return Tan(mdFctLatVx) * Cos(Mu(mdFctLat1, mdFctLatVx) * (x - mdFctLng1)) - Tan(mdFctLat1)

    End Function

    ' Longitude where the first great circle of a composite sailing reaches the maximum latitude
    ' (departure and maximum latitude on opposite sides of the equator)
    Private Function FctStartLngRL2(ByVal x As Double) As Double

        ' The extra PI/Mu(latV, latV) is half a longitude period. It moves the reference to the
        ' opposite vertex when the departure is in the other hemisphere. On a sphere it is PI.
        Return Tan(mdFctLatVx) * Cos(Mu(mdFctLat1, mdFctLatVx) * (mdFctLng1 - x - PI / Mu(mdFctLatVx, mdFctLatVx))) - Tan(mdFctLat1)

    End Function

    ' Longitude where the second great circle of a composite sailing leaves the maximum latitude
    Private Function FctEndLngRL(ByVal x As Double) As Double

        Return Tan(mdFctLatVx) * Cos(Mu(mdFctLat2, mdFctLatVx) * (x - mdFctLng2)) - Tan(mdFctLat2)

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GreatCircle
    ' * PURPOSE: Computes the great circle between a Departure Point and an Arrival Point, its vertex,
    ' *          a composite sailing if a maximum latitude is given and the table of intermediate waypoints
    ' *
    ' * FORMAL PARAMETERS:
    ' *   Input parameters
    ' *       dLatDep, dLngDep       -> Departure position (in Decimal Degrees)
    ' *       dLatArr, dLngArr       -> Arrival position (in Decimal Degrees)
    ' *       dLatMax                -> Maximum latitude (0 if none). If the vertex is beyond it, the route becomes a
    ' *                                 composite sailing: great circle, rhumb line along the maximum latitude, great circle
    ' *       dLngInterv             -> Longitude interval used to compute intermediate waypoints (in decimal degrees)
    ' *       dFlatCoef              -> Flat coefficient = dSemiDiam/(dSemiDiam-dDiamMin)
    ' *       dSemiDiam              -> Semi major axis of the ellipsoid
    ' *   Output parameters
    ' *       bIsCompositeSailing    -> True if a composite sailing is computed
    ' *       bIsVertexOnTrack       -> True if the vertex lies between departure and arrival
    ' *       dTheoDist              -> Great circle (or composite) distance
    ' *       dSumOfRLDist           -> Sum of the rhumb line legs between intermediate waypoints
    ' *       dLatVert, dLngVert     -> Vertex position (in decimal degrees)
    ' *       dTheoDistVert          -> Distance from departure to the vertex
    ' *       dCrsDep, dCrsArr       -> Great circle courses at departure and arrival
    ' *       dPeriodGeodeticCurve   -> Longitude period of the geodetic curve
    ' *       objWaypoints           -> Table of intermediate waypoints (Nothing if dLngInterv is 0)
    ' *       dCSDistGC1, dCSDistRL, dCSDistGC2 -> Composite sailing leg distances
    ' *       dCSRL_StartLng, dCSRL_EndLng      -> Longitudes of the rhumb line leg of the composite sailing
    ' *
    ' * RETURN VALUE: Boolean -> True if the great circle calculation is successful
    ' *
    ' * IMPLICIT PARAMETERS: sErrMsg -> String containing the error message as to why the computation failed.
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function GreatCircle(ByVal dLatDep As Double, ByVal dLngDep As Double, ByVal dLatArr As Double, ByVal dLngArr As Double, _
                              ByRef dLatMax As Double, ByVal dLngInterv As Double, _
                              ByVal dFlatCoef As Double, ByVal dSemiDiam As Double, _
                              ByRef bIsCompositeSailing As Boolean, ByRef bIsVertexOnTrack As Boolean, ByRef dTheoDist As Double, _
                              ByRef dSumOfRLDist As Double, ByRef dLatVert As Double, ByRef dLngVert As Double, _
                              ByRef dTheoDistVert As Double, ByRef dSumOfRLDistVert As Double, _
                              ByRef dCrsDep As Double, ByRef dCrsArr As Double, ByRef dPeriodGeodeticCurve As Double, _
                              ByRef objWaypoints As DataTable, _
                              ByRef dCSDistGC1 As Double, ByRef dCSDistRL As Double, ByRef dCSDistGC2 As Double, _
                              ByRef dCSRL_StartLng As Double, ByRef dCSRL_EndLng As Double, _
                              ByRef sErrMsg As String) As Boolean

        Dim dLat1, dC_max, dDiffLng, dEp, dLatVertGeocentric As Double
        Dim bErrOnRoot As Boolean
        Dim dCSCrsRL, dLatVert90 As Double

        'Initialize error message
        sErrMsg = ""

        ' The caller's dLatMax is made positive here and given the vertex's sign below. Because it
        ' is ByRef, the caller gets it back signed.
        dLatMax = Abs(dLatMax)
        If dLatMax > 0 Then
            If Abs(dLatDep) > dLatMax Then
                sErrMsg = "The maximum latitude is smaller than the departure latitude."
                Return False
            End If
            If Abs(dLatArr) > dLatMax Then
                sErrMsg = "The maximum latitude is smaller than the arrival latitude."
                Return False
            End If
        End If

        GCvertex(dLatDep, dLngDep, dLatArr, dLngArr, _
               dLatVert, dLngVert, dLatVert90, dTheoDistVert, dFlatCoef, dSemiDiam)

        If dTheoDistVert = -1 Then
            bIsVertexOnTrack = False
        Else
            bIsVertexOnTrack = True

            If dLatMax > 0 Then
                dLatMax = Abs(dLatMax) * Sign(dLatVert)
                If Sign(dLatDep) = Sign(dLatMax) And _
                    (dLatDep < 0 And dLatMax > dLatDep Or dLatDep >= 0 And dLatMax < dLatDep) Then
                    sErrMsg = "The maximum latitude is smaller than the departure latitude."
                    Return False
                End If
                If Sign(dLatArr) = Sign(dLatMax) And _
                    (dLatArr < 0 And dLatMax > dLatArr Or dLatArr >= 0 And dLatMax < dLatArr) Then
                    sErrMsg = "The maximum latitude is smaller than the arrival latitude."
                    Return False
                End If

                ' A composite sailing arises only when the vertex lies on the track and beyond the
                ' maximum latitude.
                If Abs(dLatMax) < Abs(dLatVert) Then
                    bIsCompositeSailing = True
                    dC_max = dLatMax    'Max latitude
                    ' Spherical estimate: cos(dLong) = tan(latDep)/tan(latMax). For example, 30
                    ' and 45 give arccos(0.577) = 54.7 degrees, taken toward the arrival.
                    dDiffLng = Abs(clsMath.Arccos(Tan(dLatDep * clsMath.DR) / Tan(dC_max * clsMath.DR)) * clsMath.RD) * Pos_g1g2(dLngDep, dLngArr)
                    dCSRL_StartLng = clsMath.Mod180(dLngDep + dDiffLng)     'First estimate of the longitude where the rhumb line starts

                    ' The same estimate is made from the arrival, measured back toward the
                    ' departure.
                    dDiffLng = Abs(clsMath.Arccos(Tan(dLatArr * clsMath.DR) / Tan(dC_max * clsMath.DR)) * clsMath.RD) * Pos_g1g2(dLngArr, dLngDep)
                    dCSRL_EndLng = clsMath.Mod180(dLngArr + dDiffLng)         'First estimate of the longitude where the rhumb line ends

                    'Set the global parameters needed for the refinement of the longitudes
                    dEp = Sqrt(2 / dFlatCoef - 1 / dFlatCoef / dFlatCoef)     'Earth eccentricity
                    If dEp < clsMath.Zero Then dEp = 0
                    mdFctOneEp2 = 1 - dEp * dEp
                    ' The searches below work in geocentric radians, and Mu needs mdFctOneEp2 from
                    ' the line above.
                    mdFctLatVx = GeocentricLat(dC_max, dFlatCoef) * clsMath.DR 'Geocentric latitude (in rad)
                    mdFctLat1 = GeocentricLat(dLatDep, dFlatCoef) * clsMath.DR 'Geocentric latitude (in rad)
                    mdFctLng1 = dLngDep * clsMath.DR
                    dCSRL_StartLng = dCSRL_StartLng * clsMath.DR
                    If Sign(dLatDep) = Sign(dC_max) Then
                        dCSRL_StartLng = clsMath.RootAuto(AddressOf FctStartLngRL1, dCSRL_StartLng, 0.002, -PI, PI, True)
                    Else
                        dCSRL_StartLng = clsMath.RootAuto(AddressOf FctStartLngRL2, dCSRL_StartLng, 0.002, -PI, PI, True)
                    End If
                    dCSRL_StartLng = dCSRL_StartLng * clsMath.RD

                    ' Mu and Lambda overwrite mdFctLatVx, so it is set again before the second
                    ' search.
                    mdFctLatVx = GeocentricLat(dC_max, dFlatCoef) * clsMath.DR 'Geocentric latitude (in rad)
                    mdFctLat2 = GeocentricLat(dLatArr, dFlatCoef) * clsMath.DR 'Geocentric latitude (in rad)
                    mdFctLng2 = dLngArr * clsMath.DR
                    dCSRL_EndLng = dCSRL_EndLng * clsMath.DR
                    dCSRL_EndLng = clsMath.RootAuto(AddressOf FctEndLngRL, dCSRL_EndLng, 0.002, -PI, PI, True)
                    dCSRL_EndLng = dCSRL_EndLng * clsMath.RD

                    ' The start of the rhumb-line leg is passed as the vertex of the first arc.
                    dCSDistGC1 = GCdist(dLatDep, dLngDep, dC_max, dCSRL_StartLng, dC_max, dCSRL_StartLng, dFlatCoef, dSemiDiam)
                    ' The course on this leg becomes NextWPCrs of the row that starts the rhumb
                    ' line.
                    If Not Rhumb1(dC_max, dCSRL_StartLng, dC_max, dCSRL_EndLng, dCSCrsRL, dCSDistRL, sErrMsg, dFlatCoef, dSemiDiam) Then Return False
                    dCSDistGC2 = GCdist(dC_max, dCSRL_EndLng, dLatArr, dLngArr, dC_max, dCSRL_EndLng, dFlatCoef, dSemiDiam)

                End If
            End If
        End If

        'Create the GC intermediate waypoint data table if necessary
        If dLngInterv > 0 Then

            Dim objWayPointRow As DataRow
            Dim objDistNextWP, objCrsNextWP, objSumDistWP, objTotalDistToGo As DataColumn
            Dim objWPLat, objWPLng, objWPName, objWPsLat, objWPsLong As DataColumn

            Try
                objWPName = New DataColumn("WPName")
                objWPName.DataType = System.Type.GetType("System.String")
                objWaypoints.Columns.Add(objWPName)

                objWPsLat = New DataColumn("WPsLat")
                objWPName.DataType = System.Type.GetType("System.String")
                objWaypoints.Columns.Add(objWPsLat)

                objWPsLong = New DataColumn("WPsLong")
                objWPName.DataType = System.Type.GetType("System.String")
                objWaypoints.Columns.Add(objWPsLong)

                objWPLat = New DataColumn("WPLat")
                objWPLat.DataType = System.Type.GetType("System.Double")
                objWaypoints.Columns.Add(objWPLat)

                objWPLng = New DataColumn("WPLong")
                objWPLng.DataType = System.Type.GetType("System.Double")
                objWaypoints.Columns.Add(objWPLng)

                objCrsNextWP = New DataColumn("NextWPCrs")
                objCrsNextWP.DataType = System.Type.GetType("System.Double")
                objWaypoints.Columns.Add(objCrsNextWP)

                objDistNextWP = New DataColumn("NextWPDist")
                objDistNextWP.DataType = System.Type.GetType("System.Double")
                objWaypoints.Columns.Add(objDistNextWP)

                objSumDistWP = New DataColumn("TotalGoneDist")
                objSumDistWP.DataType = System.Type.GetType("System.Double")
                objSumDistWP.DefaultValue = 0.0
                objWaypoints.Columns.Add(objSumDistWP)

                objTotalDistToGo = New DataColumn("TotalToGoDist")
                objTotalDistToGo.DataType = System.Type.GetType("System.Double")
                objSumDistWP.DefaultValue = 0.0
                objWaypoints.Columns.Add(objTotalDistToGo)

            Catch ex As System.Exception
                sErrMsg = "Cannot create the table to hold the great circle intermediate waypoints"
                Return False
            End Try


            If bIsCompositeSailing Then
                Dim dLatRLMiddle, dLatRLMiddleD As Double

                dLatRLMiddleD = GeocentricLat(dLatMax, dFlatCoef)
                ' This is the tangent of the geocentric colatitude of the maximum latitude. It
                ' serves as Beta for both arcs, whose vertex lies on that parallel.
                dLatRLMiddle = Tan(clsMath.DR * (90 * Sign(dLatRLMiddleD) - dLatRLMiddleD))

                If Not GCstep(dLatDep, dLngDep, dLatMax, dCSRL_StartLng, dLatMax, dCSRL_StartLng, dLatRLMiddle, dFlatCoef, dSemiDiam, dLngInterv, objWaypoints, sErrMsg) Then
                    sErrMsg = "Error when computing the first great circle intermediate waypoints"
                    Return False
                End If

                ' This row sits between the two arcs. It carries the rhumb-line course and
                ' distance but no formatted latitude or longitude.
                objWayPointRow = objWaypoints.NewRow
                objWayPointRow("WPName") = "Start of RL at max latitude"
                objWayPointRow("WPLat") = dLatMax
                objWayPointRow("WPLong") = dCSRL_StartLng
                objWayPointRow("NextWPCrs") = dCSCrsRL
                objWayPointRow("NextWPDist") = dCSDistRL
                objWayPointRow("TotalGoneDist") = objWaypoints.Rows(objWaypoints.Rows.Count - 1)("TotalGoneDist")
                objWaypoints.Rows.Add(objWayPointRow)

                If Not GCstep(dLatMax, dCSRL_EndLng, dLatArr, dLngArr, dLatMax, dCSRL_EndLng, dLatRLMiddle, dFlatCoef, dSemiDiam, dLngInterv, objWaypoints, sErrMsg) Then
                    sErrMsg = "Error when computing the second great circle intermediate waypoints"
                    Return False
                End If
            Else

                'Compute intermediate values of the great circle if required
                If Not GCstep(dLatDep, dLngDep, dLatArr, dLngArr, dLatVert, dLngVert, dLatVert90, dFlatCoef, dSemiDiam, dLngInterv, objWaypoints, sErrMsg) Then
                    sErrMsg = "Error when computing the great circle intermediate waypoints"
                    Return False
                End If
            End If

            'Fill missing info
            Dim iRow As Integer
            Dim dTotalDist As Object
            objWayPointRow = objWaypoints.Rows(objWaypoints.Rows.Count - 1)
            dTotalDist = objWayPointRow("TotalGoneDist")
            dSumOfRLDist = CDbl(dTotalDist)
            ' Each row's distance to go is the final running total minus its own. For example,
            ' with 1200 in all and 450 gone, 750 is left.
            For iRow = objWaypoints.Rows.Count - 1 To 0 Step -1
                objWayPointRow = objWaypoints.Rows(iRow)
                objWayPointRow("TotalToGoDist") = dTotalDist - objWayPointRow("TotalGoneDist")
            Next
        Else
            objWaypoints = Nothing
        End If

        If bIsCompositeSailing Then
            dTheoDist = dCSDistGC1 + dCSDistRL + dCSDistGC2
        Else
            dTheoDist = GCdist(dLatDep, dLngDep, dLatArr, dLngArr, dLatVert, dLngVert, dFlatCoef, dSemiDiam)
        End If

        ' Compute the length for the period of the geodetic curve
        dEp = Sqrt(2 / dFlatCoef - 1 / dFlatCoef / dFlatCoef)
        If dEp < clsMath.Zero Then dEp = 0
        mdFctOneEp2 = 1 - dEp * dEp

        dLatVertGeocentric = GeocentricLat(dLatVert, dFlatCoef) * clsMath.DR
        ' This is the longitude period of the geodetic curve. On a sphere FctLambda is 1, so
        ' Lambda is 1 and the period is 360.
        dPeriodGeodeticCurve = 360 / Lambda(dLatVertGeocentric, dLatVertGeocentric)

        ' Courses of the great circle at departure and arrival
        dLat1 = GClat(dLngDep, dLatVert, dLngVert, dLatVert90, dFlatCoef, dLngDep, dLngArr, dCrsDep, bErrOnRoot)
        dLat1 = GClat(dLngArr, dLatVert, dLngVert, dLatVert90, dFlatCoef, dLngDep, dLngArr, dCrsArr, bErrOnRoot)

        Return True

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GCstep
    ' * PURPOSE: Computes a table of intermediate waypoints using a FIXED longitude step
    ' *          along a great circle between a Departure Point and a Final Point
    ' *
    ' * FORMAL PARAMETERS:
    ' *   Input parameters
    ' *       Ld                     -> Latitude (in Decimal Degrees) of the Departure position of the great circle route
    ' *       Gd                     -> Longitude (in Decimal Degrees) of the Departure position of the great circle route
    ' *       La                     -> Latitude (in Decimal Degrees) of the Arrival position of the great circle route
    ' *       Ga                     -> Longitude (in Decimal Degrees) of the Arrival position of the great circle route
    ' *       Lv                     -> Latitude (in Decimal Degrees) of the Vertex
    ' *       Gv                     -> Longitude (in Decimal Degrees) of the Vertex
    ' *       Beta                   -> Great circle parameter computed by GCvertex
    ' *       dFlatCoef              -> Flat coefficient = dSemiDiam/(dSemiDiam-dDiamMin)
    ' *       dSemiDiam              -> Semi major axis of the ellipsoid
    ' *       dLngInterv             -> Longitude interval used to discretize the great circle (in decimal degrees)
    ' *       objWaypointsTable      -> DataTable object to store the intermediate waypoint information including latitude,
    ' *                                 longitude, distance to next waypoint and course to next waypoint
    ' *   Output parameters
    ' *       sErrMsg                -> String returning the error message if the function fails
    ' *
    ' * RETURN VALUE:   Function returns TRUE if successful and returns FALSE if an error occurs
    ' *
    ' * DESCRIPTION: The intermediate waypoint information along a great circle are stored in a datatable object.
    ' *              Each waypoint information is stored in a Datarow object as follows:
    ' *              - "WPName" : a string containing a waypoint name either "Start of GC", End of GC", "Intermediate point"
    ' *              - "WPsLat": a string containing the formatted waypoint latitude
    ' *              - "WPsLong": a string containing the formatted waypoint longitude
    ' *              - "WPLat": a double containing the waypoint latitude in decimal degrees
    ' *              - "WPLong": a double containing the waypoint longitude in decimal degrees
    ' *              - "NextWPCrs": a double containing the course in decimal degress from the current waypoint to the next one
    ' *              - "NextWPDist": a double containing the distance from the current waypoint to the next one
    ' *              - "TotalGoneDist": a double containing the total distance from the start to current waypoint
    ' *              - "TotalToGoDist": a double containing the total distance from the current waypoint to the end
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Private Function GCstep(ByVal Ld As Double, ByVal Gd As Double, ByVal La As Double, ByVal Ga As Double, _
                              ByVal Lv As Double, ByVal Gv As Double, ByVal Beta As Double, _
                              ByVal dFlatCoef As Double, ByVal dSemiDiam As Double, _
                              ByVal dLngInterv As Double, ByRef objWaypointsTable As DataTable, _
                              ByRef sErrMsg As String) As Boolean


        Dim objWayPointRow, objWayPointRowCur As DataRow
        Dim objWayPointRowPrev As DataRow = Nothing
        Dim i, iWPDDEnd, iWPDDStart As Integer
        Dim dStep, dLngGC, dLatGC, dCrsGC As Double
        Dim bStepError As Boolean

        Try
            ' Start of the great circle at departure position (latitude/longitude)
            objWayPointRow = objWaypointsTable.NewRow
            objWayPointRow("WPName") = "Start of GC"
            objWayPointRow("WPsLat") = clsUI.Lat_Out(Ld)
            objWayPointRow("WPsLong") = clsUI.Long_Out(Gd)
            objWayPointRow("WPLat") = Ld
            objWayPointRow("WPLong") = Gd
            objWayPointRow("NextWPCrs") = 0.0
            objWayPointRow("NextWPDist") = 0.0
            objWaypointsTable.Rows.Add(objWayPointRow)
            iWPDDStart = objWaypointsTable.Rows.Count - 1

            ' Intermediate positions (latitude/longitude) until the arrival
            dStep = Abs(dLngInterv) * Pos_g1g2(Gd, Ga)               'Signed interval
            ' (Sign(Gd) + direction)/2 is -1, 0 or 1, and Fix truncates toward zero. Together they
            ' give the next whole degree toward the arrival: 10.3 East gives 11, 10.3 West gives
            ' 10, -10.3 East gives -10, and -10.3 West gives -11.
            dLngGC = clsMath.Mod180(Fix(Gd + (Sign(Gd) + Pos_g1g2(Gd, Ga)) / 2))    'Closest integer longitude towards the arrival
            ' A start already on a whole degree is skipped so the start row is not repeated.
            If IsLngEqual(dLngGC, Gd) Then dLngGC = clsMath.Mod180(dLngGC + dStep)
            ' Pos_g1g2 flips once the longitude passes Ga, and that ends the loop.
            Do While Pos_g1g2(dLngGC, Ga) = Pos_g1g2(Gd, Ga) And Not IsLngEqual(dLngGC, Ga)
                ' Add new way point row
                objWayPointRow = objWaypointsTable.NewRow
                objWayPointRow("WPName") = "Intermediate point"
                objWayPointRow("WPLong") = dLngGC
                objWayPointRow("WPsLong") = clsUI.Long_Out(dLngGC)

                ' Latitude computation of the great circle at the given longitude
                bStepError = False
                dLatGC = GClat(dLngGC, Lv, Gv, Beta, dFlatCoef, Gd, Ga, dCrsGC, bStepError)
                If bStepError Then
                    ' 999 marks a latitude that GClat could not find. It is resolved in the pass
                    ' below.
                    objWayPointRow("WPLat") = 999.0
                    objWayPointRow("WPsLat") = "Error"
                Else
                    objWayPointRow("WPLat") = dLatGC
                    objWayPointRow("WPsLat") = clsUI.Lat_Out(dLatGC)
                End If
                objWaypointsTable.Rows.Add(objWayPointRow)
                dLngGC = clsMath.Mod180(dLngGC + dStep)
            Loop

            ' End of the great circle at arrival position
            objWayPointRow = objWaypointsTable.NewRow
            objWayPointRow("WPName") = "End of GC"
            objWayPointRow("WPsLat") = clsUI.Lat_Out(La)
            objWayPointRow("WPsLong") = clsUI.Long_Out(Ga)
            objWayPointRow("WPLat") = La
            objWayPointRow("WPLong") = Ga
            objWayPointRow("NextWPCrs") = 0.0
            objWayPointRow("NextWPDist") = 0.0
            objWaypointsTable.Rows.Add(objWayPointRow)
            iWPDDEnd = objWaypointsTable.Rows.Count - 1

            ' Compute the intermediate waypoints parameters (course, distance and total distance) to the next waypoint
            For i = iWPDDStart To iWPDDEnd - 1

                objWayPointRow = objWaypointsTable.Rows(i)
                If i > 0 Then
                    objWayPointRowPrev = objWaypointsTable.Rows(i - 1)
                End If
                objWayPointRowCur = objWaypointsTable.Rows(i + 1)
                ' A latitude marked 999 could not be found by GClat. The next point is then
                ' reached along a rhumb line, using the previous leg's course to the next
                ' longitude, and Rhumb4 fills in its latitude.
                If objWayPointRowCur("WPLat") = 999.0 Then

                    ' The latitude could not be computed: use the previous course to find it
                    If i > 0 Then
                        objWayPointRow("NextWPCrs") = objWayPointRowPrev("NextWPCrs")
                    Else
                        sErrMsg = "Unable to compute intermediate latitude(s) close to the equator."
                        GoTo SuiteCalcs
                    End If

                    objWayPointRowCur("WPLat") = 0.0
                    ' Rhumb4 writes its latitude and distance back into these row items by
                    ' reference. Its distance search starts from the value stored here, so both
                    ' are reset to 0 first.
                    objWayPointRow("NextWPDist") = 0.0
                    If Rhumb4(objWayPointRow("WPLat"), objWayPointRow("WPLong"), objWayPointRow("NextWPCrs"), objWayPointRowCur("WPLong"), _
                              objWayPointRowCur("WPLat"), objWayPointRow("NextWPDist"), sErrMsg, dFlatCoef, dSemiDiam) Then
                        objWayPointRowCur("WPsLat") = clsUI.Lat_Out(CDbl(objWayPointRowCur("WPLat")))

                    Else
                        sErrMsg = "Unable to compute intermediate latitude(s) close to the equator. " & sErrMsg
                        GoTo SuiteCalcs
                    End If

                Else
                    objWayPointRow("NextWPCrs") = 0.0
                    objWayPointRow("NextWPDist") = 0.0
                    If Not Rhumb1(objWayPointRow("WPLat"), objWayPointRow("WPLong"), objWayPointRowCur("WPLat"), objWayPointRowCur("WPLong"), _
                              objWayPointRow("NextWPCrs"), objWayPointRow("NextWPDist"), sErrMsg, dFlatCoef, dSemiDiam) Then
                        sErrMsg = "Unable to compute course and distance between intermediate waypoints."
                        GoTo SuiteCalcs
                    End If
                End If

                ' Two consecutive rows exactly at the vertex latitude (GClat returns Lv itself
                ' there) mean the leg between them runs along the vertex parallel. Its course is
                ' therefore forced to due East or West.
                If i > iWPDDStart AndAlso objWayPointRowPrev("WPLat") = Lv AndAlso objWayPointRow("WPLat") = Lv Then
                    objWayPointRowPrev("NextWPCrs") = IIf(Pos_g1g2(Gd, Ga) = G2EastG1, 90.0, 270.0)
                End If
                If i > 0 Then
                    objWayPointRow("TotalGoneDist") = objWayPointRowPrev("TotalGoneDist") + objWayPointRowPrev("NextWPDist")
                Else
                    objWayPointRow("TotalGoneDist") = 0.0
                End If

' A GoTo to this label skips the running total for the current row only. The loop goes on, and the
' function still returns True, with the message left in sErrMsg.
SuiteCalcs:
            Next

            ' Insert the remaining information into the last waypoint
            objWayPointRow = objWaypointsTable.Rows(iWPDDEnd)
            objWayPointRowPrev = objWaypointsTable.Rows(iWPDDEnd - 1)
            ' The last row gets its running total here, because the loop stops one row short of
            ' it.
            objWayPointRow("TotalGoneDist") = objWayPointRowPrev("TotalGoneDist") + objWayPointRowPrev("NextWPDist")
            GCstep = True
        Catch ex As System.Exception
            sErrMsg = "GC intermediate waypoints routine (GCstep) error: " & ex.Message
            GCstep = False
        End Try

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GCdist
    ' * PURPOSE: Function to compute the great circle distance between 2 positions
    ' *
    ' * FORMAL PARAMETERS: La -> Latitude of the starting point of the great circle arc
    ' *                    Ga -> Longitude of the starting point of the great circle arc
    ' *                    Lb -> Latitude of the ending point of the great circle arc
    ' *                    Gb -> Longitude of the ending point of the great circle arc
    ' *                    Lv, Gv -> Vertex position
    ' *                    FlatCoef -> Flat coefficient = semi major axis / (semi major axis - semi minor axis)
    ' *                    SemiDiam -> Semi major axis
    ' *
    ' * DESCRIPTION: The spherical arc is corrected for the flattening of the ellipsoid.
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function GCdist(ByVal La As Double, ByVal Ga As Double, ByVal Lb As Double, ByVal Gb As Double, _
                           ByVal Lv As Double, ByVal Gv As Double) As Double

        GCdist = GCdist(La, Ga, Lb, Gb, Lv, Gv, 298.257223560493, 3443.918466522678)

    End Function

    Public Function GCdist(ByVal La As Double, ByVal Ga As Double, ByVal Lb As Double, ByVal Gb As Double, _
                           ByVal Lv As Double, ByVal Gv As Double, _
                           ByVal FlatCoef As Double, ByVal SemiDiam As Double) As Double

        Dim dFlatInv As Double         ' Invert Flat coeff for code readability
        Dim dDiffLat, dDiffLng As Double       ' Half differences in latitude and longitude
        Dim dLatMid As Double       ' Middle latitude
        Dim dArcRad As Double    ' Arc in radians
        Dim d_arc_best As Double     ' Arc in minutes
        Dim dr_a As Double
        Dim dCorr_sphe As Double     ' Correction for the ellipsoid
        Dim dDiamMax As Double
        Dim dMedian As Double

        If IsLatEqual(La, Lb) And IsLngEqual(Ga, Gb) Then
            GCdist = 0
            Exit Function
        End If

        ' 180 * 60 / PI gives the minutes of arc in one radian.
        dDiamMax = 3437.7467707849396      'Minutes of arc in one radian
        dFlatInv = 1 / FlatCoef    'Invert of the flattening
        dDiffLat = (Lb - La) / 2 * clsMath.DR              'Half-difference
        If Abs(dDiffLat) < clsMath.Zero Then dDiffLat = Sign(dDiffLat) * 0.000000001     'No complete convergence when difference Lat is 0
        dLatMid = (La + Lb) / 2 * clsMath.DR    'Half-sum
        If Abs(dLatMid) < clsMath.Zero Then dLatMid = clsMath.Zero
        dDiffLng = clsMath.Mod180(Gb - Ga) / 2 * clsMath.DR
        If Abs(dDiffLng) < clsMath.Zero Then dDiffLng = clsMath.Zero

        ' dMedian and dr_a come from Napier's analogies: the half-sum and half-difference of the
        ' triangle angles at the two positions.
        dMedian = Abs(Atan(Cos(dDiffLat) / Sin(dLatMid) / Tan(dDiffLng)))
        dr_a = Abs(Atan(Sin(dDiffLat) / Cos(dLatMid) / Tan(dDiffLng)))

        ' Spherical arc
        d_arc_best = 6875.493541569878 * Abs(Atan(Cos(dMedian) / Cos(dr_a) / Tan(dLatMid)))
        dArcRad = d_arc_best / dDiamMax

        ' Correction for the ellipsoid
        dCorr_sphe = dDiamMax * dFlatInv / 2 * (3 * Sin(dArcRad) - dArcRad) _
                    * (Sin(dLatMid) ^ 2 * Cos(dDiffLat) ^ 2) / Cos(dArcRad / 2) ^ 2 _
                    - dDiamMax * dFlatInv / 2 * (3 * Sin(dArcRad) + dArcRad) _
                    * (Cos(dLatMid) ^ 2 * Sin(dDiffLat) ^ 2) / Sin(dArcRad / 2) ^ 2

        d_arc_best = d_arc_best + dCorr_sphe

        ' Minutes of arc are scaled to the units of SemiDiam. For example, 3437.7468 minutes (one
        ' radian) becomes 3443.918 with the WGS84 value.
        GCdist = d_arc_best * SemiDiam / dDiamMax

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Mu
    ' * PURPOSE: Computes the longitude scale factor of the great circle from a numerical integration
    ' * FORMAL PARAMETERS: Lo -> Latitude (in radians)
    ' *                    Lov -> Latitude of the Vertex (in radians)
    ' *
    ' * GLOBAL VARIABLES INVOLVED:
    ' *     - mdFctOneEp2 -> 1 - square of the eccentricity, set by the caller
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Private Function FctMu(ByVal x As Double) As Double

        FctMu = Sqrt((mdFctOneEp2 * mdFctOneEp2 + Tan(mdFctLatVx) ^ 2 * Cos(x) ^ 2) / (mdFctOneEp2 + Tan(mdFctLatVx) ^ 2 * Cos(x) ^ 2))

    End Function

    Public Function Mu(ByVal Lo As Double, ByVal Lov As Double) As Double

        Dim dMu4_mer As Double

        ' Latitude beyond the vertex
        If Abs(Lo) > Abs(Lov) Then
            Mu = Lambda(Lov, Lov)
            Exit Function

        ' Lo = Lov ------------------------------------------------------------
        ElseIf Abs(Lo) = Abs(Lov) Then
            Mu = Lambda(Lo, Lov)
            Exit Function
        End If

        ' Numerical integration
        dMu4_mer = clsMath.Arccos(Tan(Lo) / Tan(Lov))
        mdFctLatVx = Lov
        Mu = clsMath.NumInteg(AddressOf FctMu, 0, dMu4_mer) / dMu4_mer
        Mu = 1 / Mu

    End Function

    Dim mdFctOneEp2, mdFctLatVx As Double

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Lambda
    ' * PURPOSE: Computes the longitude scale factor of the great circle from a numerical integration
    ' * FORMAL PARAMETERS: Lo -> Latitude (in radians)
    ' *                    Lov -> Latitude of the Vertex (in radians)
    ' *
    ' * GLOBAL VARIABLES INVOLVED:
    ' *     - mdFctOneEp2 -> 1 - square of the eccentricity, set by the caller
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Private Function FctLambda(ByVal x As Double) As Double

        FctLambda = Sqrt((mdFctOneEp2 * mdFctOneEp2 + Tan(mdFctLatVx) ^ 2 * Sin(x) ^ 2) / (mdFctOneEp2 + Tan(mdFctLatVx) ^ 2 * Sin(x) ^ 2))

    End Function
    Public Function Lambda(ByVal Lo As Double, ByVal Lov As Double) As Double
        Dim dLamb4_mer As Double

        ' Numerical integration
        dLamb4_mer = clsMath.Arcsin(Tan(Lo) / Tan(Lov))
        mdFctLatVx = Lov
        Lambda = clsMath.NumInteg(AddressOf FctLambda, 0, dLamb4_mer) / dLamb4_mer
        Lambda = 1 / Lambda

    End Function

    Dim mdFctBt As Double
    Dim mdFctBetaLast, mdFctLambdaLast As Double

    ' --------------------------------------------------------
    ' * ROUTINE NAME: FctBeta
    ' * PURPOSE: Longitude difference residual used to find the great circle parameter Beta
    ' * FORMAL PARAMETERS: x -> Trial value of Beta
    ' *
    ' * GLOBAL VARIABLES INVOLVED:
    ' *     - mdFctLat1, mdFctLat2 -> Tangents of the colatitudes of the departure and arrival positions
    ' *     - mdFctLng1, mdFctLng2 -> Longitudes of the departure and arrival positions
    ' *     - mdFctLngVx -> Longitude of the vertex
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Private Function FctBeta(ByVal x As Double) As Double

        ' Outside |x| <= tangent of either colatitude, Arccos is undefined. The last value plus
        ' 1E-13 is returned so the search still gets a number.
        If Abs(x / mdFctLat2) <= 1 And Abs(x / mdFctLat1) <= 1 Then
            mdFctBetaLast = clsMath.Mod180(mdFctLng2 - mdFctLng1 - clsMath.RD * Pos_g1g2(mdFctLngVx, mdFctLng2) _
                * (clsMath.Arccos(x / mdFctLat2) - mdFctEp2 * x / Sqrt(1 + x * x) _
                * Atan(Sqrt((mdFctLat2 * mdFctLat2 - x * x) / (1 + x * x)))) _
                + clsMath.RD * Pos_g1g2(mdFctLngVx, mdFctLng1) _
                * (clsMath.Arccos(x / mdFctLat1) - mdFctEp2 * x / Sqrt(1 + x * x) _
                * Atan(Sqrt((mdFctLat1 * mdFctLat1 - x * x) / (1 + x * x)))))

            FctBeta = mdFctBetaLast
        Else
            FctBeta = mdFctBetaLast + 0.0000000000001
        End If

    End Function

    ''' <summary>
    ''' mdFctEp2 holds e^2/2, not e^2; for WGS84 it is 0.0033472. mdFctOneEp2 holds 1 - e^2.
    ''' </summary>
    Dim mdFctLngVx As Double
    Dim mdFctEp2 As Double

    ' Vertex system: the great circle passes through both positions (same side of the equator)
    Private Function FctVertexGv(ByVal i As Short, ByRef v_X() As Double) As Double

        Select Case i
            Case 1
                Return Tan(v_X(1)) * Cos(Mu(mdFctLat1, v_X(1)) * (v_X(2) - mdFctLng1)) - Tan(mdFctLat1)
            Case 2
                Return Tan(v_X(1)) * Cos(Mu(mdFctLat2, v_X(1)) * (v_X(2) - mdFctLng2)) - Tan(mdFctLat2)
        End Select

    End Function

    ' Vertex system using the longitude of the equator crossing
    Private Function FctVertexGknot(ByVal i As Short, ByRef v_X() As Double) As Double

        Select Case i
            Case 1
                Return Tan(v_X(1)) * Sin(Lambda(mdFctLat1, v_X(1)) * (mdFctLng1 - v_X(2))) - Tan(mdFctLat1)
            Case 2
                Return Tan(v_X(1)) * Sin(Lambda(mdFctLat2, v_X(1)) * (mdFctLng2 - v_X(2))) - Tan(mdFctLat2)
        End Select

    End Function

    ' Vertex system with the departure beyond the opposite vertex
    Private Function FctVertexGknotGv(ByVal i As Short, ByRef v_X() As Double) As Double

        Select Case i
            Case 1
                Return Tan(v_X(1)) * Cos(Mu(mdFctLat1, v_X(1)) * (mdFctLng1 - v_X(2) - PI / Mu(v_X(1), v_X(1)))) - Tan(mdFctLat1)
            Case 2
                Return Tan(v_X(1)) * Cos(Mu(mdFctLat2, v_X(1)) * (v_X(2) - mdFctLng2)) - Tan(mdFctLat2)
        End Select

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GCvertex
    ' * PURPOSE: Computes the great circle Vertex latitude and longitude between 2 positions
    ' *
    ' * FORMAL PARAMETERS: L1 -> Latitude (in Decimal Degrees) of the first position
    ' *                    G1 -> Longitude (in Decimal Degrees) of the first position
    ' *                    L2 -> Latitude (in Decimal Degrees) of the second position
    ' *                    G2 -> Longitude (in Decimal Degrees) of the second position
    ' *                    Lv -> Latitude (in Decimal Degrees) of the Vertex.
    ' *                    Gv -> Longitude (in Decimal Degrees) of the Vertex.
    ' *                    Beta -> Great circle parameter used by GClat
    ' *                    DistV -> Distance from the first position to the Vertex (-1 if the Vertex is not between the positions)
    ' *                    FlatCoef -> Flattening coefficient
    ' *                    SemiDiam -> Semi major axis
    ' *
    ' * DESCRIPTION: A spherical estimate of the vertex is refined on the ellipsoid by a root search on Beta;
    ' *              if that search fails, a non linear system is solved for the vertex.
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Sub GCvertex(ByVal L1 As Double, ByVal G1 As Double, ByVal L2 As Double, ByVal G2 As Double, _
                        ByRef Lv As Double, ByRef Gv As Double, ByRef Beta As Double, ByRef DistV As Double)


        GCvertex(L1, G1, L2, G2, Lv, Gv, Beta, DistV, 298.257223560493, 3443.918466522678)

    End Sub

    Public Sub GCvertex(ByVal L1 As Double, ByVal G1 As Double, ByVal L2 As Double, ByVal G2 As Double, _
                        ByRef Lv As Double, ByRef Gv As Double, _
                        ByRef Beta As Double, ByRef DistV As Double, _
                        ByVal FlatCoef As Double, ByVal SemiDiam As Double)

        Dim dDiffLng, dDiffLat, dLatMid, dMedian, dr_a As Double
        Dim dLatPlus90, dGv90, dTanCoLat1, dTanCoLat2 As Double
        Dim bBetaError As Boolean
        Dim sErrMsg As String = ""
        Dim dParamsVertexModel(2) As Double

        ' Identical positions have no vertex. DistV = -1 tells the caller that no vertex lies
        ' between them.
        If IsLatEqual(L1, L2) And IsLngEqual(G1, G2) Then
            Lv = 0
            Gv = 0
            Beta = 0
            DistV = -1
            Exit Sub
        End If

        ' Compute the Earth eccentricity from the flattening coefficient of the ellipsoid
        '  SQRT(2/FlatCoef - 1/FlatCoef^2)
        mdFctEp2 = Sqrt(2 / FlatCoef - 1 / FlatCoef / FlatCoef)
        If mdFctEp2 < clsMath.Zero Then mdFctEp2 = 0
        mdFctEp2 = mdFctEp2 * mdFctEp2 / 2
        mdFctOneEp2 = 1 - mdFctEp2 * 2

        ' Compute difference in longitude and latitude.
        dDiffLat = (L2 - L1) / 2 * clsMath.DR              'Half-difference
        If Abs(dDiffLat) < clsMath.Zero Then dDiffLat = Sign(dDiffLat) * 0.000000001     'No complete convergence when difference Lat is 0
        dLatMid = (L1 + L2) / 2 * clsMath.DR    'Half-sum
        If Abs(dLatMid) < clsMath.Zero Then dLatMid = clsMath.Zero
        dDiffLng = clsMath.Mod180(G2 - G1) / 2 * clsMath.DR
        If Abs(dDiffLng) < clsMath.Zero Then dDiffLng = clsMath.Zero

        ' Spherical estimate of the vertex
        dMedian = Abs(Atan(Cos(dDiffLat) / Sin(dLatMid) / Tan(dDiffLng)))
        dr_a = Abs(Atan(Sin(dDiffLat) / Cos(dLatMid) / Tan(dDiffLng)))

        dLatPlus90 = dMedian + dr_a * CDbl(IIf(Abs(L1) > Abs(L2), 1.0, -1.0))
        ' Spherical Clairaut relation: cos(latV) = cos(L1) * sin(angle at the track). The sign
        ' comes from the position farther from the equator.
        Lv = Abs(clsMath.Arccos(Cos(L1 * clsMath.DR) * Sin(dLatPlus90))) * CDbl(IIf(Abs(L1) > Abs(L2), Sign(L1), Sign(L2)))
        ' From tan(L1) = tan(latV) cos(dLong), the vertex lies toward G2 when the angle is under
        ' 90 degrees and away from it otherwise.
        dDiffLng = Abs(clsMath.Arccos(Tan(L1 * clsMath.DR) / Tan(Lv)) * clsMath.RD) * CDbl(IIf(dLatPlus90 < PI / 2, Pos_g1g2(G1, G2), Pos_g1g2(G2, G1)))
        Lv = Lv * clsMath.RD
        Gv = clsMath.Mod180(G1 + dDiffLng)
        ' This is 90 degrees of longitude from the vertex, which is the spherical equator
        ' crossing.
        dGv90 = clsMath.Mod180(Gv + Pos_g1g2(Gv, G1) * 90)

        ' Geocentric latitudes of the extremity points
        ' ------------------------------------------------------------
        L1 = GeocentricLat(L1, FlatCoef)   'Geocentric latitude (in degrees)
        L2 = GeocentricLat(L2, FlatCoef)   'Geocentric latitude (in degrees)
        ' Sign(0) is 0, which would make the colatitude tangent 0 and FctBeta divide by it.
        If L1 = 0 Then L1 = 0.0000001
        If L2 = 0 Then L2 = 0.0000001

        ' Tangents of the colatitudes and first estimate of Beta
        dTanCoLat1 = Tan((90 * Sign(L1) - L1) * clsMath.DR)
        dTanCoLat2 = Tan((90 * Sign(L2) - L2) * clsMath.DR)
        Beta = dTanCoLat1 * Cos(clsMath.DR * clsMath.Mod180(Pos_g1g2(Gv, G1) * (G1 - Gv)))

        mdFctLat1 = dTanCoLat1
        mdFctLat2 = dTanCoLat2
        mdFctLng1 = G1
        mdFctLng2 = G2
        mdFctLngVx = Gv

        ' Only a coefficient of exactly 1.0E+100 skips the ellipsoidal refinement. A value such as
        ' 1001 still refines, even though the rhumb-line routines treat anything above 1000 as a
        ' sphere.
        If FlatCoef <> 1.0E+100 Then
            ' The search is unbounded and not periodic, with up to 750 iterations. Only on failure
            ' is the nonlinear system used.
            Beta = clsMath.RootAuto(AddressOf FctBeta, Beta, 0.001, Double.MinValue, _
                            Double.MaxValue, False, 1.0E-08, 750, False, bBetaError, sErrMsg)
            If bBetaError Then
                ' The root search failed: solve a non linear system for the vertex
                mdFctLat1 = L1 * clsMath.DR         'Geocentric latitude (in radians)
                mdFctLat2 = L2 * clsMath.DR         'Geocentric latitude (in radians)
                mdFctLng1 = G1 * clsMath.DR
                mdFctLng2 = G2 * clsMath.DR
                ' This is the longitude span from the vertex to the equator crossing, 90 on a
                ' sphere.
                Dim dPeriod As Double = 90 / (Lambda(Lv * clsMath.DR, Lv * clsMath.DR))

                If Sign(L1) = Sign(L2) Then
                    ' Only indices 1 and 2 of the parameter array are used.
                    dParamsVertexModel(1) = Lv * clsMath.DR
                    dParamsVertexModel(2) = Gv * clsMath.DR

                    clsMath.NonlinearSys(AddressOf FctVertexGv, dParamsVertexModel)

                ElseIf Pos_g1g2(clsMath.Mod180(dGv90 - dPeriod), G1) = G2EastG1 And Pos_g1g2(clsMath.Mod180(dGv90 + dPeriod), G1) = G2WestG1 And _
                       Pos_g1g2(clsMath.Mod180(dGv90 - dPeriod), G2) = G2EastG1 And Pos_g1g2(clsMath.Mod180(dGv90 + dPeriod), G2) = G2WestG1 Then

                    dParamsVertexModel(1) = Abs(Lv) * Sign(dGv90) * clsMath.DR
                    dParamsVertexModel(2) = dGv90 * clsMath.DR

                    clsMath.NonlinearSys(AddressOf FctVertexGknot, dParamsVertexModel)

                Else
                    dParamsVertexModel(1) = Lv * clsMath.DR
                    dParamsVertexModel(2) = Gv * clsMath.DR

                    clsMath.NonlinearSys(AddressOf FctVertexGknotGv, dParamsVertexModel)
                End If

                Lv = Abs(dParamsVertexModel(1))
                ' Beta is rebuilt as tan(90 - |latV|), signed by the hemisphere of the position
                ' farther from the equator.
                Beta = Tan(PI / 2 - Lv) * CDbl(IIf(Abs(L1) > Abs(L2), Sign(L1), Sign(L2)))

            End If
        End If

        ' The vertex longitude is taken from Beta, using the same expression as FctBeta, including
        ' the e^2/2 correction term.
        Gv = clsMath.Mod180(G1 - clsMath.RD * Pos_g1g2(Gv, G1) _
            * (clsMath.Arccos(Beta / dTanCoLat1) - mdFctEp2 * Beta / Sqrt(1 + Beta * Beta) _
            * Atan(Sqrt((dTanCoLat1 * dTanCoLat1 - Beta * Beta) / (1 + Beta * Beta)))))

        ' Geocentric Vertex Latitude from Beta
        Lv = 90 * Sign(Beta) - clsMath.RD * Atan(Beta)

        ' Convert Geocentric Vertex latitude to Geodetic Vertex latitude
        Lv = GeodeticLat(Lv, FlatCoef)
        ' The vertex lies between the positions when it is on G2's side of G1 and on G1's side of
        ' G2.
        If Pos_g1g2(G1, G2) = Pos_g1g2(G1, Gv) And Pos_g1g2(G2, G1) = Pos_g1g2(G2, Gv) Then
            ' L1 was made geocentric above, so it is converted back for the distance.
            DistV = GCdist(GeodeticLat(L1, FlatCoef), G1, Lv, Gv, Lv, Gv, FlatCoef, SemiDiam)
        Else
            DistV = -1
        End If
    End Sub

    ' --------------------------------------------------------
    ' * ROUTINE NAME: LambdaParam
    ' * PURPOSE: Longitude difference residual used by GClat to find the latitude parameter at a given longitude
    ' *
    ' * FORMAL PARAMETERS: x -> Trial value of the tangent of the colatitude
    ' *
    ' * GLOBAL VARIABLES INVOLVED:
    ' *     - mdFctBt -> Beta of the great circle
    ' *     - mdFctLng1 -> Longitude for which the latitude is searched
    ' *     - mdFctLngVx -> Longitude of the vertex
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Private Function LambdaParam(ByVal x As Double) As Double

        ' x = 0 would divide Beta by zero, so the last value nudged by 1E-13 is returned instead.
        If x = 0 Then
            LambdaParam = mdFctLambdaLast + 0.0000000000001
        Else
            If Abs(mdFctBt / x) <= 1 Then
                mdFctLambdaLast = clsMath.Mod180(mdFctLng1 - mdFctLngVx - clsMath.RD * Pos_g1g2(mdFctLngVx, mdFctLng1) * (clsMath.Arccos(mdFctBt / x) - mdFctEp2 * mdFctBt / Sqrt(1 + mdFctBt * mdFctBt) _
                    * Atan(Sqrt((x * x - mdFctBt * mdFctBt) / (1 + mdFctBt * mdFctBt)))))
                LambdaParam = mdFctLambdaLast
            Else
                LambdaParam = mdFctLambdaLast + 0.0000000000001
            End If
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GClat
    ' * PURPOSE: Computes the great circle latitude at a given longitude
    ' *
    ' * FORMAL PARAMETERS: Gi -> Longitude (in Decimal Degrees) for which we'd like to compute the latitude
    ' *                    Lv -> Latitude (in Decimal Degrees) of the Vertex.
    ' *                    Gv -> Longitude (in Decimal Degrees) of the Vertex.
    ' *                    Beta -> Great circle parameter computed by GCvertex
    ' *                    GClatError -> True if the latitude could not be computed
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function GClat(ByVal Gi As Double, ByVal Lv As Object, ByVal Gv As Double, ByVal Beta As Double, ByRef GClatError As Boolean) As Double

        ' -999 asks the full overload for no course.
        Dim dCRS As Double = -999

        GClat = GClat(Gi, Lv, Gv, Beta, 298.257223560493, 0.0, 0.0, dCRS, GClatError)

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GClat
    ' * PURPOSE: Computes the great circle latitude at a given longitude
    ' *
    ' * FORMAL PARAMETERS: Gi -> Longitude (in Decimal Degrees) for which we'd like to compute the latitude
    ' *                    Lv -> Latitude (in Decimal Degrees) of the Vertex.
    ' *                    Gv -> Longitude (in Decimal Degrees) of the Vertex.
    ' *                    Beta -> Great circle parameter computed by GCvertex
    ' *                    FlatCoef -> Flat coefficient (Flat coefficient = SemiDiam / (SemiDiam - DiamMin))
    ' *                    G1 -> Longitude of the departure position
    ' *                    G2 -> Longitude of the arrival position
    ' *                    dCRS -> If not -999 on input, returns the great circle course at the computed position
    ' *                            (Clockwise from North - between 0 and 360 degree)
    ' *                    GClatError -> True if the latitude could not be computed
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function GClat(ByVal Gi As Double, ByVal Lv As Object, ByVal Gv As Double, ByVal Beta As Double, _
                          ByVal FlatCoef As Double, ByVal G1 As Double, ByVal G2 As Double, ByRef dCRS As Double, _
                          ByRef GClatError As Boolean) As Double

        Dim dEp, dLatRad, dLng_x180, dLatGC, dPeriod180 As Double
        Dim dTanCoLat, dStartStep, dLngG2, dLngG2Temp, dLatG2, dCrsG2 As Double
        Dim bErrCRS As Boolean
        Dim sErrMsg As String = ""

        GClatError = False

        ' Earth eccentricity
        dEp = Sqrt(2 / FlatCoef - 1 / FlatCoef / FlatCoef)
        If dEp < clsMath.Zero Then dEp = 0
        mdFctEp2 = dEp * dEp / 2
        mdFctOneEp2 = 1 - dEp * dEp

        ' Spherical estimate of the latitude
        dLatRad = GeocentricLat(CDbl(Lv), FlatCoef) * clsMath.DR      'Converts latitude in radians
        dLng_x180 = clsMath.Mod180(Gv - Gi) * clsMath.DR      'Diff longitude in radians
        ' Spherical estimate: tan(lat) = cos(dLong from vertex) * tan(latV). For example, latV 45
        ' at dLong 60 gives atan(0.5) = 26.57 degrees.
        dLatGC = Abs(clsMath.RD * Atan(Cos(dLng_x180) * Tan(dLatRad)))
        dPeriod180 = 90 / Lambda(dLatRad, dLatRad)

        ' Within one period on either side of the vertex, the point is in the vertex's hemisphere.
        If Pos_g1g2(clsMath.Mod180(Gv - dPeriod180), Gi) = G2EastG1 And Pos_g1g2(clsMath.Mod180(Gv + dPeriod180), Gi) = G2WestG1 Then
            dLatGC = dLatGC * Sign(Lv)      'Same hemisphere as the vertex
        Else
            dLatGC = dLatGC * -Sign(Lv)      'Opposite hemisphere
        End If
        ' Within 0.0003 degree of the vertex latitude, the point is taken as the vertex. The
        ' course is then due East or West and the input Lv is returned.
        If Abs(dLatGC - dLatRad * clsMath.RD) < 0.0003 Then
            dCRS = CDbl(IIf(Pos_g1g2(G1, G2) = G2EastG1, 90.0, 270.0))
            Return CDbl(Lv)
        End If

        If Abs(dLatGC) < clsMath.Zero Then dLatGC = clsMath.Zero     'To avoid a division by 0
        ' Tangent of the colatitude
        dTanCoLat = Tan((90 * Sign(dLatGC) - dLatGC) * clsMath.DR)

        ' Refinement on the ellipsoid
        If FlatCoef <> 1.0E+100 Then
            mdFctLng1 = Gi
            mdFctLngVx = Gv
            mdFctBt = Beta
            ' The tangent of the colatitude grows without bound toward the equator, so the
            ' starting step is scaled with it there.
            If Abs(dTanCoLat) < 28 Then
                dStartStep = 0.01
            ElseIf Abs(dTanCoLat) < 57 Then
                dStartStep = Abs(0.5 * dTanCoLat)
            Else
                dStartStep = Abs(3 * dTanCoLat)
            End If

            'syntax: RootAuto(fct, StartX, Step, FctRangeMin, FctRangeMax, bIsPeriodic, [Optional] Eps_Nume, [Optional] MaxIter, [Optional] bRedoAutoOnEpsError)
            dTanCoLat = clsMath.RootAuto(AddressOf LambdaParam, dTanCoLat, dStartStep, -1.0E+10, 1.0E+10, True, 1.0E-08, 500, False, GClatError, sErrMsg)
            ' On failure, GClatError is set and 0 is returned. GCstep then marks the row with 999.
            If GClatError Then
                Return 0.0
            End If

            ' Latitude of the Great-Circle
            dLatGC = 90 * Sign(dTanCoLat) - clsMath.RD * Atan(dTanCoLat)

        End If

        ' Geodetic Latitude of the Great-Circle
        dLatGC = GeodeticLat(dLatGC, FlatCoef)

        If dCRS <> -999 Then    'Course of the great circle at the computed position
            ' This gives the acute course angle from Beta and the local colatitude tangent, with
            ' the e^2/2 factor. The quadrant is resolved below.
            dCRS = Abs(clsMath.RD * Atan(Beta * Sqrt((dTanCoLat * dTanCoLat + 1) / (dTanCoLat * dTanCoLat - Beta * Beta)) _
                * (1 - mdFctEp2 * dTanCoLat * dTanCoLat / (1 + dTanCoLat * dTanCoLat))))
            ' A step of 0.00027777 degree, about 1/3600, toward G2 gives a second point for the
            ' direction.
            dLngG2 = 0.00027777 * Pos_g1g2(G1, G2)
            dLngG2Temp = clsMath.Mod180(Gi + dLngG2)
            ' -999 makes the nested call skip its own course, so the recursion stops after one
            ' level.
            dCrsG2 = -999
            dLatG2 = GClat(dLngG2Temp, Lv, Gv, Beta, FlatCoef, 0, 0, dCrsG2, bErrCRS)
            dCRS = Quadr_Azim(dCRS, dLatGC, Gi, dLatG2, dLngG2Temp)
        End If

        Return dLatGC

    End Function


    ' --------------------------------------------------------
    ' * ROUTINE NAME: NoriesMP
    ' * PURPOSE: Computes the meridional parts (in minutes) of a latitude using a series expansion
    ' *
    ' * FORMAL PARAMETERS:
    ' *                    Lat -> Latitude (in Decimal Degrees) for which the meridional parts are computed
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function NoriesMP(ByVal Lat As Double) As Double

        Dim dDiamMax As Double = 3437.7467707849396      'Minutes of arc in one radian
        Dim EpSphe As Double
        Dim dFlat As Double = 0.003407561378664163
        EpSphe = Sqrt(2 * dFlat - dFlat * dFlat)    'Eccentricity
        Lat = Lat * clsMath.DR

        ' Log(10) * Log10(t) is ln(t). The series in e^2 is subtracted from the spherical term. At
        ' latitude 60 this gives about 4527.35 - 20.26 - 0.03 = 4507 minutes.
        Return dDiamMax * Log(10) * Log10(Tan(PI / 4 + Lat / 2)) _
                - dDiamMax * EpSphe * EpSphe * Sin(Lat) _
                - dDiamMax * EpSphe ^ 4 / 3 * Sin(Lat) ^ 3 _
                - dDiamMax * EpSphe ^ 6 / 5 * Sin(Lat) ^ 5

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: IsLatEqual
    ' * PURPOSE: Determines if two latitudes are equal (within 0.00008 degree) or not
    ' *
    ' * FORMAL PARAMETERS:
    ' *                    dL1 -> First latitude (in Decimal Degrees)
    ' *                    dL2 -> Second latitude (in Decimal Degrees)
    ' *
    ' * RETURN VALUE: Boolean -> True if the latitudes are equal
    ' *                       -> False if the latitudes are not equal
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function IsLatEqual(ByVal dL1 As Double, ByVal dL2 As Double) As Boolean

        Const LAT_IS_EQUAL = 0.00004

        ' In VB, And binds before Or. Latitudes of the same sign must be within 0.00008 of each
        ' other, or both must be within 0.00004 of the equator. For example, 0.00005 and -0.00002
        ' are not equal.
        If Sign(dL1) = Sign(dL2) And Abs(dL1 - dL2) < LAT_IS_EQUAL * 2 Or _
           Abs(dL1) < LAT_IS_EQUAL And Abs(dL2) < LAT_IS_EQUAL Then
            IsLatEqual = True
        Else
            IsLatEqual = False
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: IsLngEqual
    ' * PURPOSE: Determines if two longitudes are equal (within 0.00008 degree) or not
    ' *
    ' * FORMAL PARAMETERS:
    ' *                    dG1 -> First longitude (in Decimal Degrees)
    ' *                    dG2 -> Second longitude (in Decimal Degrees)
    ' *
    ' * RETURN VALUE: Boolean -> True if the longitudes are equal
    ' *                       -> False if the longitudes are not equal
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function IsLngEqual(ByVal dG1 As Double, ByVal dG2 As Double) As Boolean

        Const LNG_IS_EQUAL = 0.00004

        dG1 = Long_Conv(dG1)
        dG2 = Long_Conv(dG2)

        ' The second test catches a wrap around 0/360. For example, -0.00001 becomes 359.99999
        ' against 0.
        If Abs(dG1 - dG2) < LNG_IS_EQUAL * 2 Or _
           Abs(dG1 - dG2) > 360 - LNG_IS_EQUAL * 2 Then
            IsLngEqual = True
        Else
            IsLngEqual = False
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: IsCrossing180thMeridian
    ' * PURPOSE: Checks if two longitudes lie on either side of the meridian 180 /-180 degrees
    ' *
    ' * FORMAL PARAMETERS: G1 -> Given longitude for the arrival position
    ' *                    G2 -> Computed longitude of the arrival position
    ' *
    ' * RETURN VALUE: Boolean -> True if the longitudes have opposite signs and are less than 180 degrees apart
    ' *                          after conversion
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function IsCrossing180thMeridian(ByVal G1 As Double, ByVal G2 As Double) As Boolean

        ' 179 and -179 become 179 and 181, which are 2 apart, so the result is True. 10 and -10
        ' become 10 and 350, which are 340 apart, so the result is False.
        If Sign(G1) = Sign(G2) OrElse _
           Not Abs(Long_Conv(G1) - Long_Conv(G2)) < 180 Then
            Return False
        Else
            Return True
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Long_Conv
    ' * PURPOSE: Function to convert a longitude for comparisons: negative values get 360 degrees added,
    ' *          values above 180 degrees get 360 degrees subtracted
    ' *
    ' * FORMAL PARAMETERS:
    ' *                    dLng -> Longitude (in Decimal Degrees)
    ' *
    ' * RETURN VALUE: Double -> Converted longitude value (in Decimal Degrees)
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function Long_Conv(ByVal dLng As Double) As Double

        ' Negative longitudes move to 180..360, while values above 180 move to negative. The
        ' result is only meant for comparisons.
        If dLng < 0 Then
            Return dLng + 360
        ElseIf dLng > 180 Then
            Return dLng - 360
        Else
            Return dLng
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Quadr_Azim
    ' * PURPOSE: Function to convert the course to a value in the range from 0 to 360 degrees according to the quadrant
    ' *          of the target relative to the departure
    ' *
    ' * FORMAL PARAMTERS: dCRS -> Course (in Decimal Degrees)
    ' *                   dL1 -> Latitude (in Decimal Degrees) of the departure position
    ' *                   dG1 -> Longitude (in Decimal Degrees) of the departure position
    ' *                   dL2 -> Latitude (in Decimal Degrees) of the target position
    ' *                   dG2 -> Longitude (in Decimal Degrees) of the target position
    ' *
    ' * RETURN VALUE: Double -> Converted course value (in Decimal Degrees) located within the range from 0 to 360 Degrees
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function Quadr_Azim(ByVal dCRS As Double, ByVal dL1 As Double, ByVal dG1 As Double, _
                        ByVal dL2 As Double, ByVal dG2 As Double) As Double

        dCRS = Abs(dCRS)
        Dim Quad As Integer

        ' Equal latitudes count as southward and equal longitudes as westward.
        If dL2 - dL1 > 0 Then
            Quad = 1      'Into the North
        Else
            Quad = 3      'Into the South
        End If

        If clsMath.Mod180(dG2 - dG1) > 0 Then   'Into the East
            Quad = Quad + 1
        End If

        Select Case Quad
            Case 1
                Return 360 - dCRS
            Case 2
                Return dCRS
            Case 3
                Return 180 + dCRS
            Case 4
                Return 180 - dCRS
        End Select

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: Pos_g1g2
    ' * PURPOSE: Finds the direction of the second longitude relative to the first longitude
    ' * FORMAL PARAMETERS: dG1 -> Longitude (in Decimal Degrees) of the first position
    '                      dG2 -> Longitude (in Decimal Degrees) of the second position
    '
    ' * RETURN VALUE: 1 if the second longitude is East of the first one, -1 otherwise
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function Pos_g1g2(ByVal dG1 As Double, ByVal dG2 As Double) As Integer

        dG1 = clsMath.Mod360(dG1)
        dG2 = clsMath.Mod360(dG2)

        ' If Mod360 gives 350 and 10, dG2 becomes 370, which lies within 180 East of 350, so the
        ' result is East.
        If dG1 > 180 And dG1 - dG2 > 180 Then
            dG2 = dG2 + 360
        End If

        ' Equal longitudes, or longitudes exactly 180 apart, return -1.
        If dG2 > dG1 And dG2 < dG1 + 180 Then
            Return G2EastG1
        Else
            Return G2WestG1
        End If

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GeodeticLat
    ' * PURPOSE: Function to compute from the Geocentric latitude, the Geodetic latitude
    ' *
    ' * FORMAL PARAMETERS: l -> Latitude (in Decimal Degrees)
    ' *                    FlatCoef -> Flattening coefficient of the ellipsoid
    ' *
    ' * RETURN VALUE: Double -> Geodetic latitude (in Decimal Degrees)
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function GeodeticLat(ByVal l As Double) As Double

        Return GeodeticLat(l, 298.257223560493)

    End Function

    Public Function GeodeticLat(ByVal l As Double, ByVal FlatCoef As Double) As Double

        Dim Ep As Double

        ' Compute the Earth eccentricity from the Flattening coefficient of the ellipsoid
        '  SQRT(2/FlatCoef - 1/FlatCoef^2)
        Ep = Sqrt(2 / FlatCoef - 1 / FlatCoef / FlatCoef)
        If Ep < clsMath.Zero Then Ep = 0

        ' tan(geodetic) = tan(geocentric)/(1 - e^2). With e = 0 the latitude is unchanged.
        Return Atan(Tan(l * clsMath.DR) / (1 - Ep * Ep)) * clsMath.RD

    End Function

    ' --------------------------------------------------------
    ' * ROUTINE NAME: GeocentricLat
    ' * PURPOSE: Function to compute from the Geodetic latitude, the Geocentric latitude
    ' *
    ' * FORMAL PARAMTERS: l -> Latitude (in Decimal Degrees)
    ' *                   FlatCoef -> Flattening coefficient of the ellipsoid
    ' *
    ' * RETURN VALUE: Double -> Geocentric latitude (in Decimal Degrees)
    ' *
    ' * END PURPOSE: Function ends.
    ' --------------------------------------------------------
    Public Function GeocentricLat(ByVal l As Double) As Double

        Return GeocentricLat(l, 298.257223560493)

    End Function

    Public Function GeocentricLat(ByVal l As Double, ByVal FlatCoef As Double) As Double

        Dim Ep As Double

        ' Compute the Earth eccentricity from the Flattening coefficient of the ellipsoid
        '  SQRT(2/FlatCoef - 1/FlatCoef^2)
        Ep = Sqrt(2 / FlatCoef - 1 / FlatCoef / FlatCoef)
        If Ep < clsMath.Zero Then Ep = 0

        ' tan(geocentric) = (1 - e^2) tan(geodetic). For WGS84, 45 degrees gives about 44.81.
        Return Atan(Tan(l * clsMath.DR) * (1 - Ep * Ep)) * clsMath.RD

    End Function

End Class
