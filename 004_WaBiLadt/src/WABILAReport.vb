Imports System.Drawing.Printing
Imports WaBiLa_cr

Public Class WABILAReport

#Region "Felder"

    Private ReadOnly _project As clsSystem
    Private ReadOnly _companyName As String
    Private ReadOnly _companyLogo As Image
    Private ReadOnly _chartAbweichung As Image
    Private ReadOnly _chartBars As Image
    Private ReadOnly _ternaryImage As Image

    Private _currentPage As Integer = 0     ' wird pro Seite hochgezählt
    Private _totalPages As Integer = 4     ' initial: Seiten 1-4 fix

    Private _printDoc As PrintDocument

    ' Fortschritts-Tracking für Variantenliste (Seiten 5+)
    Private _varianteIndex As Integer = 0
    Private _elementIndex As Integer = 0

    ' Fortschritts-Tracking für Parameterliste (separat nach Varianten)
    Private _paramVarianteIndex As Integer = 0
    Private _paramElementIndex As Integer = 0
    Private _paramIsActive As Boolean = False   ' True wenn Parametersection beginnt
    Private _paramFirstPage As Boolean = True   ' True = Titel noch nicht gezeichnet

    ' Layout-Konstanten
    Private Const MARGIN_LEFT As Integer = 50
    Private Const MARGIN_TOP As Integer = 50
    Private Const HEADER_HEIGHT As Integer = 90
    Private Const FOOTER_HEIGHT As Integer = 40
    Private Const LINE_HEIGHT As Integer = 18
    Private Const SECTION_SPACING As Integer = 15

    ' Schriftarten
    Private ReadOnly _fontTitle As New Font("Segoe UI", 14, FontStyle.Bold)
    Private ReadOnly _fontSectionHeader As New Font("Segoe UI", 11, FontStyle.Bold)
    Private ReadOnly _fontNormal As New Font("Segoe UI", 9, FontStyle.Regular)
    Private ReadOnly _fontBold As New Font("Segoe UI", 9, FontStyle.Bold)
    Private ReadOnly _fontSmall As New Font("Segoe UI", 7, FontStyle.Regular)
    Private ReadOnly _fontHeader As New Font("Segoe UI", 8, FontStyle.Regular)

    ' Brushes und Pens
    Private ReadOnly _brushTitle As New SolidBrush(Color.FromArgb(0, 51, 102))     ' dunkelblau
    Private ReadOnly _brushNormal As New SolidBrush(Color.Black)
    Private ReadOnly _brushGray As New SolidBrush(Color.Gray)
    Private ReadOnly _brushHeaderBg As New SolidBrush(Color.FromArgb(230, 230, 230)) ' hellgrau
    Private ReadOnly _brushRefBg As New SolidBrush(Color.FromArgb(255, 255, 220))   ' hellgelb
    Private ReadOnly _brushCurrentBg As New SolidBrush(Color.FromArgb(220, 235, 255))   ' hellblau
    Private ReadOnly _brushMassnahmeBg As New SolidBrush(Color.FromArgb(240, 240, 240))
    Private ReadOnly _penLine As New Pen(Color.FromArgb(0, 51, 102), 1)
    Private ReadOnly _penThin As New Pen(Color.LightGray, 0.5F)

#End Region

#Region "Properties & Preview-Daten"

    ' Seitennummer-Map für Inhaltsverzeichnis-Vorschau
    ' Key = Inhaltsname (z.B. "Elementliste_V0"), Value = Seitennummer
    Public ReadOnly Property PageMap As Dictionary(Of String, Integer)
        Get
            ' Empty until a pass has run. Print and ExportPDF clear it and refill it during their
            ' own pass.
            Return _pageMap
        End Get
    End Property

    ' Gesamtanzahl Seiten aus letztem Durchlauf (für Vorschau-Navigation)
    Public ReadOnly Property ActualTotalPages As Integer
        Get
            Return _totalPages
        End Get
    End Property

    ' Seiten-Images aus dem letzten Durchlauf (0-basiert)
    ' Null wenn noch kein Durchlauf stattgefunden hat
    Public ReadOnly Property PreviewImages As PreviewPageInfo()
        Get
            ' Nothing until CalculatePageMap has run.
            If _previewController Is Nothing Then Return Nothing
            Return _previewController.GetPreviewPageInfo()
        End Get
    End Property

    Private _pageMap As New Dictionary(Of String, Integer)()
    ' PreviewController hält den letzten Durchlauf (für IndividualPreview)
    Private _previewController As PreviewPrintController = Nothing

#End Region
    ''' <summary>
    ''' Charts and the ternary diagram are captured once here. The report prints these snapshots,
    ''' not the live controls.
    ''' </summary>
    Public Sub New(project As clsSystem,
                   companyName As String,
                   companyLogo As Image,
                   chartAbweichung As C1.Win.C1Chart.C1Chart,
                   chartBars As C1.Win.C1Chart.C1Chart,
                   ternaryBox As TernaryPictureBox)
        _project = project
        ' Nothing becomes an empty string, which header and footer treat as no company name.
        _companyName = If(companyName, "")
        _companyLogo = companyLogo
        _chartAbweichung = CaptureChart(chartAbweichung)
        _chartBars = CaptureChart(chartBars)

        ' TernaryPictureBox direkt als Image rendern – unabhängig von Druckmargins
        If ternaryBox IsNot Nothing AndAlso ternaryBox.Width > 0 AndAlso ternaryBox.Height > 0 Then
            Dim ReferenzBreite_mm As Single = 174.8F
            Dim ReferenzHöhe_mm As Single = 261.8F
            Dim FreierRand_mm As Single = 65.0F

            ' Renderauflösung 300 dpi
            Dim renderW As Integer = CInt(ReferenzBreite_mm / 25.4F * 300F)
            Dim renderH As Integer = CInt(((ReferenzHöhe_mm - FreierRand_mm) / 25.4F * 300F))
            ' Seitenverhältnis 3:2 (Breite:Höhe)
            Dim targetW As Integer = renderW
            ' 2065 × 2 / 3 → 1377 px, below 2324, so the width stays and the image is 2065×1377.
            ' The clamp only applies when the 3:2 height exceeds the free height.
            Dim targetH As Integer = CInt(targetW * 2 / 3)
            If targetH > renderH Then
                targetH = renderH
                targetW = CInt(targetH * 3 / 2)
            End If

            _ternaryImage = ternaryBox.RenderToImage(targetW, targetH, 300F)
        Else
            _ternaryImage = Nothing
        End If
    End Sub

#Region "Öffentliche Methoden"

    ''' Berechnet die Seitennummer-Map durch einen echten PrintDocument-Pass.
    ''' Befüllt _pageMap mit Seitenname → Seitennummer.
    ''' Gesamtlogik vollständig über den .NET Print-Stack, kein paralleles Statusmanagement.
    Public Sub CalculatePageMap()
        ' Map and counters are cleared first because the same instance can run several passes
        ' (preview, print, PDF).
        _pageMap.Clear()
        ResetPageState()

        ' PreviewPrintController puffert die Seiten-Images und macht sie
        ' danach abrufbar (volle Auflösung, keine nochmalige Berechnung nötig).
        _previewController = New PreviewPrintController()
        Dim pd As New PrintDocument()
        pd.DefaultPageSettings.Landscape = False
        pd.DefaultPageSettings.Margins = New Margins(50, 50, 50, 50)
        pd.DocumentName = "Wasserbilanz-Expert Report"
        ' WICHTIG: Controller als PrintController übergeben, sonst gibt GetPreviewPageInfo() Nothing
        pd.PrintController = _previewController
        AddHandler pd.QueryPageSettings, AddressOf OnQueryPageSettings
        AddHandler pd.PrintPage, AddressOf OnPrintPage
        Try
            pd.Print()
        Catch
            ' Controller puffert auch bei Fehler noch die bis dahin fertigen Seiten
        End Try
        pd.Dispose()
        ' Counters are reset again so a later Print or ExportPDF starts from page 1. _pageMap and
        ' _totalPages keep the results of this pass.
        ResetPageState()
    End Sub

    ''' <summary>
    ''' Zeigt den Report in einer angepassten Print-Vorschau an.
    ''' </summary>
    Public Sub ShowPreview()
        CalculatePageMap()
        ' The form reads PageMap and PreviewImages, so the pass above must finish first.
        Dim previewForm As New WABILAReportPreview(Me)
        previewForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Druckt den Report via PrintDialog.
    ''' </summary>
    Public Sub Print()
        ' Page state lives in instance fields shared by all passes and must start at zero for each
        ' new document.
        ResetPageState()
        _pageMap.Clear()
        Dim printDoc As New PrintDocument()
        ' Ränder 50px auf alle Seiten gleich, Landscape wird pro Seite in OnQueryPageSettings gesetzt
        printDoc.DefaultPageSettings.Landscape = False
        printDoc.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDoc.DocumentName = "Wasserbilanz-Expert Report"

        ' Seitengrößen pro Seite einstellen
        AddHandler printDoc.QueryPageSettings, AddressOf OnQueryPageSettings

        AddHandler printDoc.PrintPage, AddressOf OnPrintPage

        Dim pDialog As New PrintDialog()
        pDialog.Document = printDoc
        ' Cancelling the print dialog prints nothing. The document is disposed either way.
        If pDialog.ShowDialog() = DialogResult.OK Then
            printDoc.Print()
        End If
        printDoc.Dispose()
    End Sub

    Public Sub ExportPDF()

        Dim dlg As New SaveFileDialog()
        dlg.Filter = "PDF Datei|*.pdf"
        dlg.Title = "Report als PDF speichern"
        dlg.FileName = "Wasserbilanz_Report.pdf"
        ' Cancelling the save dialog leaves all state untouched.
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub

        ResetPageState()
        _pageMap.Clear()
        Dim printDoc As New PrintDocument()
        printDoc.DefaultPageSettings.Landscape = False
        printDoc.DefaultPageSettings.Margins = New Drawing.Printing.Margins(50, 50, 50, 50)
        printDoc.DocumentName = "Wasserbilanz-Expert Report"
        AddHandler printDoc.QueryPageSettings, AddressOf OnQueryPageSettings
        AddHandler printDoc.PrintPage, AddressOf OnPrintPage

        ' Output goes to the file chosen above through the named PDF printer. If that printer is
        ' missing, IsValid is False and nothing is printed.
        Try
            printDoc.PrinterSettings.PrinterName = "Microsoft Print to PDF"
        Catch ex As NullReferenceException
            ' Mono throws here for a printer that is not installed; the name stays set, IsValid False.
        End Try
        printDoc.PrinterSettings.PrintToFile = True
        printDoc.PrinterSettings.PrintFileName = dlg.FileName
        If printDoc.PrinterSettings.IsValid Then
            printDoc.Print()
            MessageBox.Show($"Report wurde gespeichert als:{vbCrLf}{dlg.FileName}",
                            "Export erfolgreich", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Der PDF-Drucker 'Microsoft Print to PDF' ist nicht verfügbar." & vbCrLf &
                "Bitte verwenden Sie die Druckvorschau und wählen Sie einen PDF-Drucker.",
                "PDF-Export", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        printDoc.Dispose()
    End Sub

#End Region

#Region "Private Hilfsmethoden"

    Private Sub ResetPageState()
        _currentPage = 0
        _varianteIndex = 0
        _elementIndex = 0
        _paramVarianteIndex = 0
        _paramElementIndex = 0
        _paramIsActive = False
        _paramFirstPage = True
    End Sub

    ''' <summary>
    ''' Wird von QueryPageSettings aufgerufen.
    ''' Setzt Querformat ab Seite 5 für die Elementliste, sonst Hochformat.
    ''' </summary>
    Private Sub OnQueryPageSettings(sender As Object, e As QueryPageSettingsEventArgs)
        Dim nextSeite = _currentPage + 1 ' OnQueryPageSettings läuft VOR OnPrintPage, _currentPage zeigt auf letzte gedruckte Seite
        ' Orientation is chosen from the phase flag as the previous page left it. The last
        ' element-list page sets the flag, so the first parameter page and all later ones come out
        ' portrait.
        If nextSeite >= 5 AndAlso Not _paramIsActive Then
            e.PageSettings.Landscape = True
        Else
            e.PageSettings.Landscape = False
        End If
    End Sub

    ''' <summary>
    ''' Zeichnet eine Berichtsseite. Wird 4 oder mehr mal aufgerufen, je nach Anzahl an
    ''' Varianten: für die definierten Seiten 1-4 und je 1 Seite je Variante.
    ''' </summary>
    Private Sub OnPrintPage(sender As Object, e As PrintPageEventArgs)
        ' Mono: its printer graphics mixes units and drops text, and it ignores the page's Landscape.
        ' The page is drawn on a bitmap (3 pixels per unit for the printer), turned if landscape.
        If TypeOf sender Is PrintDocument AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            Dim scale = If(CType(sender, PrintDocument).PrintController.IsPreview, 1, 3)
            Dim pageSize = If(e.PageSettings.Landscape, New Size(e.PageBounds.Height, e.PageBounds.Width), e.PageBounds.Size)
            Using page As New Bitmap(pageSize.Width * scale, pageSize.Height * scale)
                Using pg = Graphics.FromImage(page)
                    pg.Clear(Color.White)
                    pg.ScaleTransform(scale, scale)
                    Dim pe As New PrintPageEventArgs(pg, e.MarginBounds, New Rectangle(Point.Empty, pageSize), e.PageSettings)
                    OnPrintPage(Me, pe)
                    e.HasMorePages = pe.HasMorePages
                End Using
                If e.PageSettings.Landscape Then page.RotateFlip(RotateFlipType.Rotate270FlipNone)
                e.Graphics.DrawImage(page, e.PageBounds)
            End Using
            Return
        End If
        Dim g As Graphics = e.Graphics
        Dim bounds As System.Drawing.Rectangle = e.MarginBounds
        Dim yPos As Single = bounds.Top

        _currentPage += 1
        ' _totalPages wird nach dem jeweiligen Aufruf auf _currentPage gesetzt
        ' → alle pro Seite gedruckten Inhalte werden vorhanden sein
        ' Seite 1 reserviert für Grunddaten
        ' Seite 2 reserviert für Ergebnisse

        ' Kopfbereich (Logo, Firma, Projektname)
        yPos = DrawHeader(g, bounds, yPos)

        Select Case _currentPage
            Case 1
                yPos = DrawPage1_Grunddaten(g, bounds, yPos)
            Case 2
                yPos = DrawPage2_Ergebnisse(g, bounds, yPos)
            Case 3
                yPos = DrawPage3_Dreieck(g, bounds, yPos)
            Case 4
                yPos = DrawPage4_Grafiken(g, bounds, yPos)
            Case Else
                ' Fall 1: Weitere Elemente in aktuellen Variante
                ' Fall 2: Nächste Variante
                ' Fall 3: Phasenwechsel Elementliste → Parameterliste
                ' Fall 4: Weitere Parameter in aktueller Variante
                ' Fall 5: Nächste Variante mit Parametern
                ' Fall 6: Ende
                If Not _paramIsActive Then
                    yPos = DrawPage5_Elementliste(g, bounds, yPos)
                Else
                    yPos = DrawPage6_Parameterliste(g, bounds, yPos)
                End If
        End Select
        ' ─── Footer: unten innerhalb der MarginBounds ───
        DrawFooter(g, bounds)
        ' Prüfen ob weitere Seiten folgen
        If _currentPage < 4 Then
            e.HasMorePages = True
        ElseIf _currentPage = 4 Then
            ' Mindestens 1 Variantenseite immer vorhanden (auch leere Varianten)
            e.HasMorePages = True
        Else
            ' Each variant ends its page only after its sum row. The index reaches the count only
            ' once the last variant is fully drawn, and until then more pages follow.
            If Not _paramIsActive Then
                ' Phase: Elementliste noch in Arbeit oder gerade gestartet
                If _varianteIndex < _project.VariantenListe.Count Then
                    e.HasMorePages = True
                Else
                    ' Elementliste abgeschlossen → Parameterliste starten
                    _paramIsActive = True
                    ' The flag has just been set at the end of the last element-list page, so
                    ' OnQueryPageSettings already sees the parameter phase when it sets up the
                    ' next page.
                    _paramVarianteIndex = 0
                    _paramElementIndex = 0
                    ' HasMorePages: nur noch wenn wirklich Parameter existieren
                    e.HasMorePages = HasMoreParameters()
                End If
            Else
                ' Phase: Parameterliste aktiv
                e.HasMorePages = HasMoreParameters()
            End If
        End If

        ' While a pass runs this stays one page behind. It equals the last page number once
        ' HasMorePages turns False. The starting value 4 only covers the fixed pages.
        _totalPages = _currentPage
    End Sub

    ''' <summary>
    ''' Gibt True zurück wenn noch Seiten der Phasen Elementliste/Parameterliste folgen.
    ''' Behandelt beide Phasen sequenziell: Elementliste → dann Parameterliste.
    ''' </summary>
    Private Function HasMoreElements() As Boolean
        ' Side effect: once all variants are done, the first call switches to the parameter phase
        ' and returns True. Only the next call returns False.
        Dim result As Boolean
        If _varianteIndex < _project.VariantenListe.Count Then
            result = True
        Else
            If Not _paramIsActive Then
                ' Elementliste abgeschlossen → Parameterliste beginnt
                _paramIsActive = True
                _paramVarianteIndex = 0
                _paramElementIndex = 0
                result = True
            Else
                result = False
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Gibt True zurück wenn noch Parameter zum Rendern vorhanden sind.
    ''' </summary>
    Private Function HasMoreParameters() As Boolean
        ' Scans whole variants from the current one onward. An element that did not fit on the
        ' previous page still has parameters, so a break in the middle of a variant always yields
        ' True. Outside the parameter phase the answer is always False.
        If Not _paramIsActive Then Return False
        For pv As Integer = _paramVarianteIndex To _project.VariantenListe.Count - 1
            For Each elem As clsSystemelement In _project.VariantenListe(pv).SystemelementeListe
                If elem.Parameter IsNot Nothing AndAlso elem.Parameter.Count > 0 Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Bild-Capture für Diagramme: weißer Hintergrund, vergrößerte Schriften</summary>
    Private Function CaptureChart(chart As C1.Win.C1Chart.C1Chart) As Image
        Try
            ' Originale Eigenschaften sichern
            Dim origBackColor = chart.BackColor
            Dim origThemeBg = chart.ChartArea.Style.BackColor
            Dim origW = chart.Width
            Dim origH = chart.Height
            Dim origDock = chart.Dock
            Dim origAnchor = chart.Anchor
            Dim origChartFont = chart.Font                 ' Schriftgröße für's Rendern hochskalieren
            Dim origAxisXFont = chart.ChartArea.AxisX.Font
            Dim origAxisYFont = chart.ChartArea.AxisY.Font
            Dim origLegendFont = chart.Legend.Style.Font
            ' Fonts are tripled to 48 pt (labels 36 pt) because the image is rendered at 3600×2000
            ' and then shrunk onto the page, which shrinks the text with it.
            Dim scale As Single = 3
            Dim chartFontLarge As New Font(origChartFont.FontFamily,
                                     16.0F * scale, origChartFont.Style)
            Dim axisXFontLarge As New Font(origAxisXFont.FontFamily,
                                               16.0F * scale, origAxisXFont.Style)
            Dim legendFontLarge As New Font(origLegendFont.FontFamily,
                                               16.0F * scale, origLegendFont.Style)
            chart.Font = chartFontLarge
            chart.ChartArea.AxisX.Font = axisXFontLarge
            chart.ChartArea.AxisY.Font = axisXFontLarge
            chart.Legend.Style.Font = legendFontLarge
            ' Labels vergrößern
            Dim origLabelFonts As New List(Of Font)
            ' Label fonts are kept by position and restored by position below. The label
            ' collection must not change between the two loops.
            For Each lbl As C1.Win.C1Chart.Label In chart.ChartLabels.LabelsCollection
                origLabelFonts.Add(lbl.Style.Font)
                lbl.Style.Font = New Font(lbl.Style.Font.FontFamily,
                                           12.0F * scale, lbl.Style.Font.Style)
            Next
            ' Weiß setzen für bessere Darstellung im Bericht
            chart.BackColor = Color.White
            chart.ChartArea.Style.BackColor = Color.White
            ' The fixed 3600×2000 output gives a 9:5 image. Page 4 scales it into a box of half
            ' the remaining height.
            Dim img As Image = chart.GetImage(Imaging.ImageFormat.Bmp,
                                              New Size(3600, 2000))
            ' Originale Eigenschaften wiederherstellen
            chart.Size = New Size(origW, origH)
            chart.Dock = origDock
            chart.Anchor = origAnchor
            chart.BackColor = origBackColor
            chart.ChartArea.Style.BackColor = origThemeBg
            chart.Font = origChartFont
            chart.ChartArea.AxisX.Font = origAxisXFont
            chart.ChartArea.AxisY.Font = origAxisYFont
            chart.Legend.Style.Font = origLegendFont
            Dim idx As Integer = 0
            For Each lbl As C1.Win.C1Chart.Label In chart.ChartLabels.LabelsCollection
                If idx < origLabelFonts.Count Then
                    Dim largeLabelFont As Font = lbl.Style.Font
                    lbl.Style.Font = origLabelFonts(idx)
                    largeLabelFont.Dispose()
                End If
                idx += 1
            Next
            chartFontLarge.Dispose()
            axisXFontLarge.Dispose()
            legendFontLarge.Dispose()
            Return img
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Rendert das Control in ein hochskaliertes Bild
    ''' </summary>
    Private Function CaptureControl(ctrl As Control) As Image
        Try
            ' A bitmap of zero width or height cannot be created, so Nothing is returned.
            If ctrl Is Nothing OrElse ctrl.Width = 0 OrElse ctrl.Height = 0 Then
                Return Nothing
            End If

            ' Bild in dreifacher Größe mit 300 dpi erzeugen
            Dim scale As Integer = 3
            ' Example: a 400×300 control gives a 1200×900 bitmap tagged 300 dpi, i.e. 4×3 inches.
            ' Its detail is still that of the 1:1 rendering.
            Dim largeW As Integer = ctrl.Width * scale
            Dim largeH As Integer = ctrl.Height * scale

            ' Step 1: Normal rendern (1:1)
            Dim normalBmp As New Bitmap(ctrl.Width, ctrl.Height)
            ctrl.DrawToBitmap(normalBmp, New System.Drawing.Rectangle(0, 0, ctrl.Width, ctrl.Height))

            ' Step 2: Hochauflösend skalieren mit Anti-Aliasing
            Dim largeBmp As New Bitmap(largeW, largeH, Imaging.PixelFormat.Format32bppArgb)
            largeBmp.SetResolution(300, 300)

            Using g As Graphics = Graphics.FromImage(largeBmp)
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                g.Clear(Color.White)
                g.DrawImage(normalBmp, 0, 0, largeW, largeH)
            End Using

            normalBmp.Dispose()

            Return largeBmp

        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Zeichnet den Kopfbereich mit Logo, Firmenname und Projektname.
    ''' </summary>
    Private Function DrawHeader(g As Graphics, bounds As Rectangle,
                               ByVal yPos As Single) As Single
        Dim startY As Single = yPos
        Dim headerH As Integer = HEADER_HEIGHT
        Dim textX As Integer = 0     ' X-Position für Projektnamen (startet links)

        ' Logo links oben, falls vorhanden
        If _companyLogo IsNot Nothing Then
            Dim logoRect As Rectangle
            ' Example: a 300×100 logo (ratio 3 > 1.5) gets a 150×90 box and is scaled to 150×50. A
            ' 100×100 logo fills the 90×90 box.
            If _companyLogo.Width > _companyLogo.Height * 1.5 Then
                ' Liegendes Logo: Breiterer Bereich
                logoRect = ScaleImageToFit(_companyLogo, bounds.Left, CInt(yPos), 150, headerH)
            Else
                ' Normales Logo: quadratischer Bereich
                logoRect = ScaleImageToFit(_companyLogo, bounds.Left, CInt(yPos), headerH, headerH)
            End If
            g.DrawImage(_companyLogo, logoRect)
            ' textX is relative to bounds.Left. With the 150×50 logo the text starts 180 units
            ' right of the margin.
            textX = logoRect.Width + 30   ' 30px Abstand zwischen Logo-Ende und Firmenname
        End If

        ' Startposition für Text-Blöcke
        Dim textStartX As Integer = bounds.Left + textX

        ' Firmenname über dem Projektnamen, falls nicht leer
        If Not String.IsNullOrWhiteSpace(_companyName) Then
            g.DrawString(_companyName, _fontBold, _brushNormal,
                         textStartX, yPos + 10)
        End If

        ' Projektname
        Dim projLabel As String = ""
        If _project.Name IsNot Nothing Then
            projLabel = _project.Name
        End If

        g.DrawString(projLabel, _fontTitle, _brushTitle,
                     textStartX, yPos + 35)

        ' Trennlinie
        yPos = startY + HEADER_HEIGHT
        g.DrawLine(_penLine, bounds.Left, yPos, bounds.Right, yPos)
        yPos += SECTION_SPACING

        Return yPos
    End Function

    ''' <summary>
    ''' Seite 1: Grunddaten. Soll dem Anwender erlauben, die Daten sofort auf Richtigkeit zu überprüfen.
    ''' </summary>
    Private Function DrawPage1_Grunddaten(g As Graphics, bounds As Rectangle,
                                          ByVal yPos As Single) As Single
        ' ─── 1. Grunddaten ─────────────────────────────────────────────────────
        g.DrawString("1. Grunddaten", _fontSectionHeader, _brushTitle,
                     bounds.Left, yPos)
        yPos += LINE_HEIGHT * 2  ' space nach Sectiontitel

        ' Projekt
        Dim col1X As Integer = bounds.Left + 20
        Dim col2X As Integer = bounds.Left + 250

        g.DrawString("Projekt", _fontBold, _brushNormal, bounds.Left, yPos)
        yPos += LINE_HEIGHT + 5
        yPos = DrawDataRow(g, col1X, col2X, yPos,
                           "Name:", _project.Name)
        yPos += SECTION_SPACING
        g.DrawString("Gebietsdaten", _fontBold, _brushNormal, bounds.Left, yPos)
        yPos += LINE_HEIGHT + 5
        With _project.UnbebauterZustand
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                    "Bruttobauland:", $"{ .Groesse_m2:0.0} m²")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                    "kf-Wert:", $"{ .kfWert_mmh:0.00} mm/h")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                    "Niederschlag:", $"{ .Niederschlag_mm:0.0} mm/a")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                    "pot. Verdunstung:", $"{ .Verdunstung_mm_pot:0.0} mm/a")
        End With
        yPos += SECTION_SPACING
        g.DrawString("Standortdaten", _fontBold, _brushNormal, bounds.Left, yPos)
        yPos += LINE_HEIGHT + 5
        With _project.UnbebauterZustand.GWNeuData.GWNeuData
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                       "Boden:", .BodenBeschreibung)
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                       "Gefälle:", $"{ .ReliefGefalleProzentBeschreibung} %")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                       "Grundwasserflurabstand:", $"{ .GWFlurBeschreibung} m")
        End With

        ' ─── (aktueller) Unbebauter Zustand als Referenz ───────────────────
        yPos += SECTION_SPACING
        g.DrawString("Unbebauter Zustand (Referenz)", _fontBold, _brushNormal, bounds.Left, yPos)
        yPos += LINE_HEIGHT + 5
        With _project.UnbebauterZustand
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                "Abfluss:", $"{ .Abfluss_mm:0.0} mm/a  (a = {.aAbfluss:0.000})")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                "Grundwasserneubildung:", $"{ .GWN_mm:0.0} mm/a  (g = {.aGWN:0.000})")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                "Verdunstung:", $"{ .Verdunstung_mm:0.0} mm/a  (v = {.aVerdunstung:0.000})")
            yPos = DrawDataRow(g, col1X, col2X, yPos,
                "Entnahme:", $"{ .Entnahme_mm:0.0} mm/a  (e = {.aEntnahme:0.000})")
        End With
        Return yPos
    End Function

    ''' <summary>
    ''' Seite 2: Zeigt die Ergebnisse des aktuellen Bearbeitungsstandes.
    ''' </summary>
    Private Function DrawPage2_Ergebnisse(g As Graphics, bounds As Rectangle,
                                         yPos As Single) As Single
        g.DrawString("2. Ergebnisse der Wasserbilanzberechnung", _fontSectionHeader, _brushTitle,
                     bounds.Left, yPos)
        yPos += LINE_HEIGHT * 2  ' space nach Sectiontitel

        ' ─── 2a. Tabelle: Abflüsse ─────────────────────────────────────────────
        Dim wvAbfluesse() As Integer = {110, 90, 90, 90, 90, 45, 45, 45, 45}
        Dim hAbfluesse = {"Variante", "RD (mm/a)", "GWN (mm/a)", "ETa (mm/a)",
                          "E (mm/a)", "a (-)", "g (-)", "v (-)", "e (-)"}

        yPos = DrawTableHeader(g, bounds.Left, yPos, wvAbfluesse, hAbfluesse)

        ' 1. Bezugszustand (gelb)
        With _project.UnbebauterZustand
            Dim row = {"Referenz",
                    $"{ .Abfluss_mm:0.0}",
                    $"{ .GWN_mm:0.0}",
                    $"{ .Verdunstung_mm:0.0}",
                    $"{ .Entnahme_mm:0.0}",
                    $"{ .aAbfluss:0.000}",
                    $"{ .aGWN:0.000}",
                    $"{ .aVerdunstung:0.000}",
                    $"{ .aEntnahme:0.000}"}
            yPos = DrawTableRow(g, bounds.Left, yPos, wvAbfluesse, row, _brushRefBg)
        End With

        ' 2. Bebaute Zustände
        For Each v In _project.VariantenListe
            With v.BebauterZustand
                Dim row = {v.NameVariante,
                        $"{ .Abfluss_mm:0.0}",
                        $"{ .GWN_mm:0.0}",
                        $"{ .Verdunstung_mm:0.0}",
                        $"{ .Entnahme_mm:0.0}",
                        $"{ .aAbfluss:0.000}",
                        $"{ .aGWN:0.000}",
                        $"{ .aVerdunstung:0.000}",
                        $"{ .aEntnahme:0.000}"}
                yPos = DrawTableRow(g, bounds.Left, yPos, wvAbfluesse, row, Nothing)
            End With
        Next

        ' ─── 2b. Tabelle: Volumina ─────────────────────────────────────────────
        yPos += SECTION_SPACING * 2
        g.DrawString("Volumen je Variante", _fontBold, _brushNormal,
                         bounds.Left, yPos)
        yPos += LINE_HEIGHT + 5

        Dim wvVolumina() As Integer = {110, 100, 100, 100, 100, 100}
        Dim hVolumina = {"Variante", "Fläche (m²)", "RD (m³/a)", "GWN (m³/a)",
                         "ETa (m³/a)", "E (m³/a)"}
        yPos = DrawTableHeader(g, bounds.Left, yPos, wvVolumina, hVolumina)

        ' 1. Bezugszustand (gelb)
        With _project.UnbebauterZustand
            Dim row = {"Referenz",
                       $"{ .Groesse_m2:0.0}",
                       $"{ .Abfluss_m3:0.0}",
                       $"{ .GWN_m3:0.0}",
                       $"{ .Verdunstung_m3:0.0}",
                       $"{ .Entnahme_m3:0.0}"}
            yPos = DrawTableRow(g, bounds.Left, yPos, wvVolumina, row, _brushRefBg)
        End With
        ' 2. Bebaute Zustände
        For Each v In _project.VariantenListe
            With v.BebauterZustand
                Dim row = {v.NameVariante,
                           $"{ .Groesse_m2:0.0}",
                           $"{ .Abfluss_m3:0.0}",
                           $"{ .GWN_m3:0.0}",
                           $"{ .Verdunstung_m3:0.0}",
                           $"{ .Entnahme_m3:0.0}"}
                yPos = DrawTableRow(g, bounds.Left, yPos, wvVolumina, row, Nothing)
            End With
        Next

        ' ─── 2c. Tabelle: Abweichungen von (aktuellem) Unbebaut ─────────────────

        yPos += SECTION_SPACING * 2
        g.DrawString("Abweichungen vom unbebaunten Zustand", _fontBold,
                     _brushNormal, bounds.Left, yPos)
        yPos += LINE_HEIGHT + 5
        ' Absolute Abweichungen (Summenwerte)
        Dim wvAbweich() As Integer = {110, 80, 80, 80}
        Dim hAbweich = {"Variante", "Δa (-)", "Δg (-)", "Δv (-)"}
        yPos = DrawTableHeader(g, bounds.Left, yPos, wvAbweich, hAbweich)

        For Each v In _project.VariantenListe
            ' Deltas are differences of the shares a, g and v, not of the mm/a values.
            Dim dA_a As Double = v.BebauterZustand.aAbfluss - _project.UnbebauterZustand.aAbfluss
            Dim dA_g As Double = v.BebauterZustand.aGWN - _project.UnbebauterZustand.aGWN
            Dim dA_v As Double = v.BebauterZustand.aVerdunstung - _project.UnbebauterZustand.aVerdunstung

            ' Positive and negative deltas get an explicit sign, and exactly zero prints as 0.000.
            ' Example: 0.312 − 0.250 → +0.062.
            Dim row = {v.NameVariante,
                       $"{dA_a:+0.000;-0.000;0.000}",
                       $"{dA_g:+0.000;-0.000;0.000}",
                       $"{dA_v:+0.000;-0.000;0.000}"}
            yPos = DrawTableRow(g, bounds.Left, yPos, wvAbweich, row, Nothing)
        Next

        Return yPos
    End Function

    ''' <summary>
    ''' Seite 3: Zeigt das Wasserbilanzdreieck.
    ''' </summary>
    Private Function DrawPage3_Dreieck(g As Graphics, bounds As Rectangle,
                                        yPos As Single) As Single
        g.DrawString("3. Wasserbilanzdreieck", _fontSectionHeader, _brushTitle,
                        bounds.Left, yPos)
        yPos += 28  ' space nach Sectiontitel

        ' ─── Ternary Image ──────────────────────────────────────────────────────
        If _ternaryImage IsNot Nothing Then
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
            ' Verfügbare Höhe unter Diagramm-Überschrift berechnen:
            ' bounds.Bottom ist die Unterkante der MarginBounds (50px Rand),
            ' FOOTER_HEIGHT reserviert den Bereich unten (Footer darf nicht überlappt werden)
            Dim availableH As Integer = CInt(bounds.Bottom - FOOTER_HEIGHT - yPos - SECTION_SPACING)
            Dim availableW As Integer = bounds.Width
            ' The image keeps its 3:2 shape. It is centered horizontally and aligned to the top
            ' under the title.
            Dim destRect = ScaleImageToFit(_ternaryImage,
                              bounds.Left, CInt(yPos),
                              availableW, availableH)
            g.DrawImage(_ternaryImage, destRect)
            yPos += CInt(destRect.Height + SECTION_SPACING)
        Else
            g.DrawString("  (kein Wasserbilanzdreieck verfügbar)", _fontNormal, _brushGray,
                         bounds.Left + 20, yPos)
            yPos += LINE_HEIGHT
        End If

        Return yPos
    End Function

    ''' <summary>
    ''' Seite 4: Zeigt die Diagramme der grafischen Auswertung.
    ''' </summary>
    Private Function DrawPage4_Grafiken(g As Graphics, bounds As Rectangle,
                                        yPos As Single) As Single

        ' ─── 4. Grafische Auswertung ────────────────────────────────────────────
        g.DrawString("4. Grafische Auswertung", _fontSectionHeader, _brushTitle,
                     bounds.Left, yPos)
        yPos += LINE_HEIGHT * 2


        ' Bildeinstellungen
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality

        ' Verfügbare Höhe für beide Diagramme berechnen und halbieren
        ' bounds.Bottom - FOOTER_HEIGHT = harter Bildrand ohne Footer-Reserve
        ' abzüglich Überschriften und Abstände
        Dim availableH As Integer = CInt(bounds.Bottom - FOOTER_HEIGHT - yPos - LINE_HEIGHT * 4 - SECTION_SPACING)
        ' Each chart box gets half the height even when the other chart is missing.
        Dim imgH As Integer = CInt(availableH / 2)
        Dim imgW As Integer = bounds.Width

        ' ─── 4a. Diagramm Abweichungen ──────────────────────────────────────────
        If _chartAbweichung IsNot Nothing Then
            g.DrawString("Abweichung vom unbebaunten Zustand", _fontBold, _brushNormal,
                         bounds.Left, yPos)
            yPos += LINE_HEIGHT + 3
            Dim dest1 = ScaleImageToFit(_chartAbweichung, bounds.Left, CInt(yPos),
                                        imgW, imgH)
            g.DrawImage(_chartAbweichung, dest1)
            yPos += CInt(dest1.Height + SECTION_SPACING)
        End If

        ' ─── 4b. Diagramm Balkenvergleich ───────────────────────────────────────
        If _chartBars IsNot Nothing Then
            g.DrawString("Wasserbilanz-Vergleich", _fontBold, _brushNormal,
                         bounds.Left, yPos)
            yPos += LINE_HEIGHT + 3
            Dim dest2 = ScaleImageToFit(_chartBars, bounds.Left, CInt(yPos),
                                        imgW, imgH)
            g.DrawImage(_chartBars, dest2)
            yPos += CInt(dest2.Height + SECTION_SPACING)
        End If


        ' ─── Elementliste je Variante (Start) ────────────────────────────────
        _varianteIndex = 0
        _elementIndex = 0
        Return yPos
    End Function
    ''' <summary>
    ''' Seite 5+: Wird so oft aufgerufen, wie Varianten existieren. Kann zu mehr als einer Seite
    ''' je Variante führen, falls der Text nicht auf eine Seite passt.
    ''' </summary>
    Private Function DrawPage5_Elementliste(g As Graphics, bounds As Rectangle,
                                          yPos As Single) As Single

        ' ─── 5. Elementliste je Variante ────────────────────────────────────
        If _currentPage = 5 Then
            g.DrawString("5. Elementliste je Variante", _fontSectionHeader,
                         _brushTitle, bounds.Left, yPos)
            yPos += LINE_HEIGHT * 2
        End If
        Dim w = bounds.Width

        ' Spaltenbreiten: # | Name | Typ | FlächeTot | Entwässert | a | g | v | e | RD | GWN | ETa | Entn.
        Dim wv() As Integer = {30, 140, 150, 75, 120, 55, 55, 55, 55, 75, 75, 75, 75}

        ' Spaltenbreiten an verfügbare Breite anpassen
        Dim totalDefault As Integer = wv.Sum()
        ' Extra width is spread evenly and the remainder goes to the first column. A narrower page
        ' keeps the default widths. Example: 1035 default and width 1069 → extraW 34, 2 per
        ' column, first column +8.
        Dim extraW As Integer = w - totalDefault
        If extraW > 0 Then
            Dim perCol As Integer = extraW \ wv.Length
            For i = 0 To wv.Length - 1 : wv(i) += perCol : Next
            wv(0) += extraW - perCol * wv.Length   ' Rest in erste Spalte
        End If

        Dim headers = {"#", "Name", "Typ", "Fläche (m²)", "Entwässert in",
                       "a (-)", "g (-)", "v (-)", "e (-)",
                       "RD (m³)", "GWN (m³)", "ETa (m³)", "Entn. (m³)"}

        ' Maximale Y-Position auf dieser Seite
        Dim yMax As Single = bounds.Bottom - FOOTER_HEIGHT - LINE_HEIGHT ' vorhandenen Platz besser nutzen

        ' Prüfen ob noch Varianten übrig
        If _varianteIndex >= _project.VariantenListe.Count Then
            ' Ende erreicht – Seite abschließen
            Return yPos
        End If

        ' Only reached with a variant left. With no variants at all, the check above ends page 5
        ' with just the section title, and OnPrintPage then ends the document.
        Dim v = _project.VariantenListe(_varianteIndex)

        ' ─── Header (nur zu Beginn der Variante) ────────────────────────────
        If _elementIndex = 0 Then
            ' Sprungmarke im Inhaltsverzeichnis notieren
            _pageMap($"Elementliste_V{_varianteIndex}") = _currentPage
            ' The heading and table header are drawn only when a variant starts, so continuation
            ' pages show rows without a table header. VolFehler is printed times 100 as a
            ' percentage, e.g. 0.023 → 2.3 %.
            g.DrawString($"Variante: {v.NameVariante}" &
                           $"  |  Volumenfehler: {v.VolFehler * 100:0.0} %" &
                           $"  |  verbleibende Gebietsfläche: {v.MissingArea:0.0} m²",
                         _fontBold, _brushNormal, bounds.Left, yPos)
            yPos += LINE_HEIGHT + 5

            yPos = DrawTableHeader(g, bounds.Left, yPos, wv, headers)
        End If

        ' Keine Elemente → Hinweis und weiter
        If v.SystemelementeListe.Count = 0 Then
            g.DrawString("  (keine Elemente)", _fontNormal, _brushGray,
                         bounds.Left + 20, yPos)
            yPos += LINE_HEIGHT
        Else
            ' ─── Elemente zeichnen ───────────────────────────────────────────
            While _elementIndex < v.SystemelementeListe.Count
                ' Seitenumbruch bei zu wenig Platz für weitere Zeile + Footer
                If yPos + LINE_HEIGHT > yMax Then
                    ' Returning without advancing _elementIndex makes the next page resume at this
                    ' same element.
                    Return yPos
                End If

                Dim el As clsSystemelement = v.SystemelementeListe(_elementIndex)
                Dim row = {(_elementIndex + 1).ToString(),
                           TruncateText(el.NameElement, 25),
                           TruncateText(el.ElementTypCaption, 25),
                           $"{el.Groesse_m2:0.0}",
                           TruncateText(el.EntwaessertInName, 20),
                           $"{el.aAbfluss:0.000}",
                           $"{el.aGWN:0.000}",
                           $"{el.aVerdunstung:0.000}",
                           $"{el.aEntnahme:0.000}",
                           $"{el.Abfluss_m3:0.0}",
                           $"{el.GWN_m3:0.0}",
                           $"{el.Verdunstung_m3:0.0}",
                           $"{el.Entnahme_m3:0.0}"}

                ' Maßnahmenelement farblich hervorheben
                Dim bgBrush As SolidBrush = Nothing
                If el.ObjektTyp = Definitionen.FlRWB.Maßnahme Then
                    bgBrush = _brushMassnahmeBg
                End If

                yPos = DrawTableRow(g, bounds.Left, yPos, wv, row, bgBrush)
                _elementIndex += 1
            End While
        End If

        ' Prüfen ob genug Platz für Summenzeile + Footer
        If yPos + LINE_HEIGHT * 2 > yMax Then
            ' When the sum row does not fit, _elementIndex already equals the element count. The
            ' next page then draws no heading and no rows, only the sum row.
            Return yPos
        End If

        ' Summenzeile
        With v.BebauterZustand
            Dim sumRow = {"", "Σ Bebaut", "", $"{ .Groesse_m2:0.0}", "",
                          $"{ .aAbfluss:0.000}",
                          $"{ .aGWN:0.000}",
                          $"{ .aVerdunstung:0.000}",
                          $"{ .aEntnahme:0.000}",
                          $"{ .Abfluss_m3:0.0}",
                          $"{ .GWN_m3:0.0}",
                          $"{ .Verdunstung_m3:0.0}",
                          $"{ .Entnahme_m3:0.0}"}

            yPos = DrawTableRow(g, bounds.Left, yPos, wv, sumRow, _brushCurrentBg)
        End With
        ' A variant always ends its page here, so each variant starts on a new page.
        _varianteIndex += 1
        _elementIndex = 0

        Return yPos
    End Function

    ''' <summary>
    ''' Seite X: Wird so oft aufgerufen, wie benötigt. Kann zu mehr als einer Seite
    ''' je Variante führen, falls der Text nicht auf eine Seite passt.
    ''' </summary>
    Private Function DrawPage6_Parameterliste(g As Graphics, bounds As Rectangle,
                                              yPos As Single) As Single
        ' ─── 6. Parameterübersicht je Element (separate Phase) ───────────────
        Dim yTop As Single = yPos
        If _paramFirstPage Then
            ' The section title is drawn once per pass, on the first parameter page.
            g.DrawString("6. Parameterübersicht je Element", _fontSectionHeader,
                         _brushTitle, bounds.Left, yPos)
            yPos += LINE_HEIGHT * 2
            _paramFirstPage = False
        End If

        Dim w = bounds.Width

        ' Parameter-Tabelle: Name | Wert | Min | Max | Empfohlen (5 Spalten)
        Dim wv() As Integer = {170, 80, 80, 80, 80}
        Dim totalDefault As Integer = wv.Sum()
        Dim extraW As Integer = w - totalDefault
        If extraW > 0 Then
            ' Example: 510 default and width 727 → extraW 217, 43 per column, first column +2.
            Dim perCol As Integer = extraW \ wv.Length
            For i = 0 To wv.Length - 1 : wv(i) += perCol : Next
            wv(0) += extraW - perCol * wv.Length
        End If

        Dim paramHeaders = {"Parameter", "Wert", "Min", "Max", "Empfohlen"}
        Dim yMax As Single = bounds.Bottom - FOOTER_HEIGHT - LINE_HEIGHT

        If _paramVarianteIndex >= _project.VariantenListe.Count Then Return yPos
        Dim v = _project.VariantenListe(_paramVarianteIndex)

        ' Sprungmarke im Inhaltsverzeichnis notieren (einmalig pro Variante)
        If _paramElementIndex = 0 Then
            ' A variant with no parameterised elements still gets a page with only this heading
            ' when a later variant has parameters, because HasMoreParameters looks past it.
            _pageMap($"Parameter_V{_paramVarianteIndex}") = _currentPage
            g.DrawString($"Variante: {v.NameVariante}", _fontBold, _brushTitle,
                         bounds.Left, yPos)
            yPos += LINE_HEIGHT + 5
        End If

        While _paramElementIndex < v.SystemelementeListe.Count
            Dim el As clsSystemelement = v.SystemelementeListe(_paramElementIndex)

            ' Elemente ohne Parameter überspringen
            If el.Parameter Is Nothing OrElse el.Parameter.Count = 0 Then
                _paramElementIndex += 1
                Continue While
            End If
            ' Elementheader (1 Zeile) + Tabellenheader (1 Zeile) + Parameterzeilen + Abstand
            Dim paramCount As Integer = el.Parameter.Count
            ' The 38 units cover the element heading (18 + 2) and the table header (18). Example:
            ' 4 parameters → 18 + 20 + 72 + 7 = 117.
            Dim blockHeight As Single = LINE_HEIGHT + 20 + (paramCount * LINE_HEIGHT) + 7

            ' An element block is never split across pages. Returning keeps _paramElementIndex, so
            ' the whole block is retried on the next page, without the variant heading. A block that
            ' already starts the page is drawn even when it is taller.
            If yPos + blockHeight > yMax AndAlso yPos > yTop Then Return yPos
            ' Elementheader
            Dim headerText As String = el.NameElement & "  (" & el.ElementTypCaption & ")"
            If el.ObjektTyp = Definitionen.FlRWB.Maßnahme Then
                ' Rädchen-Symbol als Marker für Maßnahmenelement
                headerText = "⚙ " & headerText
            End If
            g.DrawString(headerText, _fontBold, _brushNormal,
                         bounds.Left + 5, yPos)
            yPos += LINE_HEIGHT + 2
            ' Tabellenheader
            yPos = DrawTableHeader(g, bounds.Left, yPos, wv, paramHeaders)

            ' Parameterzeilen
            For Each p As clsParameter In el.Parameter
                Dim row = {p.Name, $"{p.Wert:0.000}", $"{p.Min:0.000}", $"{p.Max:0.000}", $"{p.Empfohlenerwert:0.000}"}
                ' Grenzbereich farbig markieren
                Dim bgBrush As SolidBrush = Nothing
                ' Out-of-range values are marked red and take precedence. Values within range but
                ' more than 0.0001 away from the recommended value are marked yellow.
                If p.Wert < p.Min OrElse p.Wert > p.Max Then
                    bgBrush = New SolidBrush(Color.FromArgb(255, 220, 220)) ' hellrot
                ElseIf Math.Abs(p.Wert - p.Empfohlenerwert) > 0.0001 Then
                    bgBrush = New SolidBrush(Color.FromArgb(255, 255, 210)) ' hellgelb
                End If
                yPos = DrawTableRow(g, bounds.Left, yPos, wv, row, bgBrush)
                ' These brushes are created per row and disposed here, unlike the shared field
                ' brushes.
                If bgBrush IsNot Nothing Then bgBrush.Dispose()
            Next
            yPos += 7   ' Abstand zwischen Elementen

            _paramElementIndex += 1
        End While

        ' Nächste Variante vorbereiten
        _paramVarianteIndex += 1
        ' Reached only when every element of the variant is drawn, so each variant also ends its
        ' page in the parameter section.
        _paramElementIndex = 0
        Return yPos
    End Function
    ''' <summary>
    ''' Zeichnet den Fußbereich.
    ''' </summary>
    Private Sub DrawFooter(g As Graphics, bounds As Rectangle)
        ' The footer occupies the last FOOTER_HEIGHT of the margin bounds, so page content must
        ' end above bounds.Bottom − FOOTER_HEIGHT. The line sits at Bottom − 30 and the text at
        ' Bottom − 25.
        Dim footerY As Single = bounds.Bottom - FOOTER_HEIGHT + 10
        ' Trennlinie
        g.DrawLine(_penLine, bounds.Left, footerY, bounds.Right, footerY)
        ' The date shown is the time of printing, not a value stored in the project.
        footerY += 5
        ' Projektdaten links
        g.DrawString("Wasserbilanz-Expert | " &
                     If(Not String.IsNullOrWhiteSpace(_companyName), _companyName & " | ", "") &
                     Date.Now.ToString("dd.MM.yyyy"),
                     _fontSmall, _brushGray, bounds.Left, footerY)

        ' Seitenzahl rechts
        g.DrawString("Seite " & _currentPage.ToString(),
                 _fontSmall, _brushGray, bounds.Right - 60, footerY)
    End Sub

    ''' <summary>
    ''' Zeichnet eine Label-Wert-Zeile und liefert yPos zurück.
    ''' </summary>
    Private Function DrawDataRow(g As Graphics, col1 As Integer, col2 As Integer,
                                 yPos As Single, label As String,
                                 value As String) As Single
        g.DrawString(label, _fontNormal, _brushNormal, col1, yPos)
        g.DrawString(value, _fontNormal, _brushNormal, col2, yPos)
        Return yPos + LINE_HEIGHT
    End Function

    ''' <summary>
    ''' Zeichnet den Tabellenkopf und liefert yPos zurück.
    ''' </summary>
    Private Function DrawTableHeader(g As Graphics, xStart As Integer, yPos As Single,
                                     colWidths() As Integer, headers() As String) As Single
        ' Hintergrund
        Dim x As Integer = xStart
        Dim totalW As Integer = colWidths.Sum
        g.FillRectangle(_brushHeaderBg, x, yPos, totalW, LINE_HEIGHT)

        Dim sf As New StringFormat With {
            .Trimming = StringTrimming.EllipsisCharacter,
            .FormatFlags = StringFormatFlags.NoWrap}
        For i = 0 To headers.Length - 1
            ' Each cell is inset 2 units on both sides. NoWrap with ellipsis cuts overlong text
            ' inside its own column instead of spilling into the next.
            Dim layoutRect As New RectangleF(x + 2, yPos + 1, colWidths(i) - 4, 16)
            g.DrawString(headers(i), _fontBold, _brushNormal, layoutRect, sf)
            x += colWidths(i)
        Next
        sf.Dispose()

        ' Rahmen
        g.DrawRectangle(_penLine, xStart, yPos, totalW, LINE_HEIGHT)
        Return yPos + LINE_HEIGHT
    End Function

    ''' <summary>
    ''' Zeichnet eine Tabellenzeile und liefert yPos zurück.
    ''' </summary>
    Private Function DrawTableRow(g As Graphics, xStart As Integer, yPos As Single,
                                  colWidths() As Integer, values() As String,
                                  Optional bgBrush As SolidBrush = Nothing) As Single
        Dim x As Integer = xStart
        Dim totalW As Integer = colWidths.Sum

        If bgBrush IsNot Nothing Then
            g.FillRectangle(bgBrush, x, yPos, totalW, LINE_HEIGHT)
        End If

        Dim sf As New StringFormat With {
            .Trimming = StringTrimming.EllipsisCharacter,
            .FormatFlags = StringFormatFlags.NoWrap}
        ' values must not have more entries than colWidths. Missing trailing values leave their
        ' cells empty.
        For i = 0 To values.Length - 1
            Dim layoutRect As New RectangleF(x + 2, yPos + 1, colWidths(i) - 4, 16)
            g.DrawString(values(i), _fontNormal, _brushNormal, layoutRect, sf)
            x += colWidths(i)
        Next
        sf.Dispose()

        ' Zeilenlinie
        g.DrawRectangle(_penThin, xStart, yPos, totalW, LINE_HEIGHT)
        Return yPos + LINE_HEIGHT
    End Function

    Private Shared Function TruncateText(text As String, maxLength As Integer) As String
        If String.IsNullOrEmpty(text) Then Return ""
        If text.Length <= maxLength Then Return text
        ' The result is exactly maxLength characters: 30 characters with a limit of 25 → 24
        ' characters + "…". maxLength must be at least 1.
        Return text.Substring(0, maxLength - 1) & "…"
    End Function

    ''' <summary>
    ''' Skaliert ein Bild proportional in ein rechteckiges Zielgebiet.
    ''' </summary>
    Private Shared Function ScaleImageToFit(img As Image, x As Integer, y As Integer,
                                            maxWidth As Integer, maxHeight As Integer) As Rectangle
        Dim ratioX As Double = CDbl(maxWidth) / img.Width
        Dim ratioY As Double = CDbl(maxHeight) / img.Height
        ' The smaller ratio wins, so both limits hold and the aspect ratio is kept. Small images
        ' are enlarged. Example: 3600×2000 into 700×400 → ratios 0.194 and 0.2 → 700×389.
        Dim ratio As Double = Math.Min(ratioX, ratioY)

        Dim newW As Integer = CInt(img.Width * ratio)
        Dim newH As Integer = CInt(img.Height * ratio)

        ' Horizontal zentriert
        Dim offsetX As Integer = x + CInt((maxWidth - newW) / 2)

        ' Centered horizontally only. y is kept, so any leftover height stays below the image.
        Return New Rectangle(offsetX, y, newW, newH)
    End Function

#End Region

End Class
