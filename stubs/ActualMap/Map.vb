' Stand-in for the ActualMap map renderer's Windows controls (a plain GDI+ replacement, not the maker's
' library): the map control on a plain longitude/latitude projection with its pan, centre and distance tools,
' and the legend.

Namespace ActualMap.Windows

    Public Enum MapTool
        ZoomIn
        Pan
        Center
        Distance
    End Enum

    Public Class MapScaleChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' The distance tool's line, its last vertex under the pointer, and its length in degrees of arc.
    ''' </summary>
    Public Class DistanceToolEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal dDistance As Double, ByVal objPolyline As Points)
            Distance = dDistance : Polyline = objPolyline
        End Sub

        Public ReadOnly Property Distance As Double
        Public ReadOnly Property Polyline As Points
    End Class

    ''' <summary>
    ''' The program gives the legend no map, so it stays an empty panel.
    ''' </summary>
    Public Class Legend
        Inherits Control

        Public Property IconHeight As Integer
        Public Property IconWidth As Integer
    End Class

    Public Class Map
        Inherits Control

        ' A scale 1:N relates a length on the screen to one on the ground; a degree of arc is 60 nautical miles.
        Private Const mdMetresPerDegree As Double = 60 * 1852
        Private Const mdMetresPerInch As Double = 0.0254

        Private mobjLayers As New List(Of Layer)
        Private mdCenterX As Double, mdCenterY As Double
        Private mdMapScale As Double = 1000000
        'where a pan drag started: the pointer and the centre
        Private mobjPanFrom As System.Drawing.Point
        Private mobjPanCenter As Point
        'the distance tool's clicked vertices and, last, the pointer; Nothing while not measuring
        Private mobjPolyline As Points

        Public Event MapScaleChanged As EventHandler(Of MapScaleChangedEventArgs)
        Public Event DistanceToolMove As EventHandler(Of DistanceToolEventArgs)
        Public Event DistanceToolFinished As EventHandler(Of DistanceToolEventArgs)

        Public Sub New()
            MapShapes = New DynamicLayer(Me)
            DoubleBuffered = True : ResizeRedraw = True
        End Sub

#Region "Properties"
        Public ReadOnly Property MapShapes As DynamicLayer
        Public ReadOnly Property ScaleBar As New ScaleBar
        Public ReadOnly Property ToolShape As New Symbol
        Public Property MapTool As MapTool
        Public Property BorderStyle As BorderStyle
        Public Property PixelPerInch As Integer = 96
        Public Property SmoothingMode As SmoothingMode
        Public Property FontQuality As FontQuality
        Public Property CoordinateSystem As CoordSystem
        Public Property MapUnit As MeasureUnit

        Public Property MapScale As Double
            Get
                Return mdMapScale
            End Get
            Set(ByVal value As Double)
                If value = mdMapScale Then Exit Property
                mdMapScale = value
                Invalidate()
                RaiseEvent MapScaleChanged(Me, New MapScaleChangedEventArgs)
            End Set
        End Property
#End Region

#Region "Layers"
        ''' <summary>
        ''' A chart image. It is not decoded: the placeholder file's last line gives its extent in degrees,
        ''' west south east north. A missing file throws the file error.
        ''' </summary>
        Public Function AddLayer(ByVal sFile As String) As Layer
            Dim dExtent() As Double = IO.File.ReadAllLines(sFile).Last.Split(" "c).Select(Function(s) Val(s)).ToArray
            Return Add(New Layer(New RectangleF(CSng(dExtent(0)), CSng(dExtent(1)), CSng(dExtent(2) - dExtent(0)), CSng(dExtent(3) - dExtent(1)))))
        End Function

        Public Function AddLayer(ByVal objPoints As DynamicPoints) As Layer
            Return Add(New Layer(objPoints))
        End Function

        Private Function Add(ByVal objLayer As Layer) As Layer
            mobjLayers.Add(objLayer)
            ' The first layer brings the view to its place
            If mobjLayers.Count = 1 Then ZoomFull()
            Return objLayer
        End Function

        Public Function GetLayerIndex(ByVal sName As String) As Integer
            Return mobjLayers.FindIndex(Function(o) o.Name = sName)
        End Function

        Public Sub RemoveLayer(ByVal iIndex As Integer)
            mobjLayers.RemoveAt(iIndex)
        End Sub

        ''' <summary>
        ''' The labels of the visible point layers' points within the tolerance in pixels, nearest first.
        ''' </summary>
        Public Function Identify(ByVal objPoint As Point, ByVal iTolerance As Integer) As Recordset
            Dim objAt As PointF = ToScreen(objPoint, Width, Height)
            Dim objFound As New List(Of Tuple(Of Double, String))
            For Each objLayer As Layer In mobjLayers.Where(Function(o) o.Visible AndAlso o.DynamicPoints IsNot Nothing)
                For i As Integer = 0 To objLayer.DynamicPoints.Locations.Count - 1
                    Dim objP As PointF = ToScreen(objLayer.DynamicPoints.Locations(i), Width, Height)
                    Dim dPixels As Double = Math.Sqrt((objP.X - objAt.X) ^ 2 + (objP.Y - objAt.Y) ^ 2)
                    If dPixels <= iTolerance Then objFound.Add(Tuple.Create(dPixels, objLayer.DynamicPoints.Labels(i)))
                Next
            Next
            Return New Recordset(objFound.OrderBy(Function(o) o.Item1).Select(Function(o) o.Item2).ToList)
        End Function
#End Region

#Region "View"
        Private Function PixelsPerDegree() As Double
            Return mdMetresPerDegree * PixelPerInch / (mdMapScale * mdMetresPerInch)
        End Function

        Friend Function ToScreen(ByVal objPoint As Point, ByVal iWidth As Integer, ByVal iHeight As Integer) As PointF
            Return New PointF(CSng(iWidth / 2 + (objPoint.X - mdCenterX) * PixelsPerDegree()), CSng(iHeight / 2 - (objPoint.Y - mdCenterY) * PixelsPerDegree()))
        End Function

        Public Function ToMapPoint(ByVal dX As Double, ByVal dY As Double) As Point
            Return New Point(mdCenterX + (dX - Width / 2) / PixelsPerDegree(), mdCenterY - (dY - Height / 2) / PixelsPerDegree())
        End Function

        Public Sub CenterAt(ByVal objPoint As Point)
            mdCenterX = objPoint.X : mdCenterY = objPoint.Y
            Invalidate()
        End Sub

        ''' <summary>
        ''' Centres on all the layers and takes the scale at which they fill the control.
        ''' </summary>
        Public Sub ZoomFull()
            If mobjLayers.Count = 0 Then Exit Sub
            Dim objExtent As RectangleF = mobjLayers(0).Extent
            For Each objLayer As Layer In mobjLayers
                objExtent = RectangleF.Union(objExtent, objLayer.Extent)
            Next
            CenterAt(New Point(objExtent.X + objExtent.Width / 2, objExtent.Y + objExtent.Height / 2))
            MapScale = mdMetresPerDegree * PixelPerInch / mdMetresPerInch / Math.Min(Width / objExtent.Width, Height / objExtent.Height)
        End Sub

        Public Function GetBitmap(ByVal iWidth As Integer, ByVal iHeight As Integer) As Bitmap
            GetBitmap = New Bitmap(iWidth, iHeight)
            Using g As Graphics = Graphics.FromImage(GetBitmap)
                DrawView(g, iWidth, iHeight)
            End Using
        End Function
#End Region

#Region "Tools"
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim objAt As Point = ToMapPoint(e.X, e.Y)
            Select Case MapTool
                Case MapTool.Pan
                    mobjPanFrom = e.Location : mobjPanCenter = New Point(mdCenterX, mdCenterY)
                Case MapTool.Center
                    If e.Button = MouseButtons.Left Then CenterAt(objAt)
                Case MapTool.Distance
                    If e.Button = MouseButtons.Right Then
                        If mobjPolyline IsNot Nothing Then RaiseEvent DistanceToolFinished(Me, DistanceArgs())
                        mobjPolyline = Nothing
                    Else
                        ' The click fixes the vertex under the pointer and starts the next one
                        If mobjPolyline Is Nothing Then mobjPolyline = New Points(ShapeType.Line) Else mobjPolyline.Items.RemoveAt(mobjPolyline.Count - 1)
                        mobjPolyline.Add(objAt.X, objAt.Y) : mobjPolyline.Add(objAt.X, objAt.Y)
                        RaiseEvent DistanceToolMove(Me, DistanceArgs())
                    End If
                    Invalidate()
            End Select
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If MapTool = MapTool.Pan AndAlso e.Button = MouseButtons.Left Then
                CenterAt(New Point(mobjPanCenter.X - (e.X - mobjPanFrom.X) / PixelsPerDegree(), mobjPanCenter.Y + (e.Y - mobjPanFrom.Y) / PixelsPerDegree()))
            ElseIf MapTool = MapTool.Distance AndAlso mobjPolyline IsNot Nothing Then
                mobjPolyline.Items(mobjPolyline.Count - 1) = ToMapPoint(e.X, e.Y)
                Invalidate()
                RaiseEvent DistanceToolMove(Me, DistanceArgs())
            End If
            MyBase.OnMouseMove(e)
        End Sub

        ''' <summary>
        ''' The distance tool's line and its great-circle length in degrees of arc.
        ''' </summary>
        Private Function DistanceArgs() As DistanceToolEventArgs
            Const dRad As Double = Math.PI / 180
            Dim dDegrees As Double = 0
            For i As Integer = 1 To mobjPolyline.Count - 1
                Dim objA As Point = mobjPolyline(i - 1), objB As Point = mobjPolyline(i)
                Dim dHav As Double = Math.Sin((objB.Y - objA.Y) * dRad / 2) ^ 2 + Math.Cos(objA.Y * dRad) * Math.Cos(objB.Y * dRad) * Math.Sin((objB.X - objA.X) * dRad / 2) ^ 2
                dDegrees += 2 * Math.Asin(Math.Sqrt(dHav)) / dRad
            Next
            Return New DistanceToolEventArgs(dDegrees, mobjPolyline)
        End Function
#End Region

#Region "Drawing"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            DrawView(e.Graphics, Width, Height)
            If BorderStyle <> BorderStyle.None Then ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' Draws the visible layers in their order, the map's shapes and the distance tool's line.
        ''' </summary>
        Private Sub DrawView(ByVal g As Graphics, ByVal iWidth As Integer, ByVal iHeight As Integer)
            g.Clear(BackColor)
            If SmoothingMode = ActualMap.SmoothingMode.HighQuality Then g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim fnToPixels As Func(Of Point, PointF) = Function(o) ToScreen(o, iWidth, iHeight)

            For Each objLayer As Layer In mobjLayers.Where(Function(o) o.Visible)
                Dim iAlpha As Integer = CInt(255 * objLayer.Opacity)
                If objLayer.DynamicPoints Is Nothing Then
                    ' The chart image's blank placeholder
                    Dim objExtent As RectangleF = objLayer.Extent
                    Dim objNW As PointF = fnToPixels(New Point(objExtent.Left, objExtent.Bottom))
                    Dim objSE As PointF = fnToPixels(New Point(objExtent.Right, objExtent.Top))
                    Using objBrush As New SolidBrush(Color.FromArgb(iAlpha, Color.LemonChiffon))
                        g.FillRectangle(objBrush, objNW.X, objNW.Y, objSE.X - objNW.X, objSE.Y - objNW.Y)
                    End Using
                    g.DrawRectangle(Pens.Gray, objNW.X, objNW.Y, objSE.X - objNW.X, objSE.Y - objNW.Y)
                Else
                    For i As Integer = 0 To objLayer.DynamicPoints.Locations.Count - 1
                        Dim objAt As PointF = fnToPixels(objLayer.DynamicPoints.Locations(i))
                        DrawSymbol(g, objLayer.Symbol, objAt, iAlpha)
                        If objLayer.ShowLabels Then DrawLabel(g, objLayer.DynamicPoints.Labels(i), objLayer.LabelFont, New PointF(objAt.X + objLayer.Symbol.Size / 2.0F + 2, objAt.Y), StringAlignment.Near)
                    Next
                End If
            Next

            For Each objShape As MapShape In MapShapes.Shapes
                Dim objLine() As PointF = objShape.Points.Items.Select(fnToPixels).ToArray
                Using objPen As New Pen(objShape.Symbol.LineColor, objShape.Symbol.Size)
                    g.DrawLines(objPen, objLine)
                End Using
                ' The label sits in the middle of the line
                Dim objA As PointF = objLine((objLine.Length - 1) \ 2), objB As PointF = objLine(objLine.Length \ 2)
                DrawLabel(g, objShape.Label, objShape.Font, New PointF((objA.X + objB.X) / 2, (objA.Y + objB.Y) / 2), StringAlignment.Center)
            Next

            If mobjPolyline IsNot Nothing Then
                Using objPen As New Pen(ToolShape.LineColor, 2)
                    g.DrawLines(objPen, mobjPolyline.Items.Select(fnToPixels).ToArray)
                End Using
            End If
        End Sub

        Private Sub DrawSymbol(ByVal g As Graphics, ByVal objSymbol As Symbol, ByVal objAt As PointF, ByVal iAlpha As Integer)
            Dim sngRadius As Single = objSymbol.Size / 2.0F
            Using objPath As New Drawing2D.GraphicsPath, objBrush As New SolidBrush(Color.FromArgb(iAlpha, objSymbol.FillColor)), objPen As New Pen(Color.FromArgb(iAlpha, objSymbol.LineColor))
                Select Case objSymbol.PointStyle
                    Case PointStyle.Square : objPath.AddRectangle(New RectangleF(objAt.X - sngRadius, objAt.Y - sngRadius, 2 * sngRadius, 2 * sngRadius))
                    Case PointStyle.Diamond : objPath.AddPolygon({New PointF(objAt.X, objAt.Y - sngRadius), New PointF(objAt.X + sngRadius, objAt.Y), New PointF(objAt.X, objAt.Y + sngRadius), New PointF(objAt.X - sngRadius, objAt.Y)})
                    Case PointStyle.PentagonStar
                        ' Ten corners from the top, in turn on the outer circle and the inner one
                        objPath.AddPolygon(Enumerable.Range(0, 10).Select(Function(i) New PointF(CSng(objAt.X + If(i Mod 2 = 0, sngRadius, 0.38 * sngRadius) * Math.Sin(i * Math.PI / 5)), CSng(objAt.Y - If(i Mod 2 = 0, sngRadius, 0.38 * sngRadius) * Math.Cos(i * Math.PI / 5)))).ToArray)
                End Select
                g.FillPath(objBrush, objPath) : g.DrawPath(objPen, objPath)
            End Using
        End Sub

        ''' <summary>
        ''' Draws the text centred on the anchor or beginning after it; an outlined font gets a halo first.
        ''' </summary>
        Private Sub DrawLabel(ByVal g As Graphics, ByVal sText As String, ByVal objFont As Font, ByVal objAt As PointF, ByVal eAlign As StringAlignment)
            If String.IsNullOrEmpty(sText) Then Exit Sub
            Dim eStyle As FontStyle = If(objFont.Bold, FontStyle.Bold, FontStyle.Regular)
            Using objSystemFont As New System.Drawing.Font(objFont.Name, CSng(objFont.Size), eStyle), objPath As New Drawing2D.GraphicsPath,
                  objFormat As New StringFormat With {.Alignment = eAlign, .LineAlignment = StringAlignment.Center}
                ' A layout box wide enough for any label, around the anchor or after it
                Dim objBox As New RectangleF(If(eAlign = StringAlignment.Center, objAt.X - 1000, objAt.X), objAt.Y - 100, 2000, 200)
                objPath.AddString(sText, objSystemFont.FontFamily, CInt(eStyle), CSng(objFont.Size * PixelPerInch / 72), objBox, objFormat)
                If objFont.Outline Then
                    Using objPen As New Pen(objFont.OutlineColor, 3) With {.LineJoin = Drawing2D.LineJoin.Round}
                        g.DrawPath(objPen, objPath)
                    End Using
                End If
                Using objBrush As New SolidBrush(objFont.Color)
                    g.FillPath(objBrush, objPath)
                End Using
            End Using
        End Sub
#End Region

    End Class

End Namespace
