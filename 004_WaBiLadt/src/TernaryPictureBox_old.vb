Imports C1.Win.C1Input
Imports System.Drawing.Drawing2D
''' <summary>
''' Picture box that draws a ternary water-balance diagram. Each point is stored as (Abfluss,
''' Grundwasserneubildung, Evapotranspiration, colour, name) and repainted on every Invalidate.
''' </summary>
Public Class TernaryPictureBox_old
    Inherits C1PictureBox

    ' --- CONSTANTS ---------------------------------------------------------

    Private Const LEGEND_WIDTH As Integer = 120
    Private Const LEGEND_START_Y As Integer = 40
    Private Const POINT_RADIUS As Integer = 5
    Private Const TARGET_RADIUS As Integer = 7

    ' Internal data storage
    Private dataPoints As New List(Of Tuple(Of Double, Double, Double, Color, String))
    ''' <summary>
    ''' Default reference point in the order Abfluss, Grundwasserneubildung, Evapotranspiration,
    ''' matching the argument order of SetTargetPoint.
    ''' </summary>
    Private targetPoint As Tuple(Of Double, Double, Double) = Tuple.Create(10.0, 30.0, 60.0)

    ' Pre‐defined colors for data points
    Private Shared ReadOnly PointColors() As Color = {
        Color.Red, Color.Blue, Color.Green, Color.Orange,
        Color.Purple, Color.Brown, Color.Cyan, Color.Magenta,
        Color.Yellow, Color.DarkGreen, Color.DarkBlue, Color.DarkRed,
        Color.Teal, Color.Olive, Color.Navy, Color.Maroon,
        Color.Gold, Color.DarkViolet, Color.Sienna, Color.DeepPink
    }

    Private ReadOnly ColorAbfluss As Color = Color.Blue
    Private ReadOnly ColorGWN As Color = Color.FromArgb(184, 134, 11)
    Private ReadOnly ColorEvapo As Color = Color.FromArgb(60, 179, 113)


    ' ToolTip for hover info
    Private ReadOnly pointToolTip As New ToolTip()
    Private lastToolTipIndex As Integer = -1

    ' --- CONSTRUCTOR AND INITIALIZATION ------------------------------------

    Public Sub New()
        ' Filling the parent gives the triangle the full available size. The size is recomputed on
        ' each paint.
        Me.Dock = DockStyle.Fill
        Me.BackColor = Color.White
        Me.SizeMode = PictureBoxSizeMode.Normal

        ' Event hookups
        AddHandler Me.Paint, AddressOf TernaryPictureBox_Paint
        AddHandler Me.MouseMove, AddressOf TernaryPictureBox_MouseMove
        AddHandler Me.MouseLeave, AddressOf TernaryPictureBox_MouseLeave
        ' The whole layout depends on the control size, so every resize must trigger a repaint.
        AddHandler Me.Resize, Sub() Invalidate()
    End Sub

    ' --- PUBLIC API: Data Management ---------------------------------------

    Public Sub ClearDataPoints()
        dataPoints.Clear()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Uses the same 20-colour cycle as AddDataPoint. The index must be non-negative, because VB
    ''' Mod keeps the sign of the dividend.
    ''' </summary>
    Public Shared Function GetColorFromIndex(index As Integer) As Color
        Return PointColors(index Mod PointColors.Length)
    End Function

    Public Sub SetTargetPoint(a As Double, g As Double, v As Double)
        targetPoint = Tuple.Create(a, g, v)
        Invalidate()
    End Sub

    Public Sub AddDataPoint(a As Double, g As Double, v As Double, VarName As String)
        ' Colours cycle by list position. With 20 colours, the 21st point reuses red. Points added
        ' with an explicit colour still advance the count.
        Dim nextColorIndex As Integer = dataPoints.Count Mod PointColors.Length
        dataPoints.Add(Tuple.Create(a, g, v, PointColors(nextColorIndex), VarName))
        Invalidate()
    End Sub

    Public Sub AddDataPoint(a As Double, g As Double, v As Double, color As Color, VarName As String)
        dataPoints.Add(Tuple.Create(a, g, v, color, VarName))
        Invalidate()
    End Sub

    ' --- PAINT METHOD ------------------------------------------------------

    Private Sub TernaryPictureBox_Paint(sender As Object, e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        ' Antialiasing smooths the sloped edges, dashed grid lines and round markers.
        g.SmoothingMode = SmoothingMode.AntiAlias

        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        ' The legend width and a 20 px margin are taken from the shorter side. For an 800x600
        ' control, triSize is 600 - 120 - 20 = 460.
        Dim triSize As Integer = Math.Min(w, h) - LEGEND_WIDTH - 20
        Dim centerX As Integer = w \ 2
        Dim centerY As Integer = h \ 2 + 30

        ' Triangle corners
        Dim top As PointF = New PointF(centerX, centerY - triSize / Math.Sqrt(3))
        Dim left As PointF = New PointF(centerX - triSize / 2, centerY + triSize / (2 * Math.Sqrt(3)))
        Dim right As PointF = New PointF(centerX + triSize / 2, centerY + triSize / (2 * Math.Sqrt(3)))

        ' --- DRAW BACKGROUND FILL ---
        Dim backgroundBrush As New SolidBrush(Color.FromArgb(240, 240, 240)) ' Light gray fill
        g.FillPolygon(backgroundBrush, New PointF() {top, left, right})
        backgroundBrush.Dispose()

        ' --- DRAW TRIANGLE EDGES ---
        ' Draw triangle edges with different colors
        Using penAbfluss As New Pen(ColorAbfluss, 2)
            g.DrawLine(penAbfluss, top, left)
        End Using

        Using penGWN As New Pen(ColorGWN, 2)
            g.DrawLine(penGWN, left, right)
        End Using

        Using penEvapo As New Pen(ColorEvapo, 2)
            g.DrawLine(penEvapo, right, top)
        End Using
        ' --- DRAW GRID LINES ---
        DrawGridLines(g, top, left, right)


        ' --- DRAW AXIS LABELS ---
        DrawAxisLabels(g, top, left, right)

        ' --- DRAW DATA POINTS ---
        For Each dp In dataPoints
            Dim p As PointF = GetTernaryPoint(dp.Item1, dp.Item2, dp.Item3, top, left, right)
            Using brush As New SolidBrush(dp.Item4)
                ' The diameter 10 is 2 * POINT_RADIUS and must be changed together with the
                ' constant.
                g.FillEllipse(brush, p.X - POINT_RADIUS, p.Y - POINT_RADIUS, 10, 10)
            End Using
        Next

        ' --- DRAW TARGET POINT ---

        Dim targetLocation As PointF = GetTernaryPoint(targetPoint.Item1, targetPoint.Item2, targetPoint.Item3, top, left, right)
        ' The diameter 14 is 2 * TARGET_RADIUS and must be changed together with the constant.
        g.FillEllipse(Brushes.Black, targetLocation.X - TARGET_RADIUS, targetLocation.Y - TARGET_RADIUS, 14, 14)

        ' The legend is drawn last so it lies above any triangle content it overlaps.
        DrawLegend(g, w, h)
    End Sub


    Private Sub DrawAxisLabels(g As Graphics, top As PointF, left As PointF, right As PointF)
        Dim font As New Font("Arial", 12)
        Dim brushGWN As New SolidBrush(ColorGWN)
        Dim brushAbfluss As New SolidBrush(ColorAbfluss)
        Dim brushEvapo As New SolidBrush(ColorEvapo)
        Dim labelOffset As Single = 60    ' Increased distance for general labels
        Dim numberOffset As Single = 22  ' Increased distance for grid numbers
        Dim gridNumberOffset As Single = 8 ' Negative Offset along the grid

        ' Get triangle center for correct outward extrapolation
        Dim center As PointF = GetTriangleCenter(top, left, right)
        Dim labelInterval As Integer = 4 ' Show labels for each **main** gridline

        ' Main axis labels (centered on respective edges)
        DrawRotatedText(g, "Grundwasserneubildung", font, brushGWN, ExtrapolateLabelOutside(left, right, center, labelOffset), left, right, 0, False)
        DrawRotatedText(g, "Abfluss", font, brushAbfluss, ExtrapolateLabelOutside(top, left, center, labelOffset), top, left, -60, False)
        DrawRotatedText(g, "Evapotranspiration", font, brushEvapo, ExtrapolateLabelOutside(top, right, center, labelOffset), top, right, 60, False)

        ' Add number labels for main grid divisions
        For i As Integer = 0 To labelInterval + 1
            ' i runs 0 to 5, so t is 0, 0.2, ... 1.0 and each axis gets six labels from 0 % to 100
            ' %. The grid only draws the four inner lines, because 0 and 1 coincide with the
            ' triangle edges.
            Dim t As Double = i / (labelInterval + 1)

            ' **Grundwasserneubildung** (left-right)
            Dim labelLeft As PointF = InterpolatePoint(right, left, t)
            Dim labelLeftOuter As PointF = OffsetLabelOutwards(labelLeft, left, right, center, numberOffset)

            Dim startPt As PointF = InterpolatePoint(top, left, t)  ' Start of gridline
            Dim endPt As PointF = InterpolatePoint(top, right, t)   ' End of gridline
            Dim labelLeftOffset As PointF = OffsetAlongGridline(labelLeftOuter, startPt, endPt, -gridNumberOffset)



            DrawRotatedText(g, $"{t * 100:0} %", font, brushGWN, labelLeftOuter, startPt, endPt, 60.0F)

            ' **Evapotranspiration** (right-top)
            Dim labelRight As PointF = InterpolatePoint(top, right, t)
            Dim labelRightOuter As PointF = OffsetLabelOutwards(labelRight, top, right, center, numberOffset)
            Dim startPoint As PointF = InterpolatePoint(left, right, t)  ' Start of gridline
            Dim endPoint As PointF = InterpolatePoint(top, left, t)      ' End of gridline

            DrawRotatedText(g, $"{t * 100:0} %", font, brushEvapo, labelRightOuter, startPoint, endPoint, -60)

            ' **Abfluss** (top-left)
            Dim labelBottom As PointF = InterpolatePoint(left, top, t)
            Dim labelBottomOuter As PointF = OffsetLabelOutwards(labelBottom, left, top, center, numberOffset)
            Dim startPointB As PointF = InterpolatePoint(left, right, t)  ' Start of gridline
            Dim endPointB As PointF = InterpolatePoint(top, right, t)      ' End of gridline
            DrawRotatedText(g, $"{t * 100:0} %", font, brushAbfluss, labelBottomOuter, startPointB, endPointB, 0)

        Next
        font.Dispose()
        brushGWN.Dispose()
        brushAbfluss.Dispose()
        brushEvapo.Dispose()

    End Sub

    Private Function OffsetLabelOutwards(p As PointF, k1 As PointF, k2 As PointF, center As PointF, offset As Single) As PointF
        ' Compute midpoint of the edge
        Dim midX As Single = (k1.X + k2.X) / 2
        Dim midY As Single = (k1.Y + k2.Y) / 2

        ' Vector from center to midpoint (defines outward direction)
        Dim dirX As Single = midX - center.X
        Dim dirY As Single = midY - center.Y

        ' Normalize direction
        Dim length As Single = Math.Sqrt(dirX * dirX + dirY * dirY)
        ' The length is zero only when the edge midpoint equals the centre. The point is then
        ' returned without an offset instead of dividing by zero.
        If length > 0 Then
            dirX /= length
            dirY /= length
        End If

        ' Apply offset along outward direction
        Return New PointF(p.X + dirX * offset, p.Y + dirY * offset)
    End Function


    Private Function OffsetAlongGridline(p As PointF, startPt As PointF, endPt As PointF, offset As Single) As PointF
        ' Compute direction vector along the gridline
        Dim dirX As Single = endPt.X - startPt.X
        Dim dirY As Single = endPt.Y - startPt.Y
        Dim length As Single = Math.Sqrt(dirX * dirX + dirY * dirY)

        ' Normalize the direction
        If length > 0 Then
            dirX /= length
            dirY /= length
        End If

        ' Apply offset along this direction
        Return New PointF(p.X + dirX * offset, p.Y + dirY * offset)
    End Function

    Private Sub DrawRotatedText(g As Graphics, text As String, font As Font, brush As Brush, pos As PointF, start As PointF, [end] As PointF, angle As Single, Optional rotate180 As Boolean = False)
        If rotate180 Then angle += 180.0F ' Rotate text 180 degrees if needed

        Dim size As SizeF = g.MeasureString(text, font)
        ' Saving and restoring the graphics state keeps the translate and rotate from affecting
        ' everything drawn afterwards.
        Dim state As GraphicsState = g.Save()

        g.TranslateTransform(pos.X, pos.Y)
        g.RotateTransform(angle)
        ' Drawing at minus half the measured size centres the text on pos, so it rotates about its
        ' own centre.
        g.DrawString(text, font, brush, -size.Width / 2, -size.Height / 2)

        g.Restore(state)
    End Sub

    ''' <summary>
    ''' Draws the grid lines inside the triangle at equal percentage divisions.
    ''' </summary>
    Private Sub DrawGridLines(g As Graphics, top As PointF, left As PointF, right As PointF)
        ' Four lines per axis divide each edge into five 20 % bands.
        Dim numLines As Integer = 4 ' Defines the number of parallel lines per axis

        Dim triangleVertices As PointF() = {top, left, right}

        ' Draw gridlines in the Evapotranspiration color ---
        Using penEvapo As Pen = New Pen(ColorEvapo, 1) With {.DashStyle = DashStyle.Dash}
            For i As Integer = 1 To numLines
                Dim t As Double = i / (numLines + 1) ' Interpolation ratio for the gridline position
                Dim gridStart As PointF = InterpolatePoint(left, right, t)
                Dim gridEnd As PointF = InterpolatePoint(top, right, t)
                g.DrawLine(penEvapo, gridStart, gridEnd)
            Next
        End Using

        ' Draw gridlines parallel to Abfluss ---
        ' The gridlines should go parallel to the **Evapotranspiration** side (left to right)
        Using penAbfluss As Pen = New Pen(ColorAbfluss, 1) With {.DashStyle = DashStyle.Dot}
            For i As Integer = 1 To numLines
                Dim t As Double = i / (numLines + 1)

                ' Start from the Abfluss side (top)
                Dim startPt As PointF = InterpolatePoint(top, left, t)
                ' End along the Evapotranspiration side (right)
                Dim endPt As PointF = InterpolatePoint(top, right, t)

                g.DrawLine(penAbfluss, startPt, endPt)
            Next
        End Using

        ' Draw gridlines parallel to Grundwasserneubildung ---
        ' The gridlines should go **parallel to the Abfluss side**, expanding from the corner
        Using penGWN As Pen = New Pen(ColorGWN, 1) With {.DashStyle = DashStyle.Dot}
            For i As Integer = 1 To numLines
                Dim t As Double = i / (numLines + 1)

                ' Start along the Abfluss side (top-left)
                Dim startPt As PointF = InterpolatePoint(top, left, t)

                ' End along the Grundwasserneubildung side (right-left)
                Dim endPt As PointF = InterpolatePoint(right, left, t)

                g.DrawLine(penGWN, startPt, endPt)
            Next
        End Using
    End Sub


    ' --- LEGEND DRAWING ----------------------------------------------------

    Private Sub DrawLegend(g As Graphics, width As Integer, height As Integer)
        Dim font As New Font("Arial", 8)
        ' The legend occupies the rightmost LEGEND_WIDTH px, the same width reserved from triSize.
        Dim x As Integer = width - LEGEND_WIDTH
        Dim y As Integer = LEGEND_START_Y

        Dim text = ""
        For Each dp As Tuple(Of Double, Double, Double, Color, String) In dataPoints
            Using brush As New SolidBrush(dp.Item4)
                g.FillRectangle(brush, x, y, 10, 10)
            End Using

            text = dp.Item5
            ' Names are cut to 10 characters so they fit in the 120 px legend column.
            If text.Length > 10 Then
                text = text.Substring(0, 10)
            End If
            g.DrawString(text, font, Brushes.Black, x + 15, y - 2)
            ' Each entry takes 20 px, so the reference entry lands 20 px below the last data
            ' entry.
            y += 20 ' Increased spacing between legend items
        Next

        ' Target point legend at the end - placed lower
        g.FillRectangle(Brushes.Black, x, y, 10, 10)
        g.DrawString("Referenz", font, Brushes.Black, x + 15, y - 2)
        font.Dispose()
    End Sub

    ' --- COORDINATE CONVERSION ---------------------------------------------

    Private Function GetTernaryPoint(x As Double, y As Double, z As Double, top As PointF, left As PointF, right As PointF) As PointF
        ' Values are divided by their sum, so they need not add up to 100. An all-zero point gets
        ' total 1 and every weight becomes 0, which places it at the control's origin (0,0).
        Dim total As Double = x + y + z
        If total = 0 Then total = 1

        ' Calculate coordinates as weighted combination of triangle vertices
        ' Note: For a ternary plot, each dimension contributes to a specific vertex:
        ' x -> top vertex
        ' y -> left vertex
        ' z -> right vertex
        Dim screenX As Double = (x / total * top.X) + (y / total * left.X) + (z / total * right.X)
        ' Each vertex weight is a share of the sum. Item1 (Abfluss) pulls towards top, Item2
        ' (Grundwasserneubildung) towards left and Item3 (Evapotranspiration) towards right. For
        ' the default 10/30/60 the point is 0.1*top + 0.3*left + 0.6*right.
        Dim screenY As Double = (x / total * top.Y) + (y / total * left.Y) + (z / total * right.Y)

        Return New PointF(CSng(screenX), CSng(screenY))
    End Function
    ''' <summary>
    ''' Extrapolates a point beyond the triangle boundaries.
    ''' </summary>
    Private Function ExtrapolateOutside(p1 As PointF, p2 As PointF, t As Double, offset As Single) As PointF
        ' Find the point at normalized distance t along the line between p1 and p2
        Dim ptX As Single = CSng(p1.X + (p2.X - p1.X) * t)
        Dim ptY As Single = CSng(p1.Y + (p2.Y - p1.Y) * t)

        ' Calculate the normal vector (perpendicular to the edge) for offsetting the text outside
        Dim normalX As Single = p2.Y - p1.Y
        Dim normalY As Single = -(p2.X - p1.X)

        ' Flip the normal depending on the side relative to the edge midpoint
        Dim midX As Single = (p1.X + p2.X) / 2
        Dim midY As Single = (p1.Y + p2.Y) / 2
        If (ptX - midX) * normalX + (ptY - midY) * normalY > 0 Then
            normalX = -normalX
            normalY = -normalY
        End If

        ' Normalize the vector
        Dim length As Single = Math.Sqrt(normalX * normalX + normalY * normalY)
        If length > 0 Then
            normalX /= length
            normalY /= length
        End If

        ' Shift the point by offset units
        Return New PointF(ptX + normalX * offset, ptY + normalY * offset)
    End Function


    ''' <summary>
    ''' Extrapolates a point beyond the triangle boundaries, ensuring it moves away from the center.
    ''' </summary>
    Private Function ExtrapolateLabelOutside(p1 As PointF, p2 As PointF, triangleCenter As PointF, offset As Single) As PointF
        ' Find the midpoint of the triangle edge (p1, p2)
        Dim midX As Single = (p1.X + p2.X) / 2
        Dim midY As Single = (p1.Y + p2.Y) / 2

        ' Compute direction vector from the triangle center to the edge midpoint
        Dim dirX As Single = midX - triangleCenter.X
        Dim dirY As Single = midY - triangleCenter.Y

        ' Normalize the direction vector
        Dim length As Single = Math.Sqrt(dirX * dirX + dirY * dirY)
        ' Same zero-length guard. The label is then placed exactly on the edge midpoint.
        If length > 0 Then
            dirX /= length
            dirY /= length
        End If

        ' Move the label *outside* the triangle in the direction away from the center
        Return New PointF(midX + dirX * offset, midY + dirY * offset)
    End Function

    ''' <summary>
    ''' Computes the triangle center (centroid).
    ''' </summary>
    Private Function GetTriangleCenter(top As PointF, left As PointF, right As PointF) As PointF
        Return New PointF(
        CSng((top.X + left.X + right.X) / 3),
        CSng((top.Y + left.Y + right.Y) / 3)
    )
    End Function

    ''' <summary>
    ''' Interpolates a point along a line segment:
    ''' For t from 0 to 1: returns a point between p1 and p2.
    ''' For t &lt; 0: extrapolates beyond p1.
    ''' </summary>
    Private Function InterpolatePoint(p1 As PointF, p2 As PointF, t As Double) As PointF
        ' t outside 0..1 extends the line beyond p1 or p2.
        Return New PointF(CSng(p1.X + (p2.X - p1.X) * t),
                      CSng(p1.Y + (p2.Y - p1.Y) * t))
    End Function


    ' --- MOUSE HOVER FOR TOOLTIP -----------------------------------------

    Private Sub TernaryPictureBox_MouseMove(sender As Object, e As MouseEventArgs)
        ' This geometry must stay identical to the paint method, otherwise hit testing compares
        ' the mouse against positions where nothing was drawn.
        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        Dim triSize As Integer = Math.Min(w, h) - LEGEND_WIDTH - 20 ' Reduced size to leave more space
        Dim centerX As Integer = w \ 2
        Dim centerY As Integer = h \ 2 + 30 ' Moved center down to make room for labels

        ' Same corners as in the paint method
        Dim top As PointF = New PointF(centerX, centerY - triSize / Math.Sqrt(3))
        Dim left As PointF = New PointF(centerX - triSize / 2, centerY + triSize / (2 * Math.Sqrt(3)))
        Dim right As PointF = New PointF(centerX + triSize / 2, centerY + triSize / (2 * Math.Sqrt(3)))

        ' Mouse position
        Dim mousePoint As New PointF(e.X, e.Y)
        Dim pointFound As Boolean = False

        ' First check regular data points
        For i As Integer = 0 To dataPoints.Count - 1
            Dim dp = dataPoints(i)
            Dim p As PointF = GetTernaryPoint(dp.Item1, dp.Item2, dp.Item3, top, left, right)
            Dim dist As Double = Math.Sqrt(Math.Pow(mousePoint.X - p.X, 2) + Math.Pow(mousePoint.Y - p.Y, 2))

            ' The hit radius is the drawn radius plus 3 px, so 8 px for data points and 10 px for
            ' the reference.
            If dist <= POINT_RADIUS + 3 Then ' hit tolerance
                ' The tooltip text is only reassigned when the hovered point changes, not on every
                ' mouse move over the same point.
                If lastToolTipIndex <> i Then
                    pointToolTip.SetToolTip(Me, $"{dp.Item5}{ControlChars.NewLine}Abfluss: {dp.Item1:0.##}%" &
                                               $"{ControlChars.NewLine}Grundwasserneubildung: {dp.Item2:0.##}%" &
                                               $"{ControlChars.NewLine}Evapotranspiration: {dp.Item3:0.##}%")
                    lastToolTipIndex = i
                End If
                pointFound = True
                Exit For
            End If
        Next

        ' Then check the target point if no data point was found
        If Not pointFound Then
            Dim targetPt As PointF = GetTernaryPoint(targetPoint.Item1, targetPoint.Item2, targetPoint.Item3, top, left, right)
            Dim targetDist As Double = Math.Sqrt(Math.Pow(mousePoint.X - targetPt.X, 2) + Math.Pow(mousePoint.Y - targetPt.Y, 2))

            If targetDist <= TARGET_RADIUS + 3 Then ' hit tolerance
                ' lastToolTipIndex holds a data point index (0 or more), -2 for the reference
                ' point and -1 for no tooltip.
                If lastToolTipIndex <> -2 Then ' Using -2 to indicate target point
                    pointToolTip.SetToolTip(Me, $"natürlich{ControlChars.NewLine}Abfluss: {targetPoint.Item1:0.##}%" &
                                               $"{ControlChars.NewLine}Grundwasserneubildung: {targetPoint.Item2:0.##}%" &
                                               $"{ControlChars.NewLine}Evapotranspiration: {targetPoint.Item3:0.##}%")
                    lastToolTipIndex = -2
                End If
                pointFound = True
            End If
        End If

        ' Clear tooltip if not hovering over any point
        If Not pointFound AndAlso lastToolTipIndex <> -1 Then
            ' An empty string clears the tooltip text. This only runs once per exit from a point
            ' because of the -1 check.
            pointToolTip.SetToolTip(Me, "")
            lastToolTipIndex = -1
        End If
    End Sub

    Private Sub TernaryPictureBox_MouseLeave(sender As Object, e As EventArgs)
        pointToolTip.SetToolTip(Me, "")
        ' Resetting to -1 makes the tooltip reappear when the mouse re-enters over the same point.
        lastToolTipIndex = -1
    End Sub

End Class
