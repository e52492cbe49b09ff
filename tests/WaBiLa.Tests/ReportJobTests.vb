Imports System.Drawing.Printing
Imports WaBiLa_cr
Imports WaBiLa_dt

Public Class ReportJobTests
    ''' <summary>
    ''' Flattens a tree's node texts depth first, each node before its children.
    ''' </summary>
    Private Shared Function Nodes(n As TreeNodeCollection) As IEnumerable(Of String)
        Return n.Cast(Of TreeNode)().SelectMany(Function(x) {x.Text}.Concat(Nodes(x.Nodes)))
    End Function

    <Fact>
    Public Sub ThePreviewShowsThePagesWithSectionsAndZoomAndPrintsThemToThePrinter()
        Dim f = TwoVariants()
        ' A red 300×100 logo, so a pixel inside it on the first page can be checked for red.
        Dim logo As New Bitmap(300, 100)
        Using g = Graphics.FromImage(logo)
            g.Clear(Color.Red)
        End Using
        clsWABILAOptions.settings.company_logo = logo
        Dim pdfs = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        ' Files already in the PDF folder are listed, so the printed file can be found later as
        ' the one not among them.
        Dim before = If(IO.Directory.Exists(pdfs), IO.Directory.GetFiles(pdfs), {})

        Dim pages As PreviewPageInfo() = Nothing
        Dim map As Dictionary(Of String, Integer) = Nothing
        Dim sections As List(Of String) = Nothing
        Dim zoom = ""
        ' The first answer works the preview. Its PDF and print calls block on their dialogs,
        ' which the timer answers meanwhile: the save dialog, the message, then the print dialog.
        ' The empty last answer takes the next modal form without closing it, where no answer
        ' would close it.
        Using answers As New DialogAnswerer(
            Sub(preview)
                Dim report As WABILAReport = PrivateField(preview, "_report")
                pages = report.PreviewImages
                map = report.PageMap
                sections = Nodes(DialogAnswerer.AllControls(preview).OfType(Of TreeView)().Single().Nodes).ToList()
                CallPrivate(preview, "BtnNextPage_Click", preview, EventArgs.Empty)
                CallPrivate(preview, "BtnZoomIn_Click", preview, EventArgs.Empty)
                zoom = CType(PrivateField(preview, "_cboZoom"), ToolStripComboBox).Text
                CallPrivate(preview, "BtnPDF_Click", preview, EventArgs.Empty)
                CallPrivate(preview, "BtnPrint_Click", preview, EventArgs.Empty)
                preview.Close()
            End Sub,
            ChooseFile(TempPath("Wasserbilanz_Report.pdf")),
            DialogResult.OK,
            DialogResult.OK,
            Sub(preview)
            End Sub)
            CallPrivate(f, "RibbonButton_EIN_Report_Click", f, EventArgs.Empty)
            Assert.StartsWith("Wasserbilanz-Expert Report", answers.Seen(0))
            ' PDF export: without the "Microsoft Print to PDF" printer the code's own message shows
            Assert.StartsWith("PDF-Export: Der PDF-Drucker 'Microsoft Print to PDF' ist nicht verfügbar.", answers.Seen(2))
            Assert.Contains("PDF", answers.Seen(3)) ' the print dialog offers the default printer
        End Using

        Assert.False(f.IsDisposed)
        ' four fixed pages, then the element list and the parameters of each variant
        Assert.Equal(8, pages.Length)
        ' Page numbers 5 to 8 follow the four fixed pages: the element lists of both variants
        ' first, then their parameters.
        Assert.Equal({5, 6, 7, 8}, {"Elementliste_V0", "Elementliste_V1", "Parameter_V0", "Parameter_V1"}.Select(Function(k) map(k)))
        Assert.Contains("3. Wasserbilanzdreieck", sections)
        Assert.Contains("Variante 2  (S. 6)", sections)
        Assert.Contains("Variante 2  (S. 8)", sections)
        Assert.Equal(Color.Red.ToArgb(), CType(pages(0).Image, Bitmap).GetPixel(100, 70).ToArgb()) ' the options' logo
        Assert.Equal(Color.Red.ToArgb(), CType(pages(4).Image, Bitmap).GetPixel(70, 1068).ToArgb()) ' element list: landscape, turned
        Assert.EndsWith("%", zoom)

        ' the printer stand-in (cups-pdf) writes the eight pages to a new PDF
        Dim pdf = "", printed = ""
        ' Polled up to 100 × 300 ms = 30 s until the file ends with %%EOF. Code page 28591 maps
        ' each byte to one character, so the binary PDF reads as text for the regex.
        For i = 1 To 100
            printed = If(IO.Directory.Exists(pdfs), IO.Directory.GetFiles(pdfs).Except(before).FirstOrDefault(), Nothing)
            If printed IsNot Nothing Then pdf = IO.File.ReadAllText(printed, Text.Encoding.GetEncoding(28591))
            If pdf.TrimEnd().EndsWith("%%EOF") Then Exit For
            Threading.Thread.Sleep(300)
        Next
        ' [^s] keeps /Type /Pages tree nodes out, so only page objects count.
        Assert.Equal(8, Text.RegularExpressions.Regex.Matches(pdf, "/Type\s*/Page[^s]").Count)
        ' the printed results tables and element list look as previewed
        Dim png = IO.Path.Combine(IO.Path.GetTempPath(), "wabila-page")
        For Each n In {2, 5}
            ' pdftoppm renders page n at 100 dpi into one file, the given name plus .png. It is
            ' compared with preview image n − 1, the list being zero-based.
            Process.Start("pdftoppm", $"-r 100 -png -f {n} -l {n} -singlefile ""{printed}"" ""{png}""").WaitForExit()
            Using sheet As New Bitmap(png & ".png")
                ' Under 10 % of the inked blocks may differ.
                Assert.True(DifferingBlocks(sheet, pages(n - 1).Image) < 0.1, $"page {n}")
            End Using
        Next
    End Sub

    ''' <summary>Share of the 16×16 blocks with ink on either page whose mean brightness differs clearly.</summary>
    Private Shared Function DifferingBlocks(a As Bitmap, b As Bitmap) As Double
        Assert.Equal(a.Size, b.Size)
        Dim inked = 0, differing = 0
        For y = 0 To a.Height - 16 Step 16
            For x = 0 To a.Width - 16 Step 16
                Dim da = 0.0, db = 0.0
                For i = 0 To 15
                    For j = 0 To 15
                        ' GetBrightness lies in 0 to 1, so summing 256 pixels each divided by 256
                        ' gives the block's mean brightness.
                        da += a.GetPixel(x + i, y + j).GetBrightness() / 256
                        db += b.GetPixel(x + i, y + j).GetBrightness() / 256
                    Next
                Next
                ' A block counts as inked when either page is darker than 0.94 in it.
                If Math.Min(da, db) < 0.94 Then inked += 1
                ' Differing blocks are counted over all blocks. But two blocks both at 0.94 or
                ' brighter differ by at most 0.06, so each block differing by more than 0.12 is
                ' also inked.
                If Math.Abs(da - db) > 0.12 Then differing += 1
            Next
        Next
        Return differing / inked
    End Function
End Class
