''' <summary>
''' Positions as text (clsUI). The masks use the culture's decimal separator, so the culture
''' is fixed. "DMT" values are degrees and minutes packed as DD.MMm: 01°12'.5 is 1.125.
''' </summary>
<TestFixture, SetCulture("en-US")>
Public Class UITests

    <Test>
    Public Sub LatOutAndLongOut_FormatDegreesMinutesAndHemisphere()
        ' 1.2083333° = 1° 12.5'; 103.85° = 103° 51'.
        Assert.AreEqual("01°12'.5 N", clsUI.Lat_Out(1.2083333))
        Assert.AreEqual("01°12'.50 S", clsUI.Lat_Out(-1.2083333, 2))
        Assert.AreEqual("103°51'.0 E", clsUI.Long_Out(103.85))
        Assert.AreEqual("000°30'.0 W", clsUI.Long_Out(-0.5))
        ' Above 180 counts as 0-360 east.
        Assert.AreEqual("010°00'.0 W", clsUI.Long_Out(350))
        ' 59.9994' rounds up into the next degree.
        Assert.AreEqual("13°00'.0 N", clsUI.Lat_Out(12.99999))
    End Sub

    <Test>
    Public Sub InMask_ReadsPackedOrDecimalDegreesWithTheirSign()
        Assert.AreEqual(1.125, clsUI.Lat_InMask("01°12'.5 N", True), 0.000000001)
        Assert.AreEqual(-1.2083333, clsUI.Lat_InMask("01°12'.5 S", False), 0.0000001)
        Assert.AreEqual(1.025, clsUI.Lat_InMask("1°2'.5N", True), 0.000000001)
        Assert.AreEqual(103.85, clsUI.Long_InMask("103°51'.0 E", False, False), 0.000000001)
        ' West: negative, or 360 less the value when longitudes run 0-360 east (349.5° = 349°30').
        Assert.AreEqual(-10.3, clsUI.Long_InMask("010°30'.0 W", False, True), 0.000000001)
        Assert.AreEqual(349.5, clsUI.Long_InMask("010°30'.0 W", True, False), 0.000000001)
        Assert.AreEqual(349.3, clsUI.Long_InMask("010°30'.0 W", True, True), 0.000000001)
        ' What Lat_Out writes reads back to a tenth of a minute.
        Assert.AreEqual(-33.8765, clsUI.Lat_InMask(clsUI.Lat_Out(-33.8765), False), 0.1 / 120)
        Assert.AreEqual(-151.2093, clsUI.Long_InMask(clsUI.Long_Out(-151.2093), False, False), 0.1 / 120)
    End Sub

    <Test>
    Public Sub InMask_Returns999_998Or997ForBadInput()
        ' 999: no hemisphere letter, or text that is no position.
        Assert.AreEqual(999.0, clsUI.Lat_InMask("01°12'.5", True))
        Assert.AreEqual(999.0, clsUI.Lat_InMask("abc N", True))
        Assert.AreEqual(999.0, clsUI.Long_InMask("103°51'.0 N", False, True))
        ' 998: minutes over 59.
        Assert.AreEqual(998.0, clsUI.Lat_InMask("01°65'.0 N", True))
        Assert.AreEqual(998.0, clsUI.Long_InMask("103°60'.0 E", False, False))
        ' 997: beyond 90 of latitude or 180 of longitude.
        Assert.AreEqual(997.0, clsUI.Lat_InMask("90°00'.1 S", True))
        Assert.AreEqual(997.0, clsUI.Long_InMask("181°00'.0 E", False, True))
        Assert.AreEqual(-180.0, clsUI.Long_InMask("180°00'.0 W", False, False))
    End Sub

End Class
