Imports System.Drawing.Drawing2D


Public Class TernaryPictureBox
    Inherits C1.Win.C1Input.C1PictureBox

    Private Const LEGEND_WIDTH As Integer = 120 ' Width in pixels to reserve for legend
    Private Const LEGEND_START_Y As Integer = 40 ' Starting Y position for legend
    Private Const POINT_RADIUS As Integer = 5 ' Radius for data points
    Private Const TARGET_RADIUS As Integer = 7 ' Radius for target point

    ''' <summary>
    ''' Item1 to Item3 are the Abfluss, GWN and Evapo shares, in top, bottom-left, bottom-right
    ''' corner order. They are stored unnormalized.
    ''' </summary>
    Private dataPoints As New List(Of Tuple(Of Double, Double, Double, Color, String)) ' List of Abfluss, GWN, Evapo, Color, Name
    ''' <summary>
    ''' Shown until SetTargetPoint is called. ClearDataPoints leaves it in place.
    ''' </summary>
    Private targetPoint As Tuple(Of Double, Double, Double) = Tuple.Create(10.0, 30.0, 60.0)

    ''' <summary>
    ''' Entry 0 is used for the reference point. Data points get entries from 1 on through
    ''' GetColorFromIndex.
    ''' </summary>
    Private Shared ReadOnly PointColors() As Color = {
        Color.FromArgb(&HFF7F7F7F), Color.FromArgb(&HFF1F77B4), Color.FromArgb(&HFFAEC7E8),
        Color.FromArgb(&HFFFF7F0E), Color.FromArgb(&HFFFFBB78), Color.FromArgb(&HFF2CA02C),
        Color.FromArgb(&HFF98DF8A), Color.FromArgb(&HFFD62728), Color.FromArgb(&HFFFF9896),
        Color.FromArgb(&HFF9467BD), Color.FromArgb(&HFFC5B0D5), Color.FromArgb(&HFF8C564B),
        Color.FromArgb(&HFFC49C94), Color.FromArgb(&HFFE377C2), Color.FromArgb(&HFFF7B6D2),
        Color.FromArgb(&HFFC7C7C7), Color.FromArgb(&HFFBCBD22), Color.FromArgb(&HFFDBDB8D),
        Color.FromArgb(&HFF17BECF), Color.FromArgb(&HFF9EDAE5)
    }

    ' Colors of the three water balance components
    Private ReadOnly ColorAbfluss As Color = Color.FromArgb(59, 130, 246) ' Blue
    Private ReadOnly ColorGWN As Color = Color.FromArgb(245, 158, 11) ' Orange
    Private ReadOnly ColorEvapo As Color = Color.FromArgb(16, 185, 129) ' Green

    Private fontLegend As New Font("Segoe UI", 9)
    Private fontAxisLabel As New Font("Segoe UI", 16, FontStyle.Regular)
    Private fontSmallAxisLabel As New Font("Segoe UI", 12, FontStyle.Regular)

    Private ReadOnly pointToolTip As New ToolTip()
    ''' <summary>
    ''' -1 means no point is hovered, -2 the reference point, and 0 or above an index into
    ''' dataPoints.
    ''' </summary>
    Private lastToolTipIndex As Integer = -1 ' Track last index to avoid flicker

    Public Sub New()
        ' Set picture box to fill the entire control
        Dock = DockStyle.Fill
        BackColor = Color.White
        SizeMode = PictureBoxSizeMode.Normal

        ' Enable paint event
        AddHandler Me.Paint, AddressOf TernaryPictureBox_Paint

        ' Enable mouse hover event
        AddHandler Me.MouseMove, AddressOf TernaryPictureBox_MouseMove
        AddHandler Me.MouseLeave, AddressOf TernaryPictureBox_MouseLeave

        ' Update on resize
        AddHandler Me.Resize, Sub() Invalidate()
    End Sub

    Public Sub ClearDataPoints()
        dataPoints.Clear()
        Invalidate()
    End Sub

    Public Shared Function GetColorFromIndex(index As Integer) As Color
        ' Shifts by one so palette entry 0 stays free for the reference point. Index 0 maps to
        ' entry 1, index 18 to entry 19, and index 19 wraps to entry 1 again, the same cycle as
        ' AddDataPoint. Index -1 gives entry 0. Any index below -1 leaves a negative remainder and
        ' throws IndexOutOfRangeException.
        Return PointColors(index Mod (PointColors.Length - 1) + 1)
    End Function

    Public Sub SetTargetPoint(a As Double, g As Double, v As Double)
        targetPoint = Tuple.Create(a, g, v)
        Invalidate()
    End Sub

    Public Sub AddDataPoint(a As Double, g As Double, v As Double, VarName As String)
        ' The n-th point (0-based) gets palette entry (n Mod 19) + 1. So entries 1 to 19 cycle and
        ' entry 0 stays reserved for the reference point; the cycle restarts at entry 1 with n =
        ' 19.
        Dim colorIndex As Integer = dataPoints.Count Mod (PointColors.Length - 1)
        dataPoints.Add(Tuple.Create(a, g, v, TernaryPictureBox.GetColorFromIndex(colorIndex), VarName))
        Invalidate()
    End Sub

    ''' <summary>
    ''' The color is used as given. Nothing keeps it apart from the palette or from the reference
    ''' color.
    ''' </summary>
    Public Sub AddDataPoint(a As Double, g As Double, v As Double, color As Color, VarName As String)
        dataPoints.Add(Tuple.Create(a, g, v, color, VarName))
        Invalidate()
    End Sub

    Private Sub TernaryPictureBox_Paint(sender As Object, e As PaintEventArgs)
        Dim g As Drawing.Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Get actual size of the control
        Dim width As Integer = Me.Width
        Dim height As Integer = Me.Height

        ' Calculate triangle dimensions (leaving space for legend on the right)
        Dim triangleSize As Integer = Math.Min(width, height) - LEGEND_WIDTH - 20
        ' Example: a 600 × 500 control gives a side of 500 - 120 - 20 = 360 px. Min(width, height)
        ' must exceed 140 for a positive size. The same formula appears in the MouseMove handler
        ' and in RenderToImage, and all three must stay in step.
        Dim centerX As Integer = width \ 2
        ' The vertices below are placed so that (centerX, centerY) is the centroid. The top lies
        ' at the circumradius s/√3 above it and the base at the inradius s/(2√3) below it; for s =
        ' 360 that is about 207.8 px up and 103.9 px down.
        Dim centerY As Integer = height \ 2 + 30

        ' Ternary diagram coordinates (equilateral triangle)
        ' Top: Abfluss (A), Bottom Left: Grundwasserneubildung (G), Bottom Right: Evapotranspiration (V)
        Dim top As New PointF(centerX, centerY - triangleSize / Math.Sqrt(3))
        Dim left As New PointF(centerX - triangleSize / 2, centerY + triangleSize / (2 * Math.Sqrt(3)))
        Dim right As New PointF(centerX + triangleSize / 2, centerY + triangleSize / (2 * Math.Sqrt(3)))

        ' Draw filled triangle with light background
        Dim triangleBrush As New SolidBrush(Color.FromArgb(248, 250, 252))
        g.FillPolygon(triangleBrush, {top, left, right})
        triangleBrush.Dispose()

        ' Draw triangle sides with semantic colors
        ' Left side: Abfluss color
        Using penAbfluss As New Pen(ColorAbfluss, 2)
            g.DrawLine(penAbfluss, top, left)
        End Using
        ' Base line: Grundwasserneubildung color
        Using penGWN As New Pen(ColorGWN, 2)
            g.DrawLine(penGWN, left, right)
        End Using
        ' Right side: Evapotranspiration color
        Using penEvapo As New Pen(ColorEvapo, 2)
            g.DrawLine(penEvapo, right, top)
        End Using

        ' Draw grid lines
        DrawGridLines(g, top, left, right)

        ' Draw axis labels
        DrawAxisLabels(g, top, left, right)

        ' Draw data points
        For Each dp In dataPoints
            ' Later entries are painted over earlier ones where markers overlap.
            Dim pt As PointF = GetTernaryPoint(dp.Item1, dp.Item2, dp.Item3, top, left, right)
            Using brush As New SolidBrush(dp.Item4)
                g.FillEllipse(brush, pt.X - POINT_RADIUS, pt.Y - POINT_RADIUS, POINT_RADIUS * 2, POINT_RADIUS * 2)
            End Using
            Using pen As New Pen(Color.Black, 1)
                g.DrawEllipse(pen, pt.X - POINT_RADIUS, pt.Y - POINT_RADIUS, POINT_RADIUS * 2, POINT_RADIUS * 2)
            End Using
        Next

        ' Draw target point with first color
        Dim targetPt As PointF = GetTernaryPoint(targetPoint.Item1, targetPoint.Item2, targetPoint.Item3, top, left, right)
        ' Drawn after the data points, so the reference marker stays on top when they overlap.
        Using brush As New SolidBrush(PointColors(0)) ' Use first color for target/reference point
            g.FillEllipse(brush, targetPt.X - TARGET_RADIUS, targetPt.Y - TARGET_RADIUS, TARGET_RADIUS * 2, TARGET_RADIUS * 2)
        End Using
        Using pen As New Pen(Color.Black, 1.5)
            g.DrawEllipse(pen, targetPt.X - TARGET_RADIUS, targetPt.Y - TARGET_RADIUS, TARGET_RADIUS * 2, TARGET_RADIUS * 2)
        End Using

        ' Draw legend in the reserved area
        DrawLegend(g, width, height)
    End Sub

    Private Sub DrawAxisLabels(g As Graphics, top As PointF, left As PointF, right As PointF)
        Dim labelOffset As Single = 60.0F ' Distance from side to axis label
        Dim gridLabelOffset As Single = 22.0F ' Distance from side to percentage labels
        Dim gridLabelGap As Single = 8.0F ' Gap between percentage labels for spacing

        ' Get triangle center for label positioning
        Dim triangleCenter = GetTriangleCenter(top, left, right)
        Dim brushGWN As New SolidBrush(ColorGWN)
        Dim brushAbfluss As New SolidBrush(ColorAbfluss)
        Dim brushEvapo As New SolidBrush(ColorEvapo)

        ' Number of gridlines per axis (exclusive of far corners)
        Dim gridPercentages As Integer = 4

        ' Bottom axis - Grundwasserneubildung label
        DrawRotatedText(g, "Grundwasserneubildung", fontAxisLabel, brushGWN,
                       ExtrapolateLabelOutside(left, right, triangleCenter, labelOffset),
                       left, right, 0) ' angle 0 for horizontal text

        ' Left axis - Abfluss label
        DrawRotatedText(g, "Abfluss", fontAxisLabel, brushAbfluss,
                       ExtrapolateLabelOutside(top, left, triangleCenter, labelOffset),
                       top, left, -60) ' -60 degrees to align with the left side

        ' Right axis - Evapotranspiration label
        DrawRotatedText(g, "Evapotranspiration", fontAxisLabel, brushEvapo,
                       ExtrapolateLabelOutside(top, right, triangleCenter, labelOffset),
                       top, right, 60) ' 60 degrees to align with the right side

        ' Gridline percentage labels, rotated per axis
        Dim gridLabelColor As Color = Color.FromArgb(100, 116, 139) ' Gray for percentage text
        Dim gridLabelBrush As New SolidBrush(gridLabelColor)
        ' Runs six steps, t = 0, 0.2, ... 1, so the corners also get "0 %" and "100 %" labels,
        ' although no gridline ends there.
        For i As Integer = 0 To gridPercentages + 1 ' Include far corners
            Dim t As Double = i / (gridPercentages + 1)

            ' Labels along the bottom side
            Dim leftAxisPoint As PointF = InterpolatePoint(right, left, t)
            ' The point right + t·(left - right) has bottom-left weight t. These labels therefore
            ' read the Grundwasserneubildung share and sit where the GWN gridlines meet the base.
            Dim leftAxisLabelPos As PointF = OffsetLabelOutwards(leftAxisPoint, left, right, triangleCenter, gridLabelOffset)
            Dim evapoIncreasingPt1 As PointF = InterpolatePoint(top, left, t)
            Dim evapoIncreasingPt2 As PointF = InterpolatePoint(top, right, t)
            DrawRotatedText(g, $"{t * 100:0} %", fontSmallAxisLabel, gridLabelBrush, leftAxisLabelPos, evapoIncreasingPt1, evapoIncreasingPt2, 60)

            ' Labels along the right side
            Dim rightAxisPoint As PointF = InterpolatePoint(top, right, t)
            ' The point top + t·(right - top) has bottom-right weight t. These labels therefore
            ' read the Evapotranspiration share at the ends of the Evapo gridlines.
            Dim rightAxisLabelPos As PointF = OffsetLabelOutwards(rightAxisPoint, top, right, triangleCenter, gridLabelOffset)
            Dim abflussIncreasingPt1 As PointF = InterpolatePoint(left, right, t)
            Dim abflussIncreasingPt2 As PointF = InterpolatePoint(top, left, t)
            DrawRotatedText(g, $"{t * 100:0} %", fontSmallAxisLabel, gridLabelBrush, rightAxisLabelPos, abflussIncreasingPt1, abflussIncreasingPt2, -60)

            ' Labels along the left side
            Dim bottomAxisPoint As PointF = InterpolatePoint(left, top, t)
            ' The point left + t·(top - left) has top weight t. These labels therefore read the
            ' Abfluss share and sit where the Abfluss gridlines meet the left side. For example, t
            ' = 0.4 prints "40 %" where Abfluss is 40 %.
            Dim bottomAxisLabelPos As PointF = OffsetLabelOutwards(bottomAxisPoint, left, top, triangleCenter, gridLabelOffset)
            Dim gwnIncreasingPt1 As PointF = InterpolatePoint(left, right, t)
            Dim gwnIncreasingPt2 As PointF = InterpolatePoint(top, right, t)
            DrawRotatedText(g, $"{t * 100:0} %", fontSmallAxisLabel, gridLabelBrush, bottomAxisLabelPos, gwnIncreasingPt1, gwnIncreasingPt2, 0)
        Next
        gridLabelBrush.Dispose()
        brushGWN.Dispose()
        brushAbfluss.Dispose()
        brushEvapo.Dispose()
    End Sub

    ''' <summary>
    ''' In an equilateral triangle the vector from the centroid to an edge midpoint is perpendicular
    ''' to that edge. So every label on one side moves by the same outward vector. If the two points
    ''' coincide (zero-size triangle), the vector stays zero and p is returned unchanged.
    ''' </summary>
    Private Function OffsetLabelOutwards(p As PointF, k1 As PointF, k2 As PointF, center As PointF, offset As Single) As PointF
        ' Calculate offset direction - outwards from triangle center
        Dim edgeMidX As Single = (k1.X + k2.X) / 2
        Dim edgeMidY As Single = (k1.Y + k2.Y) / 2

        ' Vector from center to edge midpoint
        Dim dx As Single = edgeMidX - center.X
        Dim dy As Single = edgeMidY - center.Y

        ' Normalize
        Dim length As Single = Math.Sqrt(dx * dx + dy * dy)
        If length > 0 Then
            dx /= length
            dy /= length
        End If

        ' Apply offset in direction away from center (outwards)
        Return New PointF(p.X + dx * offset, p.Y + dy * offset)
    End Function

    ''' <summary>
    ''' Moves p by offset pixels in the start-to-end direction; a negative offset moves it back. A
    ''' zero-length segment leaves p where it is.
    ''' </summary>
    Private Function OffsetAlongGridline(p As PointF, startPt As PointF, endPt As PointF, offset As Single) As PointF
        ' Calculate offset direction along the gridline direction (parallel to the gridline)
        Dim dx As Single = endPt.X - startPt.X
        Dim dy As Single = endPt.Y - startPt.Y

        ' Normalize
        Dim length As Single = Math.Sqrt(dx * dx + dy * dy)
        If length > 0 Then
            dx /= length
            dy /= length
        End If

        ' Apply offset along the gridline direction
        Return New PointF(p.X + dx * offset, p.Y + dy * offset)
    End Function

    ''' <summary>
    ''' Rotates about pos: translate first, then rotate, then draw at minus half the measured size
    ''' so the text is centered on pos. Positive angles turn clockwise because the y axis points
    ''' down. Save/Restore keeps the transform from leaking into later drawing.
    ''' </summary>
    Private Sub DrawRotatedText(g As Graphics, text As String, font As Font, brush As Brush, pos As PointF, start As PointF, [end] As PointF, angle As Single, Optional rotate180 As Boolean = False)
        If rotate180 Then angle += 180
        Dim sz As SizeF = g.MeasureString(text, font)
        Dim state As GraphicsState = g.Save()
        g.TranslateTransform(pos.X, pos.Y)
        g.RotateTransform(angle)
        g.DrawString(text, font, brush, -sz.Width / 2, -sz.Height / 2)
        g.Restore(state)
    End Sub

    Private Sub DrawGridLines(g As Graphics, top As PointF, left As PointF, right As PointF)
        ' Subtle gridlines
        ' No gridlines to far corners, just 4 intermediate lines
        Dim gridCount As Integer = 4 ' Gridlines per axis
        Dim gridOpacity As Integer = 80 ' Subtle opacity (out of 255)

        ' Evapo lines - parallel to left side (dash style)
        Using penEvapo As New Pen(Color.FromArgb(gridOpacity, ColorEvapo), 1) With {.DashStyle = DashStyle.Dash}
            ' Along each of these lines the bottom-right weight equals t, so they mark
            ' Evapotranspiration shares of 20, 40, 60 and 80 %.
            For i As Integer = 1 To gridCount ' Only intermediate lines, skip far corners
                ' For gridCount = 4, t runs 0.2, 0.4, 0.6, 0.8. The same count is used in
                ' DrawAxisLabels and RenderToImage, and all three must agree so the percentage
                ' labels sit on the line ends.
                Dim t As Double = i / (gridCount + 1)
                Dim gridLeft As PointF = InterpolatePoint(left, right, t)
                Dim gridRight As PointF = InterpolatePoint(top, right, t)
                g.DrawLine(penEvapo, gridLeft, gridRight)
            Next
        End Using


        ' Abfluss lines - parallel to bottom side (dot style)
        Using penAbfluss As New Pen(Color.FromArgb(gridOpacity, ColorAbfluss), 1) With {.DashStyle = DashStyle.Dot}
            ' These lines are parallel to the base and hold the top weight at 1 - t. So t = 0.2
            ' marks Abfluss 80 % and t = 0.8 marks 20 %.
            For i As Integer = 1 To gridCount ' Only intermediate lines, skip far corners
                Dim t As Double = i / (gridCount + 1)
                Dim gridTop As PointF = InterpolatePoint(top, left, t)
                Dim gridRight As PointF = InterpolatePoint(top, right, t)
                g.DrawLine(penAbfluss, gridTop, gridRight)
            Next
        End Using

        ' GWN lines - parallel to right side (dot style)
        Using penGWN As New Pen(Color.FromArgb(gridOpacity, ColorGWN), 1) With {.DashStyle = DashStyle.Dot}
            ' Along each of these lines the bottom-left weight equals t, so they mark
            ' Grundwasserneubildung shares of 20 to 80 %.
            For i As Integer = 1 To gridCount ' Only intermediate lines, skip far corners
                Dim t As Double = i / (gridCount + 1)
                Dim gridTop As PointF = InterpolatePoint(top, left, t)
                Dim gridBottom As PointF = InterpolatePoint(right, left, t)
                g.DrawLine(penGWN, gridTop, gridBottom)
            Next
        End Using
    End Sub

    Private Sub DrawLegend(g As Drawing.Graphics, width As Integer, height As Integer)
        ' Rows start at y = 40 and step 20 px with no wrapping. The Referenz row is always last:
        ' with three data points it sits at y = 100.
        Dim legendX As Integer = width - LEGEND_WIDTH
        Dim legendY As Integer = LEGEND_START_Y

        Dim varName As String = ""

        ' Draw legend entries for data points
        For Each dp In dataPoints
            ' Draw color circle
            Using brush As New SolidBrush(dp.Item4)
                Dim colorRect As New Rectangle(legendX, legendY, 10, 10)
                Using path As New GraphicsPath()
                    path.AddEllipse(colorRect)
                    g.FillPath(brush, path)
                End Using
            End Using

            ' Draw variable name
            varName = dp.Item5
            If varName.Length > 10 Then
                varName = varName.Substring(0, 10)
            End If

            Using brush As New SolidBrush(Color.FromArgb(&HFF334155))
                g.DrawString(varName, fontLegend, brush, legendX + 15, legendY - 2)
            End Using

            legendY += 20
        Next

        ' Draw legend entry for target point (use first color)
        Using brush As New SolidBrush(PointColors(0))
            Dim targetRect As New Rectangle(legendX, legendY, 10, 10)
            Using path As New GraphicsPath()
                path.AddEllipse(targetRect)
                g.FillPath(brush, path)
            End Using
        End Using
        Using brush As New SolidBrush(Color.FromArgb(&HFF334155))
            g.DrawString("Referenz", fontLegend, brush, legendX + 15, legendY - 2)
        End Using
    End Sub

    ''' <summary>
    ''' Barycentric mapping: x weights the top corner, y the bottom-left and z the bottom-right. The
    ''' shares are divided by their total, so they need not sum to 100: (10, 30, 60) and (1, 3, 6)
    ''' both give weights 0.1, 0.3 and 0.6. A negative share can place the point outside the
    ''' triangle.
    ''' </summary>
    Private Function GetTernaryPoint(x As Double, y As Double, z As Double, top As PointF, left As PointF, right As PointF) As PointF
        Dim total = x + y + z
        ' A zero total is replaced by 1 only to avoid dividing by zero. When all three shares are
        ' zero, every weight is zero and the point lands at the control origin (0, 0).
        If total = 0 Then total = 1

        Dim px = (x / total) * top.X + (y / total) * left.X + (z / total) * right.X
        Dim py = (x / total) * top.Y + (y / total) * left.Y + (z / total) * right.Y

        Return New PointF(CSng(px), CSng(py))
    End Function

    Private Function ExtrapolateOutside(p1 As PointF, p2 As PointF, t As Double, offset As Single) As PointF
        ' Calculate point at parameter t along line p1-p2 (extrapolation allowed)
        Dim pt As New PointF(CSng(p1.X + (p2.X - p1.X) * t), CSng(p1.Y + (p2.Y - p1.Y) * t))

        ' Compute a normal for the infinite line through p1-p2
        Dim nx As Single = p2.Y - p1.Y
        Dim ny As Single = -(p2.X - p1.X)

        ' Flip the normal depending on the side of the midpoint
        Dim mid As PointF = New PointF(CSng((p1.X + p2.X) / 2), CSng((p1.Y + p2.Y) / 2))
        If (pt.X - mid.X) * nx + (pt.Y - mid.Y) * ny > 0 Then
            nx = -nx
            ny = -ny
        End If

        Dim nlen As Single = Math.Sqrt(nx * nx + ny * ny)
        If nlen > 0 Then
            nx = nx / nlen
            ny = ny / nlen
        End If

        Return New PointF(pt.X + nx * offset, pt.Y + ny * offset)
    End Function

    ''' <summary>
    ''' Same outward push as OffsetLabelOutwards, applied to the side midpoint. It places each axis
    ''' title labelOffset pixels beyond its side.
    ''' </summary>
    Private Function ExtrapolateLabelOutside(p1 As PointF, p2 As PointF, triangleCenter As PointF, offset As Single) As PointF
        ' Calculate the midpoint of the side
        Dim midX As Single = (p1.X + p2.X) / 2
        Dim midY As Single = (p1.Y + p2.Y) / 2

        ' Calculate direction from triangle center to the midpoint
        Dim dx As Single = midX - triangleCenter.X
        Dim dy As Single = midY - triangleCenter.Y

        ' Normalize the direction
        Dim dlen As Single = Math.Sqrt(dx * dx + dy * dy)
        If dlen > 0 Then
            dx = dx / dlen
            dy = dy / dlen
        End If

        ' Move midpoint OUTWARD from the triangle (away from center)
        Return New PointF(midX + dx * offset, midY + dy * offset)
    End Function

    ''' <summary>
    ''' For the triangles built in this class this equals (centerX, centerY), up to float rounding.
    ''' </summary>
    Private Function GetTriangleCenter(top As PointF, left As PointF, right As PointF) As PointF
        ' The center is the average of all three vertices
        Return New PointF((top.X + left.X + right.X) / 3, (top.Y + left.Y + right.Y) / 3)
    End Function

    ''' <summary>
    ''' t = 0 gives p1 and t = 1 gives p2. Values outside 0..1 extrapolate along the line.
    ''' </summary>
    Private Function InterpolatePoint(p1 As PointF, p2 As PointF, t As Double) As PointF
        Return New PointF(CSng(p1.X + (p2.X - p1.X) * t), CSng(p1.Y + (p2.Y - p1.Y) * t))
    End Function

    Private Sub TernaryPictureBox_MouseMove(sender As Object, e As MouseEventArgs)
        ' Get actual size of the control
        Dim width As Integer = Me.Width
        Dim height As Integer = Me.Height

        ' Calculate triangle dimensions (matching Paint handler)
        Dim triangleSize As Integer = Math.Min(width, height) - LEGEND_WIDTH - 20
        ' Must match the Paint geometry exactly, or hover hit tests no longer line up with the
        ' drawn markers.
        Dim centerX As Integer = width \ 2
        Dim centerY As Integer = height \ 2 + 30

        ' Ternary diagram coordinates (matching Paint handler)
        Dim top As New PointF(centerX, centerY - triangleSize / Math.Sqrt(3))
        Dim left As New PointF(centerX - triangleSize / 2, centerY + triangleSize / (2 * Math.Sqrt(3)))
        Dim right As New PointF(centerX + triangleSize / 2, centerY + triangleSize / (2 * Math.Sqrt(3)))

        Dim mousePos As New PointF(e.X, e.Y)
        Dim foundPoint As Boolean = False

        ' Check data points
        For i As Integer = 0 To dataPoints.Count - 1
            ' List order decides: the first data point within reach wins. The reference point is
            ' tested only when no data point is hit.
            Dim dp = dataPoints(i)
            Dim pt As PointF = GetTernaryPoint(dp.Item1, dp.Item2, dp.Item3, top, left, right)
            Dim distance = Math.Sqrt((mousePos.X - pt.X) ^ 2 + (mousePos.Y - pt.Y) ^ 2)

            ' Check if mouse is within 8 pixels of the point (slightly larger than point radius for easier hovering)
            If distance <= 8 Then
                ' Point is hovered - only update tooltip if index changed (prevents flicker)
                If lastToolTipIndex <> i Then
                    ' Shows the shares as stored, not normalized. A point added as (1, 3, 6)
                    ' therefore reads 1 %, 3 % and 6 %, while its marker sits at the same spot as
                    ' (10, 30, 60).
                    pointToolTip.SetToolTip(Me, ($"{dp.Item5}{vbCrLf}Abfluss: {dp.Item1:0.##}%" & $"{vbCrLf}Grundwasserneubildung: {dp.Item2:0.##}%" & $"{vbCrLf}Evapotranspiration: {dp.Item3:0.##}%"))
                    lastToolTipIndex = i
                End If
                foundPoint = True
                Exit For
            End If
        Next

        ' Check target point if no data point was found
        If Not foundPoint Then
            Dim targetPt As PointF = GetTernaryPoint(targetPoint.Item1, targetPoint.Item2, targetPoint.Item3, top, left, right)
            Dim distanceToTarget = Math.Sqrt((mousePos.X - targetPt.X) ^ 2 + (mousePos.Y - targetPt.Y) ^ 2)
            ' Check if mouse is within 10 pixels of target (slightly larger than target radius for easier hovering)
            If distanceToTarget <= 10 Then
                If lastToolTipIndex <> -2 Then
                    pointToolTip.SetToolTip(Me, ($"Referenz{vbCrLf}Abfluss: {targetPoint.Item1:0.##}%" & $"{vbCrLf}Grundwasserneubildung: {targetPoint.Item2:0.##}%" & $"{vbCrLf}Evapotranspiration: {targetPoint.Item3:0.##}%"))
                    lastToolTipIndex = -2
                End If
                foundPoint = True
            End If
        End If

        If Not foundPoint Then
            ' Mouse is not hovering over any point - only update if we had a point before (reduces flicker)
            If lastToolTipIndex <> -1 Then
                ' An empty text removes the tooltip from the control.
                pointToolTip.SetToolTip(Me, "")
                lastToolTipIndex = -1
            End If
        End If
        ' Note: When foundPoint = True, tooltip is already set above
    End Sub

    Private Sub TernaryPictureBox_MouseLeave(sender As Object, e As EventArgs)
        pointToolTip.SetToolTip(Me, "")
        lastToolTipIndex = -1 ' Reset index when leaving the control
    End Sub

    ''' <summary>
    ''' Renders the ternary diagram to a high-resolution image for reports.
    ''' </summary>
    ''' <param name="targetWidth">Target width in pixels</param>
    ''' <param name="targetHeight">Target height in pixels</param>
    ''' <param name="targetDPI">Target DPI for the output image (default 300 for print quality)</param>
    ''' <returns>High-resolution image with proportionally scaled elements</returns>
    Public Function RenderToImage(targetWidth As Integer, targetHeight As Integer, Optional targetDPI As Single = 300.0F) As Image
        ' Create high-resolution bitmap
        Dim renderBitmap As New Bitmap(targetWidth, targetHeight, Drawing.Imaging.PixelFormat.Format32bppArgb)
        ' Graphics.FromImage takes this resolution, which is what turns the point-sized fonts
        ' below into pixels. The caller owns the returned bitmap and must dispose it. Non-positive
        ' width or height makes the Bitmap constructor throw ArgumentException.
        renderBitmap.SetResolution(targetDPI, targetDPI)

        ' The layout constants are sized for a 500 px control. A 2000 × 1500 image gives
        ' scaleFactor 3, a 360 px legend and a triangle side of 1500 - 360 - 60 = 1080.
        Dim scaleFactor As Single = CSng(Math.Min(targetWidth, targetHeight) / 500)

        ' Sizes are in points, so GDI+ scales them by the bitmap's DPI rather than by scaleFactor.
        ' For example, 12 pt at 300 DPI is an em size of 50 px.
        Dim scaledFontAxisLabel As New Font("Segoe UI", 12, FontStyle.Regular)
        Dim scaledFontSmallLabel As New Font("Segoe UI", 10, FontStyle.Regular)
        Dim scaledFontLegend As New Font("Segoe UI", 8)

        ' The drawing code below reads these fields. They are swapped for the scaled fonts during
        ' the render and restored afterwards, so a Paint running in between would use the smaller
        ' fonts.
        Dim originalFontAxisLabel As Font = Me.fontAxisLabel
        Dim originalFontSmallAxisLabel As Font = Me.fontSmallAxisLabel
        Dim originalFontLegend As Font = Me.fontLegend
        Me.fontAxisLabel = scaledFontAxisLabel
        Me.fontSmallAxisLabel = scaledFontSmallLabel
        Me.fontLegend = scaledFontLegend

        Dim legendWidth As Integer = CInt(LEGEND_WIDTH * scaleFactor)
        ' The floors keep markers visible on small images. At scaleFactor 0.4 the radii would be 2
        ' and 2.8; they become 3 and 4.
        Dim pointRadius As Integer = CInt(Math.Max(POINT_RADIUS * scaleFactor, 3))
        Dim targetRadius As Integer = CInt(Math.Max(TARGET_RADIUS * scaleFactor, 4))

        Using g As Graphics = Graphics.FromImage(renderBitmap)
            g.SmoothingMode = SmoothingMode.HighQuality
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.CompositingQuality = CompositingQuality.HighQuality
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
            g.Clear(Color.White)

            ' Calculate triangle dimensions
            Dim width As Integer = targetWidth
            Dim height As Integer = targetHeight
            ' Same layout as the Paint handler, with the 20 px margin and 30 px downward shift
            ' scaled. At scaleFactor 1 it matches the screen.
            Dim triangleSize As Integer = Math.Min(width, height) - legendWidth - CInt(20 * scaleFactor)
            Dim centerX As Integer = width \ 2
            Dim centerY As Integer = height \ 2 + CInt(30 * scaleFactor)

            ' Ternary diagram coordinates
            Dim top As New PointF(centerX, centerY - triangleSize / Math.Sqrt(3))
            Dim left As New PointF(centerX - triangleSize / 2, centerY + triangleSize / (2 * Math.Sqrt(3)))
            Dim right As New PointF(centerX + triangleSize / 2, centerY + triangleSize / (2 * Math.Sqrt(3)))

            ' Draw filled triangle with light background
            Using triangleBrush As New SolidBrush(Color.FromArgb(248, 250, 252))
                g.FillPolygon(triangleBrush, {top, left, right})
            End Using

            ' Draw triangle sides
            Dim triangleLineWidth As Single = Math.Max(2.0F * scaleFactor, 1.0F)
            Using penAbfluss As New Pen(ColorAbfluss, triangleLineWidth)
                g.DrawLine(penAbfluss, top, left)
            End Using
            Using penGWN As New Pen(ColorGWN, triangleLineWidth)
                g.DrawLine(penGWN, left, right)
            End Using
            Using penEvapo As New Pen(ColorEvapo, triangleLineWidth)
                g.DrawLine(penEvapo, right, top)
            End Using

            Dim gridOpacity As Integer = 80
            Dim gridLineWidth As Single = Math.Max(1.0F * scaleFactor, 0.5F)
            Dim gridCount As Integer = 4

            Using penEvapo As New Pen(Color.FromArgb(gridOpacity, ColorEvapo), gridLineWidth) With {.DashStyle = DashStyle.Dash}
                For i As Integer = 1 To gridCount
                    Dim t As Double = i / (gridCount + 1)
                    g.DrawLine(penEvapo, InterpolatePoint(left, right, t), InterpolatePoint(top, right, t))
                Next
            End Using

            Using penAbfluss As New Pen(Color.FromArgb(gridOpacity, ColorAbfluss), gridLineWidth) With {.DashStyle = DashStyle.Dot}
                For i As Integer = 1 To gridCount
                    Dim t As Double = i / (gridCount + 1)
                    g.DrawLine(penAbfluss, InterpolatePoint(top, left, t), InterpolatePoint(top, right, t))
                Next
            End Using

            Using penGWN As New Pen(Color.FromArgb(gridOpacity, ColorGWN), gridLineWidth) With {.DashStyle = DashStyle.Dot}
                For i As Integer = 1 To gridCount
                    Dim t As Double = i / (gridCount + 1)
                    g.DrawLine(penGWN, InterpolatePoint(top, left, t), InterpolatePoint(right, left, t))
                Next
            End Using

            ' Draw axis labels
            Dim labelOffset As Single = 60.0F * scaleFactor
            Dim gridLabelOffset As Single = 22.0F * scaleFactor
            Dim triangleCenter = GetTriangleCenter(top, left, right)
            Dim brushGWN As New SolidBrush(ColorGWN)
            Dim brushAbfluss As New SolidBrush(ColorAbfluss)
            Dim brushEvapo As New SolidBrush(ColorEvapo)

            DrawRotatedText(g, "Grundwasserneubildung", fontAxisLabel, brushGWN,
                           ExtrapolateLabelOutside(left, right, triangleCenter, labelOffset),
                           left, right, 0)

            DrawRotatedText(g, "Abfluss", fontAxisLabel, brushAbfluss,
                           ExtrapolateLabelOutside(top, left, triangleCenter, labelOffset),
                           top, left, -60)

            DrawRotatedText(g, "Evapotranspiration", fontAxisLabel, brushEvapo,
                           ExtrapolateLabelOutside(top, right, triangleCenter, labelOffset),
                           top, right, 60)

            Dim gridLabelColor As Color = Color.FromArgb(100, 116, 139)
            Dim gridLabelBrush As New SolidBrush(gridLabelColor)
            For i As Integer = 0 To gridCount + 1
                Dim t As Double = i / (gridCount + 1)

                Dim leftAxisPoint As PointF = InterpolatePoint(right, left, t)
                DrawRotatedText(g, $"{t * 100:0} %", fontSmallAxisLabel, gridLabelBrush, OffsetLabelOutwards(leftAxisPoint, left, right, triangleCenter, gridLabelOffset), InterpolatePoint(top, left, t), InterpolatePoint(top, right, t), 60)

                Dim rightAxisPoint As PointF = InterpolatePoint(top, right, t)
                DrawRotatedText(g, $"{t * 100:0} %", fontSmallAxisLabel, gridLabelBrush, OffsetLabelOutwards(rightAxisPoint, top, right, triangleCenter, gridLabelOffset), InterpolatePoint(left, right, t), InterpolatePoint(top, left, t), -60)

                Dim bottomAxisPoint As PointF = InterpolatePoint(left, top, t)
                DrawRotatedText(g, $"{t * 100:0} %", fontSmallAxisLabel, gridLabelBrush, OffsetLabelOutwards(bottomAxisPoint, left, top, triangleCenter, gridLabelOffset), InterpolatePoint(left, right, t), InterpolatePoint(top, right, t), 0)
            Next
            gridLabelBrush.Dispose()
            brushGWN.Dispose()
            brushAbfluss.Dispose()
            brushEvapo.Dispose()

            ' Draw data points
            For Each dp In dataPoints
                Dim pt As PointF = GetTernaryPoint(dp.Item1, dp.Item2, dp.Item3, top, left, right)
                Using brush As New SolidBrush(dp.Item4)
                    g.FillEllipse(brush, pt.X - pointRadius, pt.Y - pointRadius, 2 * pointRadius, 2 * pointRadius)
                End Using
                Using pen As New Pen(Color.White, Math.Max(scaleFactor, 1.0F))
                    g.DrawEllipse(pen, pt.X - pointRadius, pt.Y - pointRadius, 2 * pointRadius, 2 * pointRadius)
                End Using
            Next

            ' Draw target point
            Dim targetPt As PointF = GetTernaryPoint(targetPoint.Item1, targetPoint.Item2, targetPoint.Item3, top, left, right)
            Using brush As New SolidBrush(PointColors(0))
                g.FillEllipse(brush, targetPt.X - targetRadius, targetPt.Y - targetRadius, 2 * targetRadius, 2 * targetRadius)
            End Using
            Using pen As New Pen(Color.Black, Math.Max(1.5F * scaleFactor, 1.0F))
                g.DrawEllipse(pen, targetPt.X - targetRadius, targetPt.Y - targetRadius, 2 * targetRadius, 2 * targetRadius)
            End Using

            Dim legendX As Integer = width - legendWidth
            Dim legendY As Integer = CInt(LEGEND_START_Y * scaleFactor)
            ' The 10 px circles and 20 px row step are scaled, with floors of 5 and 12 px.
            Dim legendCircleSize As Integer = CInt(Math.Max(10 * scaleFactor, 5))
            Dim legendSpacing As Integer = CInt(Math.Max(20 * scaleFactor, 12))

            For Each dp In dataPoints
                Using brush As New SolidBrush(dp.Item4)
                    Using path As New GraphicsPath()
                        path.AddEllipse(New Rectangle(legendX, legendY, legendCircleSize, legendCircleSize))
                        g.FillPath(brush, path)
                    End Using
                End Using
                Using brush As New SolidBrush(Color.FromArgb(51, 65, 85))
                    g.DrawString(dp.Item5, fontLegend, brush, legendX + legendCircleSize + CInt(5 * scaleFactor), legendY - CInt(2 * scaleFactor))
                End Using
                legendY += legendSpacing
            Next

            Using brush As New SolidBrush(PointColors(0))
                Using path As New GraphicsPath()
                    path.AddEllipse(New Rectangle(legendX, legendY, legendCircleSize, legendCircleSize))
                    g.FillPath(brush, path)
                End Using
            End Using
            Using brush As New SolidBrush(Color.FromArgb(51, 65, 85))
                g.DrawString("Referenz", fontLegend, brush, legendX + legendCircleSize + CInt(5 * scaleFactor), legendY - CInt(2 * scaleFactor))
            End Using
        End Using

        ' Restore before disposing the scaled fonts, so the fields never hold disposed fonts.
        Me.fontAxisLabel = originalFontAxisLabel
        Me.fontSmallAxisLabel = originalFontSmallAxisLabel
        Me.fontLegend = originalFontLegend

        scaledFontAxisLabel.Dispose()
        scaledFontSmallLabel.Dispose()
        scaledFontLegend.Dispose()

        Return renderBitmap
    End Function
End Class
