' Stand-in for the ActualMap map renderer (a plain GDI+ replacement, not the maker's library):
' fonts, symbols, the scale bar's settings, the licence key call and the enumerations the chart screen uses.

Namespace ActualMap

    Public Enum CoordSystem
        WGS1984
    End Enum

    Public Enum MeasureUnit
        Degree
        NauticalMile
    End Enum

    Public Enum SmoothingMode
        HighSpeed
        HighQuality
    End Enum

    Public Enum FontQuality
        Standard
    End Enum

    Public Enum UnitSystem
        Metric
    End Enum

    Public Enum TextAlign
        MiddleLeft
    End Enum

    Public Enum ScaleBarPosition
        BottomCenter
    End Enum

    Public Enum FillStyle
        Transparent
    End Enum

    Public Enum LineStyle
        Solid
    End Enum

    Public Enum PointStyle
        Circle
        Square
        Diamond
        PentagonStar
    End Enum

    Public Enum LayerType
        [Default]
    End Enum

    Public Enum ShapeType
        [Line]
    End Enum

    ''' <summary>
    ''' The stand-in needs no licence: the key the program sets is taken and not checked.
    ''' </summary>
    Public Class License
        Public Shared Sub SetLicenseKey(ByVal sKey As String)
        End Sub
    End Class

    ''' <summary>
    ''' A label font; Size is in points, Outline draws a halo in OutlineColor around the letters.
    ''' </summary>
    Public Class Font
        Public Sub New(ByVal sName As String, ByVal dSize As Double)
            Name = sName : Size = dSize
        End Sub

        Public Property Name As String
        Public Property Size As Double
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        Public Property StrikeThrough As Boolean
        Public Property Color As Color = Color.Black
        Public Property Outline As Boolean
        Public Property OutlineColor As Color = Color.White
        Public Property Alignment As TextAlign
        Public Property Charset As Integer
    End Class

    ''' <summary>
    ''' How a point or a line is drawn: Size is the point symbol's width or the line's width in pixels.
    ''' </summary>
    Public Class Symbol
        Public Property Size As Integer = 1
        Public Property PointStyle As PointStyle
        Public Property FillColor As Color = Color.White
        Public Property LineColor As Color = Color.Black
        Public Property LineStyle As LineStyle
        Public Property FillStyle As FillStyle
        Public Property InnerColor As Color
        Public Property TransparentColor As Color
        Public Property Bitmap As String = ""
    End Class

    ''' <summary>
    ''' The scale bar's settings. The program hides the scale bar, so the stand-in keeps them and draws none.
    ''' </summary>
    Public Class ScaleBar
        Public Property Visible As Boolean
        Public Property BarUnit As UnitSystem
        Public Property Position As ScaleBarPosition
        Public Property MaxWidth As Integer
        Public Property FeetString As String
        Public Property KilometersString As String
        Public Property MetersString As String
        Public Property MilesString As String
        Public ReadOnly Property Font As New Font("Arial", 12)
        Public ReadOnly Property Symbol As New Symbol
    End Class

End Namespace
