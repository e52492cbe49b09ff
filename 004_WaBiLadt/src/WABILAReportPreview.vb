' Shows a report's pre-rendered page images one at a time. The images sit in a PictureBox inside a
' scrollable panel, with a TreeView of report sections on the left and a ToolStrip on top. Every
' way of navigating (buttons, page box, tree click, mouse wheel, keys) ends in ShowPage. ShowPage
' clamps the index, picks the scale and sizes and centers the picture, then brings the page box,
' buttons, tree selection and zoom box in line. The shared state is the current page index, the
' zoom factor and the auto-zoom flag: when the flag is set, every ShowPage and every panel resize
' recomputes a fit-to-window factor, and SetZoom clears it. The tree and zoom-box handlers are
' detached while those controls are updated from code, so the updates do not start a second
' navigation.
Imports System.Drawing.Printing
Imports WaBiLa_cr

''' <summary>
''' Benutzerdefiniertes Preview-Form mit ToolStrip und seiten- oder bereichsweiser Navigation.
''' 
''' Zeigt die einzelnen Report-Seiten aus PreviewImages einzeln an.
''' Klick in den TreeView springt direkt zum gruppierten Bereich.
''' 
''' Steuerung:
'''   - ◄ / ► Buttons: Vorherige/Nächste Seite
'''   - Seitennummer: Direkt eingeben + Enter
'''   - – / + Buttons: Verkleinern/Vergrößern
'''   - Strg+0: 100% zurücksetzen
'''   - Pfeiltasten ←→: Vorherige/Nächste Seite
'''   - Bild-Auf/Ab, Pos1, Ende: Navigieren
'''   - Mausrad: Seite wechseln, Strg+Mausrad: Zoom
''' 
''' </summary>
Public Class WABILAReportPreview : Inherits Form

	''' <summary>
	''' WithEvents is needed for the Handles clause on _treeView_AfterSelect; SelectTreeNodeByPage
	''' removes and re-adds that same handler around selections made from code.
	''' </summary>
	Private WithEvents _treeView As TreeView
    Private _pictureBox As PictureBox
    Private _scrollPanel As Panel
    Private _splitContainer As SplitContainer

    '--- ToolStrip-Kontrollen ---
    Private _toolStrip As ToolStrip
    Private _btnPrint As ToolStripButton
    Private _btnPDF As ToolStripButton
    Private _btnZoomIn As ToolStripButton
    Private _btnZoomOut As ToolStripButton
    Private _btnFitPage As ToolStripButton
    Private _btnPrevPage As ToolStripButton
    Private _btnNextPage As ToolStripButton
    Private _txtPageNumber As ToolStripTextBox
    Private _lblPageCount As ToolStripLabel
    Private _cboZoom As ToolStripComboBox

    '--- Report und Seitenparameter ---
    Private _report As WABILAReport
    ''' <summary>
    ''' Page count used by the Next button, the End key and the "/ n" label; it never drops below 1.
    ''' </summary>
    Private _totalPages As Integer = 1
    ''' <summary>
    ''' Zero-based index of the page on screen; only ShowPage writes it, and only after clamping.
    ''' </summary>
    Private _currentPageIndex As Integer = 0
    ''' <summary>
    ''' Scale from image pixels to displayed pixels (1.0 = 100%); in auto mode ShowPage overwrites
    ''' it, otherwise SetZoom keeps it between 0.1 and 5.0.
    ''' </summary>
    Private _zoomFactor As Double = 1.0
    ''' <summary>
    ''' When true, ShowPage fits the whole page into the panel and panel resizes redraw the page.
    ''' </summary>
    Private _autoZoom As Boolean = False

    ' ----------------------------
	' Hilfsfeld
	' ----------------------------
	' Gespeicherte Seiten-Vorschaubilder
	Private _pageImages As PreviewPageInfo()
	' -------------------------------------------------------------------------------
    ' Konstruktor
    ' -------------------------------------------------------------------------------
    Public Sub New(ByVal report As WABILAReport)
		' Page count comes from the image array, or from ActualTotalPages when PreviewImages is
		' Nothing; an empty array gives 0, which the next check raises to 1.
		_report = report
		_pageImages = report.PreviewImages
		_totalPages = If(_pageImages IsNot Nothing, _pageImages.Length, report.ActualTotalPages)
		If _totalPages < 1 Then _totalPages = 1
		' Must run after the fields are set, because the page-count label text and the tree are
		' built from _totalPages and _report.
		InitializeControls()
	End Sub

	' -------------------------------------------------------------------------------
	' Steuerelemente erstellen
	' -------------------------------------------------------------------------------
	Private Sub InitializeControls()
		Me.Text = "Wasserbilanz-Expert Report"
        WindowState = FormWindowState.Maximized
        StartPosition = FormStartPosition.CenterScreen
        MinimumSize = New Size(800, 600)
        Icon = My.Resources.Wasserbilanz_Expert_ICONKreis

        ' KeyPreview aktivieren, damit die Form Tastendrücke vor den Controls erhält
        KeyPreview = True

		' -----------------------------------------------------------------------
		' ToolStrip erstellen
		' -----------------------------------------------------------------------
		_toolStrip = New ToolStrip()
		_toolStrip.GripStyle = ToolStripGripStyle.Hidden
		_toolStrip.RenderMode = ToolStripRenderMode.System

		' Druckbutton
		_btnPrint = New ToolStripButton()
		_btnPrint.Text = "Drucken"
		_btnPrint.Image = SystemIcons.Application.ToBitmap()
		_btnPrint.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		_btnPrint.ToolTipText = "Report drucken"
        AddHandler _btnPrint.Click, AddressOf BtnPrint_Click

        ' PDF Export Button
        _btnPDF = New ToolStripButton() With {
			.Text = "PDF Export",
			.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText,
			.ToolTipText = "Report als PDF exportieren"
		}
		AddHandler _btnPDF.Click, AddressOf BtnPDF_Click

		' Vorherige Seite
		_btnPrevPage = New ToolStripButton() With {
			.Text = "◄",
			.ToolTipText = "Vorherige Seite"
		}
		AddHandler _btnPrevPage.Click, AddressOf BtnPrevPage_Click

		' Seitennummer-Eingabe
		_txtPageNumber = New ToolStripTextBox() With {
			.Text = "1",
			.AutoSize = False,
			.Size = New Size(35, 25),
			.TextBoxTextAlign = HorizontalAlignment.Center,
			.ToolTipText = "Seitennummer eingeben und Enter drücken"
		}
		AddHandler _txtPageNumber.KeyDown, AddressOf TxtPageNumber_KeyDown

		' Gesamtseitenzahl-Anzeige
		_lblPageCount = New ToolStripLabel() With {
			.Text = "/ " & _totalPages.ToString()
		}

		' Nächste Seite
		_btnNextPage = New ToolStripButton() With {
			.Text = "►",
			.ToolTipText = "Nächste Seite"
		}
		AddHandler _btnNextPage.Click, AddressOf BtnNextPage_Click

		' Verkleinern Button
		_btnZoomOut = New ToolStripButton() With {
			.Text = "–",
			.ToolTipText = "Verkleinern"
		}
		AddHandler _btnZoomOut.Click, AddressOf BtnZoomOut_Click

		' Zoom-Auswahl (editierbare ComboBox - nimmt % oder freien Wert)
		_cboZoom = New ToolStripComboBox() With {
			.AutoSize = False,
			.Size = New Size(75, 25),
			.DropDownStyle = ComboBoxStyle.DropDown,
			.ToolTipText = "Zoomstufe auswählen oder eingeben"
		}
		' "Auto" is set before the SelectedIndexChanged handler is attached, so this initial value
		' causes no zoom change.
		_cboZoom.Items.AddRange(New Object() {"25%", "50%", "75%", "100%", "125%", "150%", "200%", "300%", "Auto"})
		_cboZoom.Text = "Auto"
		AddHandler _cboZoom.SelectedIndexChanged, AddressOf CboZoom_SelectedIndexChanged
		AddHandler _cboZoom.KeyDown, AddressOf CboZoom_KeyDown

		' Vergrößern Button
		_btnZoomIn = New ToolStripButton() With {
			.Text = "+",
			.ToolTipText = "Vergrößern"
		}
		AddHandler _btnZoomIn.Click, AddressOf BtnZoomIn_Click

		' Seite einpassen
		_btnFitPage = New ToolStripButton() With {
			.Text = "Seite einpassen",
			.ToolTipText = "Ganze Seite anzeigen"
		}
		AddHandler _btnFitPage.Click, AddressOf BtnFitPage_Click

		' Toolbar zusammenbauen
		_toolStrip.Items.AddRange(New ToolStripItem() {_btnPrint, _btnPDF, New ToolStripSeparator(),
										_btnPrevPage, _txtPageNumber, _lblPageCount, _btnNextPage, New ToolStripSeparator(),
										_btnZoomOut, _cboZoom, _btnZoomIn,
										New ToolStripSeparator(), _btnFitPage})

        ' -----------------------------------------------------------------------
        ' SplitContainer mit TreeView (links) und Vorschau (rechts)
        ' -----------------------------------------------------------------------
        _splitContainer = New SplitContainer() With {
			.Dock = DockStyle.Fill,
			.FixedPanel = FixedPanel.Panel1
		}

		' TreeView für die Berichtsstruktur
		_treeView = New TreeView() With {
			.Dock = DockStyle.Fill,
			.Font = New Font("Segoe UI", 10, FontStyle.Regular),
			.ShowLines = True,
			.ShowPlusMinus = True,
			.ShowRootLines = True,
			.FullRowSelect = True,
			.HideSelection = False,
			.ItemHeight = 28
		}
		' The tree is filled before it is placed; it reads _report.PageMap and the main form's
		' project.
		BuildTreeViewFromPageMap()

        ' Gemeinsamer scrollbarer Bereich
        _scrollPanel = New Panel() With {
            .Dock = DockStyle.Fill,
            .AutoScroll = True,
            .BackColor = Color.FromArgb(64, 64, 64)
        }
        ' The handler marks the wheel event handled, so the panel does not also scroll its
        ' content.
        AddHandler _scrollPanel.MouseWheel, AddressOf ScrollPanel_MouseWheel

        ' Zoom size mode makes the image scale to whatever Size ShowPage assigns.
        _pictureBox = New PictureBox() With {
            .SizeMode = PictureBoxSizeMode.Zoom,
            .BackColor = Color.White,
            .Location = New Point(10, 10)
        }
        _scrollPanel.Controls.Add(_pictureBox)

        ' TreeView links, Panel rechts
        _splitContainer.Panel1.Controls.Add(_treeView)
        _splitContainer.Panel2.Controls.Add(_scrollPanel)

        ' -----------------------------------------------------------------------
        ' Formular zusammenbauen (ToolStrip OBEN!)
        ' -----------------------------------------------------------------------
        Me.Controls.Add(_splitContainer)
        ' Because Panel1 is the fixed panel, this 220-pixel tree width stays the same when the
        ' window is resized.
        _splitContainer.SplitterDistance = 220
        ' Added after the Fill-docked container, so WinForms docks it first at the top and the
        ' container fills only the space below it.
        Me.Controls.Add(_toolStrip)

        ' Seite anzeigen mit Auto-Zoom
        _autoZoom = True
        AddHandler _scrollPanel.Resize, AddressOf ScrollPanel_Resize
        ShowPage(0)
	End Sub

	' -------------------------------------------------------------------------------
	' Anzeigen und Navigation
	' -------------------------------------------------------------------------------

    Private Sub ShowPage(ByVal pageIndex As Integer)
		' With no images nothing is drawn. Out-of-range requests land on the first or last page
		' (for example -1 from Previous on page 1, or 999 typed in), so callers may pass unchecked
		' indices.
		If _pageImages Is Nothing OrElse _pageImages.Length = 0 Then Exit Sub
		If pageIndex < 0 Then pageIndex = 0
		If pageIndex >= _pageImages.Length Then pageIndex = _pageImages.Length - 1

        _currentPageIndex = pageIndex
        Dim p = _pageImages(pageIndex)
        Dim img = p.Image

        ' Auto-Zoom: Zoomfaktor berechnen um Seite einzupassen
        If _autoZoom Then
            ' The 20 pixels leave a 10-pixel margin on each side, matching the minimum offset used
            ' when centering. The floor of 100 keeps the factor positive when the panel is tiny or
            ' minimized.
            Dim availWidth = _scrollPanel.ClientSize.Width - 20
            Dim availHeight = _scrollPanel.ClientSize.Height - 20
            If availWidth < 100 Then availWidth = 100
            If availHeight < 100 Then availHeight = 100
            ' Example: a client area of 820x1020 gives 800x1000 available; for a 1600x2262 image,
            ' fitX = 0.5 and fitY ≈ 0.442, so the height limits and the factor becomes 0.442.
            Dim fitX = availWidth / img.Width
            Dim fitY = availHeight / img.Height
            _zoomFactor = Math.Min(fitX, fitY)
        End If

        ' With the example above this gives about 707x1000 pixels.
        Dim w = CInt(img.Width * _zoomFactor)
        Dim h = CInt(img.Height * _zoomFactor)

        _pictureBox.Image = img
        _pictureBox.Size = New Size(w, h)

        ' Zentrieren
        Dim ox = Math.Max(10, (_scrollPanel.ClientSize.Width - w) \ 2)
        Dim oy = Math.Max(10, (_scrollPanel.ClientSize.Height - h) \ 2)
        _pictureBox.Location = New Point(ox, oy)

        ' These syncs run after every display; the tree and zoom syncs detach their own handlers,
        ' so they do not call back into ShowPage.
        _txtPageNumber.Text = (pageIndex + 1).ToString()
        UpdateNavigationButtons()
        SelectTreeNodeByPage(pageIndex)
		UpdateZoomDisplay()
	End Sub

	''' <summary>
	''' Only auto mode reacts; at a fixed zoom the picture keeps its size and position when the
	''' panel resizes.
	''' </summary>
	Private Sub ScrollPanel_Resize(sender As Object, e As EventArgs)
		If _autoZoom Then ShowPage(_currentPageIndex)
	End Sub

	' -------------------------------------------------------------------------------
	' TreeView aus dem tatsächlichen PageMap befüllen (mit echten Seitenzahlen)
	' -------------------------------------------------------------------------------
	Private Sub BuildTreeViewFromPageMap()
		' PageMap values are 1-based page numbers; node Tags hold 0-based page indices, which the
		' tree and FindNodeByTag rely on.
		_treeView.Nodes.Clear()
		Dim map As Dictionary(Of String, Integer) = _report.PageMap

		' Wurzelknoten
		Dim root As New TreeNode("Report") With {
			.Tag = 0,
			.NodeFont = New Font("Segoe UI", 10, FontStyle.Bold)
		}

		' 1. Grunddaten
		Dim t1 As New TreeNode("1. Grunddaten") With {.Tag = 0}
		t1.Nodes.Add(New TreeNode("Gebietsdaten") With {.Tag = 0})
		t1.Nodes.Add(New TreeNode("Standortdaten") With {.Tag = 0})
		t1.Nodes.Add(New TreeNode("Unbebaunter Zustand") With {.Tag = 0})
		root.Nodes.Add(t1)

		' 2. Ergebnisse
		Dim t2 As New TreeNode("2. Ergebnisse") With {.Tag = 1}
		t2.Nodes.Add(New TreeNode("Ergebnistabelle") With {.Tag = 1})
		t2.Nodes.Add(New TreeNode("Volumen je Variante") With {.Tag = 1})
		t2.Nodes.Add(New TreeNode("Abweichungen") With {.Tag = 1})
		root.Nodes.Add(t2)

		' 3. Wasserbilanzdreieck
		root.Nodes.Add(New TreeNode("3. Wasserbilanzdreieck") With {.Tag = 2})

		' 4. Grafische Auswertung
		Dim t4 As New TreeNode("4. Grafische Auswertung") With {.Tag = 3}
		t4.Nodes.Add(New TreeNode("Abweichungsdiagramm") With {.Tag = 3})
		t4.Nodes.Add(New TreeNode("Wasserbilanz-Vergleich") With {.Tag = 3})
		root.Nodes.Add(t4)

		' 5. Elementliste — je VARIANTE ein Unter-Eintrag; Überschrift auf Varianten-Startseite
		If WABILA_Main_RibbonForm1.project IsNot Nothing Then
			Dim varianten = WABILA_Main_RibbonForm1.project.VariantenListe
			Dim anzVarianten = varianten.Count

			' Fallback-Page-Index für TreeNode-Tag: Seite der ersten gefundenen Varianten-Seite
			Dim elFallbackPage As Integer = GetPageTag(map, "Elementliste_V0", 4)
			Dim t5 As New TreeNode("5. Elementliste") With {.Tag = elFallbackPage}
			For vi As Integer = 0 To anzVarianten - 1
				Dim pageIdx As Integer = GetPageTag(map, "Elementliste_V" & vi.ToString(), 4 + vi)
				t5.Nodes.Add(New TreeNode(varianten(vi).NameVariante & "  (S. " & (pageIdx + 1).ToString() & ")") With {.Tag = pageIdx})
			Next
			root.Nodes.Add(t5)

			' 6. Parameter je VARIANTE — nur Varianten mit vorhandenen Parametern in den TreeView aufnehmen
			Dim parBeginPage As Integer = 4 + anzVarianten
			Dim parFallbackPage As Integer = parBeginPage
			For vi0 As Integer = 0 To anzVarianten - 1
				If map.ContainsKey("Parameter_V" & vi0.ToString()) Then
					parFallbackPage = map("Parameter_V" & vi0.ToString()) - 1
					Exit For
				End If
			Next
			Dim t6 As New TreeNode("6. Parameterübersicht") With {.Tag = parFallbackPage}
			' Counts only variants that have parameters, so their fallback indices stay
			' consecutive: if only variants 0 and 2 qualify, they get parBeginPage and
			' parBeginPage+1.
			Dim iParVis As Integer = 0
			For vi As Integer = 0 To anzVarianten - 1
				Dim v As clsSystemVariante = varianten(vi)
				Dim hasPar As Boolean = False
				For Each el As clsSystemelement In v.SystemelementeListe
					' In a single-line If both statements after Then are conditional, so the loop
					' stops at the first element that has parameters.
					If el.Parameter IsNot Nothing AndAlso el.Parameter.Count > 0 Then hasPar = True : Exit For
				Next
				If hasPar Then
					Dim parPageIdx As Integer = GetPageTag(map, "Parameter_V" & vi.ToString(), parBeginPage + iParVis)
					t6.Nodes.Add(New TreeNode(v.NameVariante & "  (S. " & (parPageIdx + 1).ToString() & ")") With {.Tag = parPageIdx})
					iParVis += 1
				End If
			Next
			root.Nodes.Add(t6)
		End If

		_treeView.Nodes.Add(root)
		root.ExpandAll()
	End Sub

	''' <summary>
	''' Gibt die Seitenzahl (1-basiert) aus pageMap zurück – konvertiert in 0-basierten Index,
	''' oder den Fallback-Wert, falls key nicht vorkommt.
	''' </summary>
	Private Shared Function GetPageTag(pageMap As Dictionary(Of String, Integer), key As String, fallback As Integer) As Integer
		' A Nothing map also yields the fallback; for a map value of 5 the result is 4.
		If pageMap IsNot Nothing AndAlso pageMap.ContainsKey(key) Then
			Return pageMap(key) - 1 ' 1-basiert → 0-basiert
		End If
		Return fallback
	End Function

	''' <summary>
	''' Single entry point for user navigation; clamping is left to ShowPage.
	''' </summary>
	Private Sub NavigateToPage(ByVal pageIndex As Integer)
		ShowPage(pageIndex)
	End Sub

	Private Sub UpdateNavigationButtons()
		_btnPrevPage.Enabled = (_currentPageIndex > 0)
		' Uses _totalPages, which matches the image count whenever images exist.
		_btnNextPage.Enabled = (_currentPageIndex < _totalPages - 1)
	End Sub

	''' <summary>
	''' If no node carries this index, the previous selection stays. Detaching AfterSelect keeps the
	''' selection made here from navigating again.
	''' </summary>
	Private Sub SelectTreeNodeByPage(ByVal pageIndex As Integer)
		Dim node As TreeNode = FindNodeByTag(_treeView.Nodes, pageIndex)
		If node IsNot Nothing AndAlso _treeView.SelectedNode IsNot node Then
			RemoveHandler _treeView.AfterSelect, AddressOf _treeView_AfterSelect
			_treeView.SelectedNode = node
			node.EnsureVisible()
			AddHandler _treeView.AfterSelect, AddressOf _treeView_AfterSelect
		End If
	End Sub

	''' <summary>
	''' Searches depth-first in tree order and returns the first match, preferring a leaf. Example:
	''' index 0 matches the root and "1. Grunddaten" and ends at "Gebietsdaten"; index 1 returns
	''' "Ergebnistabelle".
	''' </summary>
	Private Function FindNodeByTag(ByVal nodes As TreeNodeCollection, ByVal tag As Integer) As TreeNode
		For Each node As TreeNode In nodes
			If node.Tag IsNot Nothing AndAlso CInt(node.Tag) = tag Then
				' Echten Leaf-Knoten bevorzugen: wenn der Knoten Kinder hat,
				' zuerst nach einem Leaf mit gleichem Tag suchen (z.B. Varianten-Blatt bei Elementliste/Parameter)
				If node.Nodes.Count = 0 Then Return node
				Dim leaf As TreeNode = FindNodeByTag(node.Nodes, tag)
				If leaf IsNot Nothing Then Return leaf
				Return node  ' Fallback: kein Leaf-Kind gefunden → Eltern-Knoten zurückgeben
			End If
			Dim child As TreeNode = FindNodeByTag(node.Nodes, tag)
			If child IsNot Nothing Then Return child
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Fires only for user selections, since selections made from code detach this handler; tags
	''' beyond the last page are clamped by ShowPage.
	''' </summary>
	Private Sub _treeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles _treeView.AfterSelect
		If e.Node?.Tag Is Nothing Then Exit Sub
		NavigateToPage(CInt(e.Node.Tag))
	End Sub

	Private Sub BtnPrevPage_Click(ByVal sender As Object, ByVal e As EventArgs)
		NavigateToPage(_currentPageIndex - 1)
	End Sub

	Private Sub BtnNextPage_Click(ByVal sender As Object, ByVal e As EventArgs)
		NavigateToPage(_currentPageIndex + 1)
	End Sub

	''' <summary>
	''' SuppressKeyPress keeps the Enter key out of the text box. Text that is not a number is
	''' replaced by the current page number; numbers out of range are clamped by ShowPage, so typing
	''' "0" shows page 1 and rewrites the box to "1".
	''' </summary>
	Private Sub TxtPageNumber_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		If e.KeyCode = Keys.Enter Then
			e.SuppressKeyPress = True
			Dim pageNum As Integer
			If Integer.TryParse(_txtPageNumber.Text, pageNum) Then
				NavigateToPage(pageNum - 1)
			Else
				_txtPageNumber.Text = (_currentPageIndex + 1).ToString()
			End If
		End If
	End Sub

	' -------------------------------------------------------------------------------
	' Zoom-Steuerung
	' -------------------------------------------------------------------------------
	Private Sub SetZoom(ByVal zoomPercent As Double)
		' Any explicit zoom leaves auto mode; values are limited to 10–500%.
		If zoomPercent < 10 Then zoomPercent = 10
		If zoomPercent > 500 Then zoomPercent = 500
		_autoZoom = False
		_zoomFactor = zoomPercent / 100.0
		ShowPage(_currentPageIndex)
	End Sub

	''' <summary>
	''' Setting Text could raise SelectedIndexChanged, which would call ShowPage again or turn auto
	''' mode off; the handler is detached meanwhile. Example: a factor of 0.442 is shown as "44%".
	''' </summary>
	Private Sub UpdateZoomDisplay()
		RemoveHandler _cboZoom.SelectedIndexChanged, AddressOf CboZoom_SelectedIndexChanged
		If _autoZoom Then
			_cboZoom.Text = "Auto"
		Else
			_cboZoom.Text = CInt(_zoomFactor * 100).ToString() & "%"
		End If
		AddHandler _cboZoom.SelectedIndexChanged, AddressOf CboZoom_SelectedIndexChanged
	End Sub

	''' <summary>
	''' A list pick of "Auto" returns to fit mode; any other entry is stripped of "%" and passed to
	''' SetZoom.
	''' </summary>
	Private Sub CboZoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
		Dim selection = _cboZoom.SelectedItem?.ToString()
		If String.IsNullOrEmpty(selection) Then Exit Sub
		If selection = "Auto" Then
			_autoZoom = True
			ShowPage(_currentPageIndex)
			Exit Sub
		End If
		Dim value As Integer
		If Integer.TryParse(selection.Replace("%", ""), value) Then SetZoom(value)
	End Sub

	''' <summary>
	''' Typed input accepts "auto" in any case and an optional "%" ("80%" becomes factor 0.8); input
	''' that does not parse brings back the current display.
	''' </summary>
	Private Sub CboZoom_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		If e.KeyCode = Keys.Enter Then
			e.SuppressKeyPress = True
			Dim input = _cboZoom.Text.Trim().Replace("%", "")
			If input.ToLower() = "auto" Then
				_autoZoom = True
				ShowPage(_currentPageIndex)
			Else
				Dim value As Integer
				If Integer.TryParse(input, value) Then SetZoom(value) Else UpdateZoomDisplay()
			End If
		End If
	End Sub

	Private Sub BtnZoomIn_Click(ByVal sender As Object, ByVal e As EventArgs)
		ZoomIn()
	End Sub

	Private Sub BtnZoomOut_Click(ByVal sender As Object, ByVal e As EventArgs)
		ZoomOut()
	End Sub

	Private Sub BtnFitPage_Click(ByVal sender As Object, ByVal e As EventArgs)
		_autoZoom = True
		ShowPage(_currentPageIndex)
	End Sub

	''' <summary>
	''' Steps to the next preset above the current percent, or adds 25 above 300. Example: auto at
	''' 44% goes to 50%, 300% goes to 325%, and SetZoom caps the result at 500.
	''' </summary>
	Private Sub ZoomIn()
		Dim currentPercent As Integer = CInt(_zoomFactor * 100)
		Dim steps() As Integer = {25, 50, 75, 100, 125, 150, 200, 300}
		Dim newValue = steps.Where(Function(s) s > currentPercent).DefaultIfEmpty(currentPercent + 25).First()
		SetZoom(newValue)
	End Sub

	''' <summary>
	''' Steps to the largest preset below the current percent, or subtracts 25 at 25% and below.
	''' Example: 44% goes to 25%, 25% gives 0, which SetZoom raises to 10%.
	''' </summary>
	Private Sub ZoomOut()
		Dim currentPercent As Integer = CInt(_zoomFactor * 100)
		Dim steps() As Integer = {25, 50, 75, 100, 125, 150, 200, 300}
		Dim newValue = steps.Where(Function(s) s < currentPercent).DefaultIfEmpty(currentPercent - 25).Last()
		SetZoom(newValue)
	End Sub

	''' <summary>
	''' Ctrl+wheel zooms and a plain wheel turns pages, with clamping at both ends. Setting Handled
	''' on the HandledMouseEventArgs stops the panel's own wheel scrolling.
	''' </summary>
	Private Sub ScrollPanel_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
		If Control.ModifierKeys.HasFlag(Keys.Control) Then
			If e.Delta > 0 Then ZoomIn() Else ZoomOut()
		Else
			If e.Delta > 0 Then NavigateToPage(_currentPageIndex - 1) Else NavigateToPage(_currentPageIndex + 1)
		End If
		Dim mouseArgs = TryCast(e, HandledMouseEventArgs)
		If mouseArgs IsNot Nothing Then mouseArgs.Handled = True
	End Sub

	''' <summary>
	''' Thanks to KeyPreview the form gets these keys before the focused control; with Select Case
	''' True the first matching case wins. Left and Right are left alone while the page box has
	''' focus, so the caret can still move.
	''' </summary>
	Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
		Select Case True
			Case e.KeyCode = Keys.PageDown OrElse (e.KeyCode = Keys.Right AndAlso Not _txtPageNumber.Focused)
				NavigateToPage(_currentPageIndex + 1)
				e.Handled = True
			Case e.KeyCode = Keys.PageUp OrElse (e.KeyCode = Keys.Left AndAlso Not _txtPageNumber.Focused)
				NavigateToPage(_currentPageIndex - 1)
				e.Handled = True
			Case e.KeyCode = Keys.Home
				NavigateToPage(0)
				e.Handled = True
			Case e.KeyCode = Keys.End
				NavigateToPage(_totalPages - 1)
				e.Handled = True
			Case e.KeyCode = Keys.Add OrElse e.KeyCode = Keys.Oemplus
				ZoomIn()
				e.Handled = True
			Case e.KeyCode = Keys.Subtract OrElse e.KeyCode = Keys.OemMinus
				ZoomOut()
				e.Handled = True
			Case e.Control AndAlso e.KeyCode = Keys.D0
				SetZoom(100)
				e.Handled = True
            ' Ctrl+P and Ctrl+E trigger the same report calls as the Print and PDF buttons.
            Case e.Control AndAlso e.KeyCode = Keys.P
                _report.Print()
                e.Handled = True
            Case e.Control AndAlso e.KeyCode = Keys.E
                _report.ExportPDF()
                e.Handled = True
        End Select
        MyBase.OnKeyDown(e)
    End Sub

    ' -------------------------------------------------------------------------------
    ' Button Event Handler
    ' -------------------------------------------------------------------------------
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        _report.Print()
    End Sub

	Private Sub BtnPDF_Click(ByVal sender As Object, ByVal e As EventArgs)
		_report.ExportPDF()
	End Sub

    ' -------------------------------------------------------------------------------
    ' Ressourcen freigeben
    ' -------------------------------------------------------------------------------
    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
		' Disposes the controls this form created, then lets the base class finish closing.
		_treeView?.Dispose()
		_pictureBox?.Dispose()
		_scrollPanel?.Dispose()
		_splitContainer?.Dispose()
		_toolStrip?.Dispose()
		MyBase.OnFormClosed(e)
	End Sub

End Class
