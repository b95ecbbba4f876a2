''' <summary>
''' Formats latitude and longitude as hemisphere-suffixed degree and minute strings, and parses such
''' masked strings back into numbers. Output scales the clsMath.DD_DMT result by 100 and applies a
''' format mask. Input is split on the degree sign and range-checked, then converted with
''' clsMath.DMT_DD unless the caller asks for the DMT form. Parse failures return the sentinel
''' values 999, 998 or 997 instead of throwing.
''' </summary>
Public Class clsUI

#Region "Application Police Functions"
    Public Shared Function Lat_Out(ByVal Lat As Double) As String
        Return Lat_Out(Lat, 1)
    End Function

    Public Shared Function Lat_Out(ByVal Lat As Double, ByVal iNrDeci As Integer) As String
        Dim sMask As String = "00\°00\'."
        ' PadRight never shortens its input, so an iNrDeci of 0 or 1 both give one decimal digit,
        ' and 3 gives ".000".
        sMask = sMask & "0".PadRight(iNrDeci, "0"c)
        If Lat < 0 Then
            ' The scaled value 1234.5 formats as 12°34'.5, and the sign is carried by the S suffix
            ' instead.
            Return Format(clsMath.DD_DMT(-(Lat), iNrDeci) * 100, sMask) & " S"
        Else
            Return Format(clsMath.DD_DMT(Lat, iNrDeci) * 100, sMask) & " N"
        End If
    End Function

    Public Shared Function Long_Out(ByVal Lng As Double) As String
        Return Long_Out(Lng, 1)
    End Function

    Public Shared Function Long_Out(ByVal Lng As Double, ByVal iNrDeci As Integer) As String
        Dim sMask As String = "000\°00\'."
        sMask = sMask & "0".PadRight(iNrDeci, "0"c)
        ' Values above 180 are read as 0–360 east longitude, so 350 is shown as 10 W.
        If Lng > 180 Then
            Return Format(clsMath.DD_DMT(360 - Lng, iNrDeci) * 100, sMask) & " W"
        End If
        If Lng < 0 Then
            Return Format(clsMath.DD_DMT(-(Lng), iNrDeci) * 100, sMask) & " W"
        End If
        Return Format(clsMath.DD_DMT(Lng, iNrDeci) * 100, sMask) & " E"
    End Function

    Public Shared Function Long_InMask(ByVal sLng As String, ByVal bIsLongE0_360 As Boolean, ByVal bIsLongDMT As Boolean) As Double
        Try
            Dim bIsWest As Boolean
            Dim dret As Double
            Dim sDeg() As String

            sLng = sLng.Trim
            bIsWest = sLng.EndsWith("W", StringComparison.OrdinalIgnoreCase)
            ' 999 marks a missing hemisphere letter and any exception, such as fewer than three
            ' parts after the split.
            If Not (bIsWest OrElse sLng.EndsWith("E", StringComparison.OrdinalIgnoreCase)) Then Return 999.0

            ' Underscores from empty mask places are dropped, and the minutes decimal marker
            ' becomes a second degree sign, so "012°34'.5 W" splits into 012, 34 and "5 W".
            sDeg = sLng.Replace("_", "").Replace("'" & Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, "°").Split("°"c)
            ' Strips the hemisphere letter; a lone one-character part such as "W" is left and
            ' zeroed below.
            If sDeg(2).Length > 1 Then sDeg(2) = sDeg(2).Substring(0, sDeg(2).Length - 1).Trim()
            If Not IsNumeric(sDeg(0)) Then sDeg(0) = "0"
            If Not IsNumeric(sDeg(1)) Then sDeg(1) = "0"
            If Not IsNumeric(sDeg(2)) Then sDeg(2) = "0"
            ' 998 marks minutes above 59, and 997 further down marks degrees beyond the allowed
            ' range.
            If CInt(sDeg(1)) > 59 Then Return 998.0

            ' Degrees plus minutes/100, followed by the fraction digits: 12 + 0.34 + 5·10^-3 =
            ' 12.345.
            dret = CDbl(sDeg(0)) + (CDbl(sDeg(1)) / 100) + (CDbl(sDeg(2)) * (10.0 ^ (-2 - sDeg(2).Length)))
            If dret > 180.0 Then Return 997.0
            If bIsWest Then
                If bIsLongDMT Then
                    ' With bIsLongE0_360, west becomes 360 minus the decimal value, converted back
                    ' with DD_DMT; otherwise the packed value is simply negated.
                    Return CDbl(IIf(bIsLongE0_360, clsMath.DD_DMT(360.0 - clsMath.DMT_DD(dret), 13), -dret))
                Else
                    Return CDbl(IIf(bIsLongE0_360, 360.0 - clsMath.DMT_DD(dret), -clsMath.DMT_DD(dret)))
                End If
            Else
                If bIsLongDMT Then
                    Return dret
                Else
                    Return clsMath.DMT_DD(dret)
                End If
            End If

        Catch ex As Exception
            Return 999.0
        End Try

    End Function

    ''' <summary>
    ''' Parses the same way as Long_InMask, but S gives a negative result and there is no 0–360
    ''' option.
    ''' </summary>
    Public Shared Function Lat_InMask(ByVal sLat As String, ByVal bIsLatDMT As Boolean) As Double
        Try
            Dim bIsSouth As Boolean
            Dim dret As Double
            Dim sDeg() As String

            sLat = sLat.Trim
            bIsSouth = sLat.EndsWith("S", StringComparison.OrdinalIgnoreCase)
            If Not (bIsSouth OrElse sLat.EndsWith("N", StringComparison.OrdinalIgnoreCase)) Then Return 999.0

            sDeg = sLat.Replace("_", "").Replace("'" & Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, "°").Split("°"c)
            If sDeg(2).Length > 1 Then sDeg(2) = sDeg(2).Substring(0, sDeg(2).Length - 1).Trim()
            If Not IsNumeric(sDeg(0)) Then sDeg(0) = "0"
            If Not IsNumeric(sDeg(1)) Then sDeg(1) = "0"
            If Not IsNumeric(sDeg(2)) Then sDeg(2) = "0"
            If CInt(sDeg(1)) > 59 Then Return 998.0

            dret = CDbl(sDeg(0)) + (CDbl(sDeg(1)) / 100) + (CDbl(sDeg(2)) * (10.0 ^ (-2 - sDeg(2).Length)))
            If dret > 90.0 Then Return 997.0
            If bIsSouth Then
                If bIsLatDMT Then
                    Return -dret
                Else
                    Return -clsMath.DMT_DD(dret)
                End If
            Else
                If bIsLatDMT Then
                    Return dret
                Else
                    Return clsMath.DMT_DD(dret)
                End If
            End If

        Catch ex As Exception
            Return 999.0
        End Try

    End Function

#End Region

End Class
