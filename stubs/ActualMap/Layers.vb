' Stand-in for the ActualMap map renderer (a plain GDI+ replacement, not the maker's library):
' positions, point sets, layers, the map's shapes and the identify results. X is longitude, Y latitude,
' both in decimal degrees.

Namespace ActualMap

    Public Class Point
        Public Sub New(ByVal dX As Double, ByVal dY As Double)
            X = dX : Y = dY
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
    End Class

    ''' <summary>
    ''' The vertices of a line.
    ''' </summary>
    Public Class Points
        Friend ReadOnly Items As New List(Of Point)

        Public Sub New(ByVal eShapeType As ShapeType)
        End Sub

        Public Sub Add(ByVal dX As Double, ByVal dY As Double)
            Items.Add(New Point(dX, dY))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As Point
            Get
                Return Items(iIndex)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Labelled points that become a point layer.
    ''' </summary>
    Public Class DynamicPoints
        Friend ReadOnly Locations As New List(Of Point)
        Friend ReadOnly Labels As New List(Of String)

        Public Sub New(ByVal eLayerType As LayerType)
        End Sub

        Public Sub Add(ByVal dX As Double, ByVal dY As Double, ByVal sLabel As String)
            Locations.Add(New Point(dX, dY)) : Labels.Add(sLabel)
        End Sub
    End Class

    ''' <summary>
    ''' A layer of the map: a chart image (drawn as a blank placeholder over its extent) or a point layer.
    ''' </summary>
    Public Class Layer
        Private mobjImageExtent As RectangleF
        'Nothing for a chart image
        Friend ReadOnly DynamicPoints As DynamicPoints

        Friend Sub New(ByVal objImageExtent As RectangleF)
            mobjImageExtent = objImageExtent
        End Sub

        Friend Sub New(ByVal objPoints As DynamicPoints)
            DynamicPoints = objPoints
        End Sub

        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property Opacity As Double = 1
        Public Property CoordinateSystem As CoordSystem
        Public Property ShowLabels As Boolean
        Public ReadOnly Property Symbol As New Symbol
        Public ReadOnly Property LabelFont As New Font("Arial", 10)

        ''' <summary>
        ''' West, south, width and height in degrees.
        ''' </summary>
        Friend Function Extent() As RectangleF
            If DynamicPoints Is Nothing Then Return mobjImageExtent
            Dim dWest As Double = DynamicPoints.Locations.Min(Function(o) o.X)
            Dim dSouth As Double = DynamicPoints.Locations.Min(Function(o) o.Y)
            Return New RectangleF(CSng(dWest), CSng(dSouth), CSng(DynamicPoints.Locations.Max(Function(o) o.X) - dWest), CSng(DynamicPoints.Locations.Max(Function(o) o.Y) - dSouth))
        End Function
    End Class

    ''' <summary>
    ''' A line on the map with its label.
    ''' </summary>
    Public Class MapShape
        Friend ReadOnly Points As Points

        Friend Sub New(ByVal objPoints As Points)
            Points = objPoints
        End Sub

        Public ReadOnly Property Symbol As New Symbol
        Public Property Font As New Font("Arial", 10)
        Public Property Label As String = ""
    End Class

    ''' <summary>
    ''' The map's own shapes, drawn above its layers.
    ''' </summary>
    Public Class DynamicLayer
        Private ReadOnly mobjMap As Windows.Map
        Friend ReadOnly Shapes As New List(Of MapShape)

        Friend Sub New(ByVal objMap As Windows.Map)
            mobjMap = objMap
        End Sub

        Public Sub Clear()
            Shapes.Clear()
        End Sub

        Public Function Add(ByVal objPoints As Points) As MapShape
            Add = New MapShape(objPoints)
            Shapes.Add(Add)
        End Function

        ''' <summary>
        ''' The shape whose line passes nearest the point, within the tolerance in pixels; Nothing when none does.
        ''' </summary>
        Public Function Identify(ByVal objPoint As Point, ByVal iTolerance As Integer) As MapShape
            Dim objAt As PointF = mobjMap.ToScreen(objPoint, mobjMap.Width, mobjMap.Height)
            Dim dNearest As Double = iTolerance
            Identify = Nothing
            For Each objShape As MapShape In Shapes
                For i As Integer = 1 To objShape.Points.Count - 1
                    Dim objA As PointF = mobjMap.ToScreen(objShape.Points(i - 1), mobjMap.Width, mobjMap.Height)
                    Dim objB As PointF = mobjMap.ToScreen(objShape.Points(i), mobjMap.Width, mobjMap.Height)
                    ' Distance to the segment: the foot of the perpendicular, kept between its ends
                    Dim dX As Double = objB.X - objA.X, dY As Double = objB.Y - objA.Y
                    Dim dT As Double = If(dX = 0 AndAlso dY = 0, 0, ((objAt.X - objA.X) * dX + (objAt.Y - objA.Y) * dY) / (dX * dX + dY * dY))
                    dT = Math.Max(0, Math.Min(1, dT))
                    Dim dPixels As Double = Math.Sqrt((objA.X + dT * dX - objAt.X) ^ 2 + (objA.Y + dT * dY - objAt.Y) ^ 2)
                    If dPixels <= dNearest Then dNearest = dPixels : Identify = objShape
                Next
            Next
        End Function
    End Class

    ''' <summary>
    ''' Records found by Map.Identify, nearest first; the first field is the point's label.
    ''' </summary>
    Public Class Recordset
        Private ReadOnly msLabels As List(Of String)
        Private miRecord As Integer

        Friend Sub New(ByVal sLabels As List(Of String))
            msLabels = sLabels
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return miRecord >= msLabels.Count
            End Get
        End Property

        Public Sub MoveFirst()
            miRecord = 0
        End Sub

        Public ReadOnly Property Fields As String()
            Get
                Return New String() {msLabels(miRecord)}
            End Get
        End Property
    End Class

End Namespace
