Imports C1.Win.C1Chart
Imports WaBiLa_dt

''' <summary>
''' Both charts are checked against the result grid fg_Ausgabe rather than against fixed numbers.
''' </summary>
Public Class ChartJobTests
    <Fact>
    Public Sub BarsPerVariantInTheDiagramColoursAndDeviationsWithTheirLabels()
        Dim f = TwoVariants()
        ' Row 1 of the result grid is the reference and rows 2 and 3 are the variants. Columns 1
        ' to 3 hold RD, GWN and ETa; column 5 feeds the Δa series.
        Dim row = Function(r As Integer, c As Integer) CDbl(f.fg_Ausgabe(r, c))

        ' "Wasserbilanz": reference and one series per variant, RD/GWN/ETa as in the result grid
        Dim bars = f.C1Chart_Bars.ChartGroups.Group0.ChartData.SeriesList
        Assert.Equal({"Referenz", "bebaut", "Variante 2"}, Enumerable.Range(0, bars.Count).Select(Function(i) bars(i).Label))
        ' The ternary diagram keeps one tuple per variant, and Item4 is that variant's colour.
        ' Each variant's bar must reuse that colour. The reference uses index −1.
        Dim points = CType(PrivateField(PrivateField(f, "ternaryBox"), "dataPoints"), IEnumerable(Of Tuple(Of Double, Double, Double, Color, String))).ToList()
        For s = 0 To 2
            For x = 0 To 2
                ' The tolerance of 0.06 allows for the grid's one-decimal rounding, which can be
                ' off by up to 0.05.
                Assert.InRange(CDbl(bars(s).Y(x)) - row(s + 1, x + 1), -0.06, 0.06)
            Next
            Dim colour = If(s = 0, TernaryPictureBox.GetColorFromIndex(-1), points(s - 1).Item4)
            Assert.Equal(colour, bars(s).FillStyle.Color1)
        Next

        ' "Abweichungen": per variant |ΔRD|+|ΔGWN|+|ΔETa|, w-index and Δa, labelled above the bars
        Dim dev = f.C1Chart_Abweichung.ChartGroups.Group0.ChartData.SeriesList
        For v = 0 To 1
            Dim sumMm = Enumerable.Range(1, 3).Sum(Function(c) Math.Abs(row(v + 2, c) - row(1, c)))
            ' The tolerance is wider because the sum is built from several rounded grid values.
            Assert.InRange(CDbl(dev(0).Y(v)) - sumMm, -0.2, 0.2)
            Assert.InRange(CDbl(dev(2).Y(v)) - (row(v + 2, 5) - row(1, 5)), -0.002, 0.002)
        Next
        ' The w-index series is checked only for having one point per variant.
        Assert.Equal(2, dev(1).PointData.Length)
        Assert.Equal({"bebaut", "Variante 2"}, f.C1Chart_Abweichung.ChartArea.AxisX.ValueLabels.Cast(Of ValueLabel)().Select(Function(l) l.Text))
        Dim labels = f.C1Chart_Abweichung.ChartLabels.LabelsCollection.Cast(Of C1.Win.C1Chart.Label)().ToList()
        ' There are 6 labels: 3 series times 2 variants, one label per point.
        Assert.Equal(6, labels.Count)
        For Each l In labels
            Dim y = CDbl(dev(l.AttachMethodData.SeriesIndex).Y(l.AttachMethodData.PointIndex))
            Assert.Equal(FormatNumber(y, 2), l.Text)
            ' Positive values are labelled above the bar. Zero and negative values are labelled
            ' below it.
            Assert.Equal(If(y > 0, LabelCompassEnum.North, LabelCompassEnum.South), l.Compass)
        Next
    End Sub
End Class
