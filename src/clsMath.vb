Imports System.Math

Public Class clsMath

    ' --- Math Constants
    Public Const PI2 As Double = PI / 2
    Public Const PI4 As Double = PI / 4
    Public Const DR As Double = PI / 180
    Public Const RD As Double = 180 / PI
    ''' <summary>
    ''' Tolerance used to snap results that differ from 0, or from a full period, only by rounding.
    ''' </summary>
    Public Const Zero As Double = 0.00000000001
    Public Const ZeroAngle As Double = 0.00008

    ' --- Mathematical Functions

    Public Shared Function poly(ByVal x As Double, ByVal degree As Short, ByRef coeffs As Double()) As Double
        ' Description:  Calculate the polynomials  coeffs(0) + coeffs(1)*x + coeffs(2)*x^2 + ...
        ' Parameters:   x: (input) Argument of the polynomial
        '               degree: (input) Degree of the polynomial >= 0.  
        '               coeffs: (input) The coeficients from 0 to degree. Empty elements are considered to be 0.
        ' Returns:      The polynomial value.
        Dim i As Short
        Dim Ret As Double = 0
        For i = 0 To degree
            ' Coeffs needs at least degree + 1 elements. A negative degree skips the loop and
            ' returns 0. Example: coeffs {1, 2, 3}, x = 2, degree 2 gives 1 + 4 + 12 = 17.
            Ret += coeffs(i) * x ^ i
        Next i
        Return Ret
    End Function

    Public Shared Function Modulo(ByVal x As Double, ByVal y As Double) As Double
        ' Description:  Eliminate a multiple of Y, to have a value whose absolute value is below |y| and with the same sign as X. 
        ' Parameters:   x (input) Value to transform into the correct interval.
        '               y (input) Value defining the width of the output interval.
        ' Returns:      The modulo .
        Dim dF As Double
        Return Modulo(x, y, dF)
    End Function

    Public Shared Function Modulo(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Double
        ' Description:  Same as Modulo(x,y), but the integer number of the modulo is returned in "z".
        '               THE SIGN OF X IS ALWAYS CONSERVED.
        ' Parameters:   x (input) Value to transform into the correct interval.
        '               y (input) Value defining the width of the output interval.
        '               z (output) Value of the modulo. 
        ' Returns:      The modulo .
        If y = 0 Then z = 0 : Return 0
        Dim dIntermedVal As Double = x / y
        ' Get the sign before rounding
        Select Case dIntermedVal
            ' Truncating toward zero keeps the sign of x in the remainder. Example: Modulo(725,
            ' 360) gives z = 2 and 5; Modulo(-725, 360) gives z = -2 and -5.
            Case Is >= 0 : z = Math.Floor(dIntermedVal)
            Case Else : z = Math.Ceiling(dIntermedVal)
        End Select
        ' The modulo
        Dim dModulo As Double = (dIntermedVal - z) * y
        ' A remainder that comes out a hair under y is a full period lost to rounding, so it
        ' counts as 0.
        If Abs(dModulo - y) < clsMath.Zero Then dModulo = 0
        Return dModulo
    End Function

    Public Shared Function Frac(ByVal x As Double) As Double
        ' Description:  Returns the fraction part of the argument : Frac(324.532) = 0.532
        ' Parameters:   x: (input) The argument
        ' Returns:      The fraction.
        Return Modulo(x, 1)
    End Function

    Public Shared Function Mod90(ByVal angle As Double) As Double
        ' Description:  Get the angle value inside the limits [-90, 90].
        ' Parameters:   angle: (input) the angle value in degrees.
        ' Returns:      The angle value inside the limits [-90, 90].
        angle = Modulo(angle, 180)
        ' Folds rather than wraps: 100 gives 90 - 10 = 80, and -100 gives -90 + 10 = -80.
        If Math.Abs(angle) > 90 Then angle = 90 * Math.Sign(angle) - Modulo(angle, 90)
        Return angle
    End Function

    Public Shared Function Mod180(ByVal angle As Double) As Double
        ' Description:  Get the angle value inside the limits [-180, 180[.
        ' Parameters:   angle: (input) the angle value in degrees, radians or any unit.
        ' Returns:      The angle value inside the limits [-180, 180[ (same unit as the input).
        angle = Modulo(angle, 360)
        ' Modulo leaves (-360, 360), so one shift of 360 is enough. Example: 190 gives -170 and
        ' -190 gives 170.
        If Math.Abs(angle) > 180 Then angle -= 360 * Math.Sign(angle)
        Return angle
    End Function

    Public Shared Function Mod360(ByVal angle As Double) As Double
        ' Description:  Get the angle value inside the limits [0, 360[.
        ' Parameters:   angle: (input) the angle value in degrees, radians or any unit.
        ' Returns:      The angle value inside the limits [0, 360[ (same unit as the input).
        angle = Modulo(angle, 360)
        If Math.Abs(angle) < clsMath.Zero Then
            angle = 0
        ElseIf angle < 0 Then
            ' Modulo keeps the sign, so negatives are lifted once. Example: -30 gives 330.
            angle += 360
        End If
        Return angle
    End Function


    Public Shared Function X_MinMax(ByVal x As Double, ByVal Range_min As Double, ByVal Range_max As Double, ByVal Closed As Boolean) As Double
        ' Description:  Make sure the value "x" is inside the limits of the interval.
        '               If the interval is closed, then 'x' will loop inside the interval. If not, 'x' will be trunkated to the nearest
        '               limit of the interval.
        ' Parameters:   x (input) Starting value.
        '               Range_min, Range_max (input) The limits of the interval.
        '               Closed (input) Boolean; Is this interval closed ?
        ' Returns:      The value "x" scaled to the limits of the interval.
        Dim dF As Double
        ' The message box is modal and blocks until closed; the caller then gets 0, which can also
        ' be a valid result.
        If Range_min >= Range_max Then MsgBox("Unable to scale your number due to an incorrect range.", MsgBoxStyle.Critical, " Error in mathematical routine") : Return 0
        If Closed = False Then
            If x < Range_min Then
                x = Range_min
            ElseIf x > Range_max Then
                x = Range_max
            End If
        Else
            ' If the Min is 0, just re-calculate the modulo and if < 0 then take the Max
            If Range_min = 0 Then
                ' Example with range [0, 360]: -30 gives -30 + 360 = 330, and 725 gives 5.
                x = Modulo(x, Range_max) + CDbl(IIf(x < 0, Range_max, 0.0))

                ' If the Max is 0, just re-calculate the modulo and if > 0 then take the Min
            ElseIf Range_max = 0 Then
                ' Example with range [-360, 0]: 30 gives 30 - 360 = -330.
                x = Modulo(x, Range_min) + CDbl(IIf(x > 0, Range_min, 0.0))

            Else
                If x < Range_min Then
                    x = Modulo(x, Range_min, dF)
                    x += CDbl(IIf(IsEven(dF), 0.0, IIf(Range_max < Double.MaxValue, Range_max, 0.0)))
                ElseIf x > Range_max Then
                    x = Modulo(x, Range_max, dF)
                    x += CDbl(IIf(IsEven(dF), 0.0, Range_min))
                End If

            End If
        End If

        If Math.Abs(x) < clsMath.Zero Then x = 0
        Return x
    End Function

    Public Shared Function IsEven(ByVal Nbre As Double) As Boolean
        ' Description:  Test if a number is even or odd.
        '               If the number is not integral, return True if the integer part of the number is even.
        ' Parameters:   Nbre (input) The number to test.
        ' Returns:      True if even, False if odd.
        Dim d As Double = Math.Abs(Nbre / 2)
        ' The dF values passed in by X_MinMax are whole numbers from Modulo, so here this is a
        ' plain parity test.
        If d = Math.Floor(d) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function Arcsin(ByVal sinus As Double) As Double
        ' Description:  Arc Sinus function.
        ' Parameters:   Sinus: (input) The sinus.
        ' Returns:      The angle.
        If Abs(sinus) > 1 Then MsgBox("| Argument Sinus |  >  1." & vbCrLf & "Return ± Pi / 2.", MsgBoxStyle.Critical, " Error in Arc Sinus routine") : Return PI2 * Math.Sign(sinus)
        Return Math.Asin(sinus)
    End Function

    Public Shared Function Arccos(ByVal cosinus As Double) As Double
        ' Description:  Arc Cosinus function.
        ' Parameters:   Cosinus: (input) The Cosinus.
        ' Returns:      The angle.
        If Abs(cosinus) > 1 Then MsgBox("| Argument Cosinus |  >  1." & vbCrLf & "Return 0 or Pi.", MsgBoxStyle.Critical, " Error in Arc Cosinus routine") : Return CDbl(IIf(Math.Sign(cosinus) = 1, 0.0, PI))
        Return Math.Acos(cosinus)
    End Function

    ''' <summary>
    ''' Fix truncates toward zero, so 36 hours after T_Ref gives 1 and 36 hours before gives -1.
    ''' </summary>
    Public Shared Function Shift(ByVal T As Date, ByVal T_Ref As Date) As Integer
        ' Description:  Calculates the shift in days between a starting and a end time.
        '               A shift = 0 days if T_Ref and T are both ON or UNDER the same integer JJ time.
        '               Eg: for decrementing time:  If T is UNDER of T_Ref by less than 1 day  then shift = 0.
        '               If T is UNDER of T_Ref by more than 1 day then the shift value will give the number of days below T_Ref.
        ' Parameters:   T: (input) The end time.
        '               T_Ref: (input) The starting time.
        ' Returns:      The shift in days (integer).
        Return CInt(Fix(T.Subtract(T_Ref).TotalDays))
    End Function

    Public Shared Function Fix(ByVal dVal As Double) As Double
        ' Description:  Truncates a value toward zero: down if the Val is positive, otherwise up.
        ' Parameters:   dVal: (input) The value to be fixed.
        ' Returns:      The Fixed value.
        If dVal >= 0 Then Return Math.Floor(dVal)
        Return Math.Ceiling(dVal)
    End Function

    Public Shared Function DD_DMS(ByVal dAngle As Double) As Double
        ' Description:  Transformation from Decimal degrees to Geodesic notation (ddd°mm'ss'').
        ' Parameters:   dAngle: (input) The angle in decimal degree.
        ' Returns:      The angle in geodesic notation (ddd.mmss).
        Dim iD As Double, iM As Double, [iS] As Double, dS As Double, Sgn As Double
        Sgn = Math.Sign(dAngle)
        dAngle = Abs(dAngle)
        iD = Math.Floor(dAngle)
        iM = (dAngle - iD) * 60
        [iS] = Math.Floor(iM)
        ' Example 12.5125: iM = 30.75 minutes, [iS] = 30, and the 0.75 minute (45 seconds) becomes
        ' 0.75 * 0.006 = 0.0045.
        dS = (iM - [iS]) * 0.006
        ' Whole minutes move to the first two decimals: 30 becomes 0.30, so the result is 12.3045
        ' (12°30'45''). The sign is applied only at the end.
        [iS] *= 0.01
        Return (iD + [iS] + dS) * Sgn
    End Function


    Public Shared Function DD_DMT(ByVal dAngle As Double, ByVal iPrecisionMinNrDeci As Integer) As Double
        ' Description:  Transformation from Decimal degrees to Degree-minute-tenth (ddd°mm').
        ' Parameters:   dAngle: (input) The angle in decimal degree.
        '               iPrecisionMinNrDeci: (input) Number of decimals of the minutes, [0, 13]; other values are taken as 13.
        ' Returns:      The angle in degree-minute-thenth.
        If iPrecisionMinNrDeci < 0 Or iPrecisionMinNrDeci > 13 Then iPrecisionMinNrDeci = 13
        Dim iD As Double, iM As Double, Sgn As Double
        Sgn = Math.Sign(dAngle)
        dAngle = Abs(dAngle)
        iD = Math.Floor(dAngle)
        ' Minutes are scaled by 0.01. Example 12.5125: 0.5125 * 0.6 = 0.3075, i.e. 12°30.75'.
        iM = (dAngle - iD) * 0.6
        ' Two extra decimals because minutes sit two places right of the point. Math.Round rounds
        ' a midpoint to even.
        iM = Math.Round(iM, iPrecisionMinNrDeci + 2)
        ' Rounding can reach 60 minutes. Example 12.99999 with 1 decimal: 0.599994 rounds to
        ' 0.600, so the result is 13.0.
        If iM >= 0.6 Then iD += 1 : iM = 0
        Return (iD + iM) * Sgn
    End Function

    Public Shared Function DMS_DD(ByVal angle As Double) As Double
        ' Description:  Transformation from geodesic DDD°MM'SS'' to decimal degrees.
        ' Parameters:   angle: (input)
        ' Returns:      The angle in decimal degree.
        Dim iD As Double, iM As Double
        iD = Fix(angle)
        iM = angle - iD
        angle = iD
        iD = Fix(Math.Round(iM * 100, 9))
        iM = iM * 100 - iD
        ' The remainder is seconds / 100. Example 12.3045: 12 + 30 / 60 + 0.45 / 36 = 12.5125,
        ' since 45 / 3600 = 0.45 / 36. Fix keeps each part's sign, so -12.3045 gives -12.5125.
        Return angle + iD / 60 + iM / 36
    End Function

    Public Shared Function DMT_DD(ByVal angle As Double) As Double
        ' Description:  Transformation from DDD°MM.MM' to decimal degrees.
        ' Parameters:   angle: (input)
        ' Returns:      The angle in decimal degree.
        Dim iD As Double
        iD = Fix(angle)
        angle = angle - iD
        ' Example 12.3075: 12 + 30.75 / 60 = 12.5125.
        Return iD + angle * 100 / 60
    End Function

    Public Shared Function TrigAzi(ByVal angle As Double) As Double
        ' Description:  Transformation from Trigonometric angle to classical navigation azimuth, easier here in 360 format.
        '               Only the sense of rotation is changed from counter clockwise to clockwise, and the origin is changed from the
        '               Right to the Top.
        ' Parameters:   angle: (input)
        ' Returns:      The angle.
        Return clsMath.Mod360(450 - clsMath.Mod360(angle))
    End Function

    Public Shared Function arg(ByVal x As Double, ByVal y As Double) As Double
        ' Description:  Give the angle [0-360[ given x and y.
        '               Needed for the 3 quadrants of the polar (see RecPol2D()), or for the input to PolRec2D().
        '               Use this instead of the corresponding VB.Net function.
        ' Parameters:   x, y: (input) The coordinates in 2D rectangular system, x=horizontal right positive, y=vertical up positive.
        ' Returns:      The angle in degrees.
        If x = 0 And y = 0 Then Return 0
        ' x = 0 makes y / x infinite; Atan then gives ±90, reduced to 90 or 270. Example: arg(-1,
        ' 1) = 180 - 45 = 135, and arg(1, -1) = 315.
        Return clsMath.Mod360(CDbl(IIf(x < 0, 180.0, 0.0)) + Math.Atan(y / x) * clsMath.RD)
    End Function

    Public Shared Function hypot(ByVal x As Double, ByVal y As Double) As Double
        ' Description:  Give the hypothenuse value given the opposed and adjacent values.
        ' Parameters:   x, y: (input) Rectangular coordinates in 2D.
        ' Returns:      The hypotenuse value.
        Dim r As Double, TH As Double
        clsMath.RecPol2D(x, y, r, TH)
        Return r
    End Function

    Public Shared Sub PolRec2D(ByVal r As Double, ByVal TH As Double, ByRef x As Double, ByRef y As Double)
        ' Description:  Transform polar (2D) coordinates to cartesian (2D) coordinates.
        '                                           N
        '                                           ^                      
        '                                           | alpha               /|
        '                                           |                    / |
        '                  West   <-----+-----> East      ->     Y = y  /  | r
        '                                           |                  /   | 
        '                                           | beta            /)b__| 
        '                                           V                        X = x
        '                                           S
        '
        '               dAzimuth = atan (x/y), in radians.
        '
        ' Parameters:   r: (input) The radius (abs value of the polar coordinates vector).
        '               TH: (input) The horizontal angle azimuth (in degrees).
        '               x, y: (output) The 2D rectangular coordinates.
        TH = TrigAzi(TH)
        ' The azimuth is turned into a trigonometric angle first, so x points east and y north.
        ' Example: r = 10, TH = 90 gives x = 10, y = 0.
        x = r * Cos(TH * clsMath.DR)
        y = r * Sin(TH * clsMath.DR)
    End Sub

    Public Shared Sub PolRec2DSpher(ByVal r As Double, ByVal TH As Double, ByRef l As Double, ByRef g As Double)
        ' Description:  Transform polar (2D) coordinates to spherical coordinates.
        '                                           N (North or up)
        '                                           ^                      
        '                                           | alpha               /|
        '                                           |                    / |
        '                  West   <-----+-----> East      ->     Y = y  /  | r
        '                                           |                  /   | 
        '                                           | beta            /)b__| 
        '                                           V                        X = x
        '                                           S (South or down)
        ' Parameters:   r: (input) The radius (abs value of the polar coordinates vector).
        '               TH:  (input) The horizontal angle azimuth (in degrees).
        '               L: (output) The longitude.
        '               G: (output) The latitude.
        g = clsMath.arg(Cos(r * clsMath.DR), Sin(r * clsMath.DR) * Cos(TH * clsMath.DR))
        l = clsMath.RD * clsMath.Arcsin(Sin(r * clsMath.DR) * Sin(TH * clsMath.DR))
    End Sub

    Public Shared Sub RecPol2D(ByVal x As Double, ByVal y As Double, ByRef r As Double, ByRef TH As Double)
        ' Description:  Transform cartesian (2D) coordinates to polar (2D) coordinates.
        ' Parameters:   x: (input) The x coordinate (rectangular).
        '               y: (input) The y coordinate (rectangular).
        '               r: (output) The radius.
        '               TH: (output) The horizontal angle (azimuth).
        If x = 0 And y = 0 Then
            ' The origin has no direction; 0 is returned instead of the value arg() would compute.
            r = 0 : TH = 0
            Exit Sub
        End If
        r = Math.Sqrt(x * x + y * y)
        ' The arg() angle, counter-clockwise from the x axis, is turned into the azimuth, clockwise
        ' from north, as PolRec2D takes it. Example: x = 10, y = 0 gives TH = 90.
        TH = TrigAzi(clsMath.arg(x, y))
    End Sub

    Public Shared Sub PolRec3D(ByVal r As Double, ByVal l As Double, ByVal g As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double)
        ' Description:  Transform polar (3D) coordinates to Cartesian (3D) coordinates.
        '
        '               dLongitude = atan (x/y), in radians.
        '               dLatitude = atan (z / racine (x^2 + y^2)), in radians.
        ' Parameters:   r: (input) The radius ( abs value of the polar coordinates vector ).
        '               l:  (input) The longitude (in degrees).
        '               g:  (input) The latitude (in degrees).
        '               x, y, z: (output) The cartesian coordinates.
        l = l * clsMath.DR : g = g * clsMath.DR
        ' By these formulas l is the angle above the x-y plane (z = r sin l), and g is the angle
        ' in that plane from x toward y.
        x = r * Cos(l) * Cos(g)
        y = r * Cos(l) * Sin(g)
        z = r * Sin(l)
    End Sub

    Public Shared Sub RecPol3D(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByRef r As Double, ByRef l As Double, ByRef g As Double)
        ' Description:  Transform cartesian coordinates to polar coordinates.
        ' Parameters:   x, y, z: (input) The rectangular coordinates.
        '               r: (output) The radius.
        '               l: (output) The longitude (in degrees).
        '               g: (output) The latitude (in degrees).
        If x = 0 And y = 0 And z = 0 Then
            r = 0 : l = 0 : g = 0
            Exit Sub
        End If
        r = Math.Sqrt(x * x + y * y + z * z)
        ' r > 0 here, so z / r lies in [-1, 1] apart from rounding, which Arcsin reports.
        l = clsMath.Arcsin(z / r) * clsMath.RD
        g = clsMath.arg(x, y)
    End Sub

    ' --- Statistics

    Public Shared Function Mean(ByRef v_X() As Double) As Double
        ' Description:  Get the mean value from a list of values.
        ' Parameters:   v_X: (input) the values.
        ' Returns:      The mean value.
        Dim i As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Mean = 0
        For i = iLow To iUp
            Mean += v_X(i)
        Next i
        ' An empty array makes this 0 / 0, so NaN is returned. The + 1.0 forces floating division.
        Mean /= iUp - iLow + 1.0
    End Function

    Public Shared Function MAD(ByRef v_X() As Double) As Double
        ' Description:  Calculates the mean absolute deviation of a list of values. (MAD).
        ' Parameters:   v_X: (input) The values.
        ' Returns:      The MAD value.
        Dim i As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Dim dMean As Double, dTot As Double
        dMean = Mean(v_X)
        dTot = 0
        For i = iLow To iUp
            dTot += Abs(v_X(i) - dMean)
        Next i
        ' Divides by n, the population form.
        Return dTot / (iUp - iLow + 1.0)
    End Function

    Public Shared Function StDev(ByRef v_X() As Double) As Double
        ' Description:  Calculates the standard deviation of a list of values.
        ' Parameters:   v_X: (input) The values.
        ' Returns:      The StDev value.
        Dim i As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Dim dM As Double, dTot As Double
        dM = Mean(v_X)
        dTot = 0
        For i = iLow To iUp
            dTot += (v_X(i) - dM) ^ 2
        Next i
        ' Divides by n - 1, the sample form, so a single value gives 0 / 0 = NaN. Example {2, 4}:
        ' sqrt(2 / 1) = 1.414.
        Return Math.Sqrt(dTot / (iUp - iLow))
    End Function

    '
    ' Function:   Max (Maxi)
    ' Purpose:    Find the greatest value in the array
    ' Arguments:  Array of Doubles
    ' Returns:    The greatest value in the array.
    '
    Public Overloads Shared Function Maxi(ByRef v_X() As Double) As Double
        Dim I As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Dim iPointerMax As Integer = iLow
        For I = iLow + 1 To iUp
            ' Strict comparison keeps the first of equal values. An empty array fails at v_X(0).
            If (v_X(I) > v_X(iPointerMax)) Then iPointerMax = I
        Next I
        Return v_X(iPointerMax)
    End Function
    '
    ' Function:   Min (Mini)
    ' Purpose:    Find the smallest value in the array
    ' Arguments:  Array of Doubles
    ' Returns:    The smallest value in the array.
    '
    Public Overloads Shared Function Mini(ByRef v_X() As Double) As Double
        Dim I As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Dim iPointerMini As Integer = iLow
        For I = iLow + 1 To iUp
            If (v_X(I) < v_X(iPointerMini)) Then iPointerMini = I
        Next I
        Return v_X(iPointerMini)
    End Function


    Public Overloads Shared Function Maxi(ByRef v_X() As Date) As Date
        ' Description:  Finds the Max in a list of date values.
        ' Parameters:   v_X: (input) The values.
        ' Returns:      The max value.
        Dim i As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Dim iPointerMax As Integer = iLow
        For i = iLow + 1 To iUp
            If Date.Compare(v_X(i), v_X(iPointerMax)) > 0 Then iPointerMax = i
        Next i
        Return v_X(iPointerMax)
    End Function

    Public Overloads Shared Function Mini(ByRef v_X() As Date) As Date
        ' Description:  Finds the Min in a list of date values.
        ' Parameters:   v_X: (input) The values.
        ' Returns:      The min value.
        Dim i As Integer
        Dim iLow As Integer = 0
        Dim iUp As Integer = v_X.GetUpperBound(0)
        Dim iPointerMini As Integer = iLow
        For i = iLow + 1 To iUp
            If Date.Compare(v_X(i), v_X(iPointerMini)) < 0 Then iPointerMini = i
        Next i
        Return v_X(iPointerMini)
    End Function

    Public Shared Function MaxiDate(ByRef v_X() As Date) As Date
        ' Description:  Finds the Max in a list of date values.
        ' Parameters:   v_X: (input) The values.
        ' Returns:      The max value.
        Return Maxi(v_X)
    End Function

    Public Shared Function MiniDate(ByRef v_X() As Date) As Date
        ' Description:  Finds the Min in a list of date values.
        ' Parameters:   v_X: (input) The values.
        ' Returns:      The min value.
        Return Mini(v_X)
    End Function

    Public Shared Function MaxiDate(ByRef v_X() As Date, ByVal Low As Integer, ByVal Up As Integer) As Date
        ' Description:  Finds the Max in a list of date values.
        ' Parameters:   v_X: (input) The values.
        '               Low, Up: (input) The low and up indexes of the array
        ' Returns:      The max value.
        Dim i As Integer
        ' Out-of-range bounds return Date.MaxValue instead of throwing. Up < Low returns v_X(Low).
        If Low < 0 Or Up > v_X.GetUpperBound(0) Then Return Date.MaxValue
        Dim iPointerMax As Integer = Low
        For i = Low + 1 To Up
            If Date.Compare(v_X(i), v_X(iPointerMax)) > 0 Then iPointerMax = i
        Next i
        Return v_X(iPointerMax)
    End Function

    Public Shared Function MiniDate(ByRef v_X() As Date, ByVal Low As Integer, ByVal Up As Integer) As Date
        ' Description:  Finds the Min in a list of date values.
        ' Parameters:   v_X: (input) The values.
        '               Low, Up: (input) The low and up indexes of the array
        ' Returns:      The min value.
        Dim i As Integer
        ' Out-of-range bounds return Date.MinValue instead of throwing.
        If Low < 0 Or Up > v_X.GetUpperBound(0) Then Return Date.MinValue
        Dim iPointerMini As Integer = Low
        For i = Low + 1 To Up
            If Date.Compare(v_X(i), v_X(iPointerMini)) < 0 Then iPointerMini = i
        Next i
        Return v_X(iPointerMini)
    End Function

    Public Shared Function ChiSqr2(ByVal Proba As Double) As Double
        ' Each value is -2 ln(1 - Proba), the chi-square quantile for two degrees of freedom.
        ' Example: 0.5 gives 2 ln 2 = 1.38629. Only these exact Double values match; any other
        ' gives -1.
        Select Case Proba
            Case 0.3935 : Return 1.0
            Case 0.5 : Return 1.38629
            Case 0.6826 : Return 2.29518
            Case 0.8647 : Return 4.0
            Case 0.95 : Return 5.99146
            Case 0.9544 : Return 6.1757
            Case 0.99 : Return 9.21034
            Case 0.999 : Return 13.81551
            Case Else : Return -1.0
        End Select
    End Function


    Public Shared Function InterpoLinTable(ByRef f(,) As Double, ByRef KeysLine() As Double, ByRef KeysCol() As Double, ByVal KeyL As Double, ByVal KeyC As Double) As Double
        ' Description:  Gives a linearly interpolated value given the two key values and a two entries table lined with 2 dimensions.
        ' Parameters:   f: (input) 2 dimensions table (2dm).
        '               KeysLine: (input) The first dimension table.
        '               KeysCol: (input) The second dimension table.
        '               KeyL, KeyC: (input) Key values for the tables KeysLine(), KeysCol() respectively.
        ' Returns:      The interpolated value, or 123456789 when a key is outside its table.
        Dim i, iL0, iL1, iC0, iC1, k0, k1, LR, CR As Integer
        Dim fVal0, fVal1 As Double
        iL0 = 0 : iL1 = f.GetUpperBound(0)
        iC0 = 0 : iC1 = f.GetUpperBound(1)
        Dim bOk As Boolean = False, dErr As Double
        ' Get the first index value 
        For i = iL0 To iL1 - 1
            If KeyL = KeysLine(i) Then
                LR = i : k0 = i : bOk = True
            ElseIf KeyL >= KeysLine(i) And KeyL < KeysLine(i + 1) Then
                LR = i : k0 = i + 1 : bOk = True
            End If
        Next
        If KeyL = KeysLine(iL1) Then LR = iL1 : k0 = iL1 : bOk = True
        If Not bOk Then dErr = 123456789
        ' Get the second index value
        bOk = False
        For i = iC0 To iC1 - 1
            If KeyC = KeysCol(i) Then
                CR = i : k1 = i : bOk = True
            ElseIf KeyC >= KeysCol(i) And KeyC < KeysCol(i + 1) Then
                CR = i : k1 = i + 1 : bOk = True
            End If
        Next
        If KeyC = KeysCol(iC1) Then CR = iC1 : k1 = iC1 : bOk = True
        If Not bOk Then dErr = 123456789
        ' A key outside its table gives the error value
        If dErr <> 0 Then Return dErr
        ' Get the 2 temporary interpolated values on the columns
        If CR = k1 Then
            fVal0 = f(LR, CR)
            fVal1 = f(k0, CR)
        Else
            fVal0 = f(LR, CR) + (f(LR, k1) - f(LR, CR)) * (KeyC - KeysCol(CR)) / (KeysCol(k1) - KeysCol(CR))
            fVal1 = f(k0, CR) + (f(k0, k1) - f(k0, CR)) * (KeyC - KeysCol(CR)) / (KeysCol(k1) - KeysCol(CR))
        End If
        ' Get the interpolated value on the line
        If LR = k0 Then Return fVal0
        Return fVal0 + (fVal1 - fVal0) * (KeyL - KeysLine(LR)) / (KeysLine(k0) - KeysLine(LR))
    End Function

    ' --- Array sorting and searching functions

    Public Shared Sub SelectionSort(ByRef Ar() As Double)
        'Sort the array 
        Array.Sort(Ar)
    End Sub

    Public Shared Sub SelectionSort2(ByRef Ar() As Integer, ByRef Ar2() As Integer)
        'Sort the array
        Array.Sort(Ar, Ar2)
    End Sub

    Public Shared Sub SelectionSort4(ByRef Ar() As Double, ByRef Ar2() As Double, ByRef Ar3() As Double, ByRef Ar4() As String)
        Dim iMin, i, L0, L1 As Integer
        Dim dTmp As Double
        Dim sTmp As String
        L0 = Ar.GetUpperBound(0)
        For i = 0 To L0
            iMin = i
            For L1 = i + 1 To L0
                If Ar(L1) < Ar(iMin) Then iMin = L1
            Next
            ' Swapping the same indexes in all four arrays keeps rows aligned. Ar2 to Ar4 need at
            ' least as many elements as Ar. Equal keys may change order.
            If iMin <> i Then
                dTmp = Ar(iMin) : Ar(iMin) = Ar(i) : Ar(i) = dTmp
                dTmp = Ar2(iMin) : Ar2(iMin) = Ar2(i) : Ar2(i) = dTmp
                dTmp = Ar3(iMin) : Ar3(iMin) = Ar3(i) : Ar3(i) = dTmp
                sTmp = Ar4(iMin) : Ar4(iMin) = Ar4(i) : Ar4(i) = sTmp
            End If
        Next
    End Sub

    Public Shared Function BinarySearchString(ByVal SearchString As String, ByRef v_S() As String) As Integer
        ' Description:  Searches a string in a sorted array of strings.
        ' Parameters:   SearchString: (input) The string to find.
        '               v_S: (input) The sorted array.
        ' Returns:      The index of the string, or -1 if not found.
        Dim iIndex As Integer = Array.BinarySearch(v_S, SearchString)
        If iIndex < 0 Then iIndex = -1
        Return iIndex
    End Function


    ' --- Root functions

    Public Delegate Function YfX(ByVal X As Double) As Double

    Public Shared Function Root(ByVal Fct As YfX, ByVal x0 As Double, ByVal x1 As Double) As Double
        Dim bErr As Boolean
        Return Root(Fct, x0, x1, 0.00000001, 100, True, bErr)
    End Function

    Public Shared Function Root(ByVal Fct As YfX, ByVal x0 As Double, ByVal x1 As Double, ByVal Tol As Double) As Double
        Dim bErr As Boolean
        Return Root(Fct, x0, x1, Tol, 100, True, bErr)
    End Function

    ''' <summary>
    ''' A plain Integer literal selects this overload, so Root(f, a, b, 1) means 1 iteration, not a
    ''' tolerance of 1.
    ''' </summary>
    Public Shared Function Root(ByVal Fct As YfX, ByVal x0 As Double, ByVal x1 As Double, ByVal Max_Iter As Integer) As Double
        Dim bErr As Boolean
        Return Root(Fct, x0, x1, 0.00000001, Max_Iter, True, bErr)
    End Function

    Public Shared Function Root(ByVal Fct As YfX, ByVal x0 As Double, ByVal x1 As Double, ByVal Tol As Double, ByVal Max_Iter As Integer) As Double
        Dim bErr As Boolean
        Return Root(Fct, x0, x1, Tol, Max_Iter, True, bErr)
    End Function

    Public Shared Function Root(ByVal Fct As YfX, ByVal x0 As Double, ByVal x1 As Double, ByVal Tol As Double, ByVal Max_Iter As Integer, ByVal DisplayError As Boolean, ByRef RootError As Boolean) As Double
        ' Description:  Finds a root of the function with the secant method, starting from x0 and x1.
        ' Parameters:   Fct: (input) The function.
        '               x0, x1: (input) The starting values.
        '               Tol: (input) The tolerance.
        '               Max_Iter: (input) The maximum number of iterations.
        '               DisplayError: (input) Show a message when the search fails.
        '               RootError: (output) True if the search failed.
        ' Returns:      The root, or 0 on failure.
        RootError = False
        Dim iIter As Integer
        Dim x2 As Double
        Dim y0 As Double = Fct(x0)
        Dim y1 As Double = Fct(x1)
        ' The two starting evaluations count as iterations, so at most Max_Iter - 1 secant steps
        ' run.
        iIter = 2
        Do While iIter <= Max_Iter
            ' Equal values would divide by zero in the secant step; this counts as failure.
            If y1 = y0 Then Exit Do
            x2 = x1 - y1 * (x1 - x0) / (y1 - y0)
            If Math.Abs(x2 - x1) < Tol Then Return x2
            iIter += 1
            x0 = x1 : y0 = y1
            x1 = x2 : y1 = Fct(x2)
        Loop
        If DisplayError Then MsgBox("Root-finding function (Root) failed.", MsgBoxStyle.Exclamation, " Error in mathematical routine")
        RootError = True
        ' 0 is also a possible root; check RootError to tell them apart.
        Return 0
    End Function

    Public Shared Function RootAuto(ByVal Fct As YfX, ByVal x As Double, ByVal Inc As Double) As Double
        Dim bErr As Boolean
        Dim sErr As String = ""
        ' The full Double range with Closed = False means stepping is effectively unbounded.
        Return RootAuto(Fct, x, Inc, Double.MinValue, Double.MaxValue, False, 0.00000001, 100, True, bErr, sErr)
    End Function

    Public Shared Function RootAuto(ByVal Fct As YfX, ByVal x As Double, ByVal Inc As Double, ByVal Range_min As Double, ByVal Range_max As Double, ByVal Closed As Boolean) As Double
        Dim bErr As Boolean
        Dim sErr As String = ""
        Return RootAuto(Fct, x, Inc, Range_min, Range_max, Closed, 0.00000001, 100, True, bErr, sErr)
    End Function

    Public Shared Function RootAuto(ByVal Fct As YfX, ByVal x As Double, ByVal Inc As Double, ByVal Tol As Double, ByVal Max_Iter As Integer) As Double
        Dim bErr As Boolean
        Dim sErr As String = ""
        Return RootAuto(Fct, x, Inc, Double.MinValue, Double.MaxValue, False, Tol, Max_Iter, True, bErr, sErr)
    End Function

    Public Shared Function RootAuto(ByVal Fct As YfX, ByVal x As Double, ByVal Inc As Double, ByVal Range_min As Double, ByVal Range_max As Double, ByVal Closed As Boolean, ByVal Tol As Double, ByVal Max_Iter As Integer, ByVal DisplayError As Boolean, ByRef RootError As Boolean, ByRef sErrMsg As String) As Double
        ' Description:  Brackets a root of the function by stepping from x with the increment Inc, then refines it with Root().
        ' Parameters:   Fct: (input) The function.
        '               x: (input) The starting value.
        '               Inc: (input) The search increment.
        '               Range_min, Range_max, Closed: (input) The interval of the search (see X_MinMax()).
        '               Tol, Max_Iter: (input) See Root().
        '               DisplayError: (input) Report the failure.
        '               RootError: (output) True if the search failed.
        '               sErrMsg: (output) The error message.
        ' Returns:      The root, or 0 on failure.
        RootError = False
        Dim iCount As Integer = 0
        Dim x0, x1 As Double
        ' Finds a pair with f(x0) < 0 <= f(x1) by stepping Inc at a time. Fct is called repeatedly
        ' at the same points, so it must give the same value for the same argument.
        If Fct(x) < 0 Then
            x0 = x
            x1 = X_MinMax(x + Inc, Range_min, Range_max, Closed)
            If Fct(x1) < 0 Then
                ' If the first step did not reduce |f|, the search goes the other way.
                If Math.Abs(Fct(x1)) >= Math.Abs(Fct(x0)) Then Inc = -Inc
                Do
                    iCount += 1
                    x1 = X_MinMax(x1 + Inc, Range_min, Range_max, Closed)
                Loop Until Fct(x1) >= 0 Or iCount > 1500
            End If
        Else
            x1 = x
            x0 = X_MinMax(x - Inc, Range_min, Range_max, Closed)
            If Fct(x0) >= 0 Then
                ' If stepping down lowered f, keep going down; Inc is negated because the loop
                ' adds it.
                If Fct(x0) < Fct(x1) Then Inc = -Inc
                Do
                    iCount += 1
                    x0 = X_MinMax(x0 + Inc, Range_min, Range_max, Closed)
                Loop Until Fct(x0) < 0 Or iCount > 1500
            End If
        End If
        ' About 1500 steps of Inc without a sign change count as failure. Here the message goes
        ' only to sErrMsg.
        If iCount > 1500 Then
            If DisplayError Then sErrMsg = "Root-finding function (RootAuto) failed."
            RootError = True
            Return 0
        End If
        ' Root() is a secant search, so the pair only seeds it and the result may fall outside
        ' [x0, x1].
        Return Root(Fct, x0, x1, Tol, Max_Iter, DisplayError, RootError)
    End Function

    ' --- Integral functions

    Public Shared Function NumInteg(ByVal Fct As YfX, ByVal A1 As Double, ByVal B1 As Double) As Double
        Return NumInteg(Fct, A1, B1, 0.00000001, 100S)
    End Function

    Public Shared Function NumInteg(ByVal Fct As YfX, ByVal A1 As Double, ByVal B1 As Double, ByVal Tol1 As Double, ByVal Max_Level As Short) As Double
        ' Description:  Adaptive Simpson integration of the function between A1 and B1.
        ' Parameters:   Fct: (input) The function.
        '               A1, B1: (input) The limits of the integral.
        '               Tol1: (input) The tolerance.
        '               Max_Level: (input) The maximum subdivision level.
        ' Returns:      The integral value, or 0 on failure.
        Try
            ' The arrays form a stack of pending subintervals, with the top index equal to the
            ' subdivision level. Any exception, including one thrown by Fct, makes the result 0.
            Dim dTol(Max_Level) As Double
            Dim dA(Max_Level) As Double
            Dim dH(Max_Level) As Double
            Dim dS(Max_Level) As Double
            Dim dLev(Max_Level) As Double
            Dim dFA(Max_Level) As Double
            Dim dFB(Max_Level) As Double
            Dim dFC(Max_Level) As Double
            Dim v(8) As Double
            Dim dFD, dFE, dS1, dS2 As Double
            Dim dApp As Double = 0
            Dim i As Short = 1
            dTol(i) = 10 * Tol1
            dA(i) = A1
            dH(i) = (B1 - A1) / 2
            dFA(i) = Fct(A1)
            dFC(i) = Fct(A1 + dH(i))
            dFB(i) = Fct(B1)
            dS(i) = dH(i) * (dFA(i) + 4 * dFC(i) + dFB(i)) / 3
            dLev(i) = 1
            Do While i > 0
                dFD = Fct(dA(i) + dH(i) / 2)
                dFE = Fct(dA(i) + 3 * dH(i) / 2)
                ' dH is the half-width of the current interval, so Simpson on each half is (dH /
                ' 2) / 3 * (...) = dH / 6 * (...).
                dS1 = dH(i) * (dFA(i) + 4 * dFD + dFC(i)) / 6
                dS2 = dH(i) * (dFC(i) + 4 * dFE + dFB(i)) / 6
                ' The top frame is copied into v before popping, because the halves pushed below
                ' reuse slot i and would overwrite it.
                v(1) = dA(i)
                v(2) = dFA(i)
                v(3) = dFC(i)
                v(4) = dFB(i)
                v(5) = dH(i)
                v(6) = dTol(i)
                v(7) = dS(i)
                v(8) = dLev(i)
                i -= 1
                If Math.Abs(dS1 + dS2 - v(7)) < v(6) Then
                    dApp += dS1 + dS2
                Else
                    ' A piece still beyond tolerance at the deepest level fails the whole integral
                    ' with 0, not a partial sum.
                    If v(8) >= Max_Level Then Return 0
                    i += 1
                    dA(i) = v(1) + v(5)
                    dFA(i) = v(3)
                    dFC(i) = dFE
                    dFB(i) = v(4)
                    dH(i) = v(5) / 2
                    ' The tolerance is halved at each split, so the two halves together keep the
                    ' parent's error budget.
                    dTol(i) = v(6) / 2
                    dS(i) = dS2
                    dLev(i) = v(8) + 1
                    i += 1
                    ' The left half is pushed last, so it is refined next. Its width and tolerance
                    ' come from the right half just written in slot i - 1.
                    dA(i) = v(1)
                    dFA(i) = v(2)
                    dFC(i) = dFD
                    dFB(i) = v(3)
                    dH(i) = dH(i - 1)
                    dTol(i) = dTol(i - 1)
                    dS(i) = dS1
                    dLev(i) = dLev(i - 1)
                End If
            Loop
            Return dApp
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Delegate Function ListOfYfX(ByVal FctI As Short, ByRef X As Double()) As Double

    Public Shared Function NonlinearSys(ByVal Fcts As ListOfYfX, ByRef v_X() As Double) As Boolean
        ' The four-argument overload returns a boxed Boolean, hence CBool.
        Return CBool(NonlinearSys(Fcts, v_X, 0.00000001, 150S))
    End Function

    ''' <summary>
    ''' Pass the count as a Short literal (e.g. 150S). A plain Integer such as 150 widens to Double
    ''' and selects the tolerance overload below.
    ''' </summary>
    Public Shared Function NonlinearSys(ByVal Fcts As ListOfYfX, ByRef v_X() As Double, ByVal Max_Iter As Short) As Boolean
        Return CBool(NonlinearSys(Fcts, v_X, 0.00000001, Max_Iter))
    End Function

    Public Shared Function NonlinearSys(ByVal Fcts As ListOfYfX, ByRef v_X() As Double, ByVal Tol As Double) As Boolean
        Return CBool(NonlinearSys(Fcts, v_X, Tol, 150S))
    End Function

    Public Shared Function NonlinearSys(ByVal Fcts As ListOfYfX, ByRef v_X() As Double, ByVal dTol As Double, ByVal iMax_Iter As Short) As Object
        ' Description:  Solves a system of nonlinear equations with Broyden's method.
        ' Parameters:   Fcts: (input) The functions of the system, indexed from 1.
        '               v_X: (input/output) The starting values, then the solution (indexes from 1).
        '               dTol: (input) The tolerance.
        '               iMax_Iter: (input) The maximum number of iterations.
        ' Returns:      True if the system converged.
        Dim i, j, k As Short
        ' Element 0 of v_X is ignored; unknowns and functions are numbered 1 to n.
        Dim n As Short = CShort(v_X.GetUpperBound(0))
        Dim dH As Double
        Dim dStep(n) As Double
        Dim dU(n) As Double
        Dim dY(n) As Double
        Dim dV(n) As Double
        Dim dW(n) As Double
        Dim dZ(n) As Double
        Dim dXt(n) As Double
        Dim mA(n, n) As Double
        Dim mJ(n, n) As Double
        Dim mT(n, n) As Double
        dH = 0.000001
        ' Jacobian by finite differences
        For i = 1 To n
            For j = 1 To n
                For k = 1 To n
                    ' Forward difference: only x(j) moves by dH, so each Jacobian column costs n
                    ' extra calls to Fcts.
                    dXt(k) = v_X(k) + CDbl(IIf(k = j, dH, 0.0))
                Next k
                mJ(i, j) = (Fcts(i, dXt) - Fcts(i, v_X)) / dH
            Next j
            dV(i) = Fcts(i, v_X)
        Next i
        clsMatrix.InvertMatrix(mJ, mA)
        clsMatrix.MultiplyMatrixVector(mA, dV, dStep)
        clsMatrix.MultiplyNumVector(-1.0, dStep, dStep)
        clsMatrix.AddVector(v_X, dStep, v_X)
        k = 1
        Do While k <= iMax_Iter
            clsMatrix.CopyVector(dV, dW)
            For i = 1 To n
                dV(i) = Fcts(i, v_X)
            Next i
            clsMatrix.SubstractVector(dV, dW, dY)
            clsMatrix.MultiplyMatrixVector(mA, dY, dZ)
            clsMatrix.MultiplyNumVector(-1.0, dZ, dZ)
            ' The Broyden update of the inverse Jacobian mA divides by the product of the step
            ' with mA·dY.
            dH = 1 / -clsMatrix.ScalarProduct(dStep, dZ)
            clsMatrix.MultiplyVectorMatrix(dStep, mA, dU)
            clsMatrix.AddVector(dStep, dZ, dXt)
            clsMatrix.MultiplyVectorVector(dXt, dU, mT)
            Dim bErr As Boolean = False
            clsMatrix.MultiplyNumMatrix(dH, mT, mT, bErr)
            clsMatrix.AddMatrix(mA, mT, mA)
            clsMatrix.MultiplyMatrixVector(mA, dV, dStep)
            clsMatrix.MultiplyNumVector(-1.0, dStep, dStep)
            clsMatrix.AddVector(v_X, dStep, v_X)
            ' Convergence is judged on the size of the last step only, not on the residuals in dV.
            If clsMatrix.NormVector(dStep) < dTol Then Return True
            k += 1
        Loop
        Return False
    End Function

End Class
