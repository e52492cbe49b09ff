Imports System.IO
Imports C1.Win.C1FlexGrid
Imports WaBiLa_cr

Partial Public Class WABILA_Main_RibbonForm1
    Inherits C1.Win.Ribbon.C1RibbonForm

#Region "Handbuch öffnen"

    ''' <summary>
    ''' Handbuch öffnen
    ''' </summary>
    Private Sub RibbonButton_EIN_Handbuch_Click(sender As Object, e As EventArgs) Handles RibbonButton_EIN_Handbuch.Click
        ' The manual is not embedded like the standards. It must already exist under docs beside
        ' the executable.
        OpenWithDesktop((My.Application.Info.DirectoryPath) + "\docs\WasserbilanzExpert_Handbuch_2026.pdf")
    End Sub

#End Region

#Region "A102_2 öffnen"

    ''' <summary>
    ''' A102_2 öffnen
    ''' </summary>
    Private Sub RibbonButton_EIN_A1022_Click(sender As Object, e As EventArgs) Handles RibbonButton_EIN_A1022.Click
        Dim pdfFilesPath = Path.Combine(GetAllUsersSettingsDir(), "DWA_M_102_2_WD_Wabila.pdf")

        If Not File.Exists(pdfFilesPath) Then
            ' Write those bytes to disk
            Dim fileBytes As Byte() = My.Resources.DWA_A_102_2_WD_Wabila
            ' OpenOrCreate only runs when the file is absent, so an existing copy is never
            ' replaced. A newer embedded resource therefore does not reach machines that already
            ' have the file.
            Using stream As FileStream = New FileStream(pdfFilesPath, FileMode.OpenOrCreate)
                stream.Write(fileBytes, 0, fileBytes.Length)
            End Using
        End If

        ' The path is a PDF, not a program, so it opens in the default viewer for that file type.
        OpenWithDesktop((pdfFilesPath))
    End Sub

#End Region

#Region "A102_4 öffnen"

    ''' <summary>
    ''' A102_4 öffnen
    ''' </summary>
    Private Sub RibbonButton_EIN_A1024_Click(sender As Object, e As EventArgs) Handles RibbonButton_EIN_A1024.Click
        Dim pdfFilesPath = Path.Combine(GetAllUsersSettingsDir(), "DWA_M_102_4_WD_Wabila.pdf")

        If Not File.Exists(pdfFilesPath) Then
            ' Write those bytes to disk
            Dim fileBytes As Byte() = My.Resources.DWA_M_102_4_WD_Wabila
            Using stream As FileStream = New FileStream(pdfFilesPath, FileMode.OpenOrCreate)
                stream.Write(fileBytes, 0, fileBytes.Length)
            End Using
        End If

        OpenWithDesktop((pdfFilesPath))
    End Sub

#End Region

#Region "Ribbon-Layout speichern und laden - NEU"

    ''' <summary>
    ''' Ribbon-Layout (QAT-Items, QAT-Position, Minimiert-Status) in einer XML-Datei speichern
    ''' </summary>
    Private Sub SaveRibbonLayout()
        ' A failed save is ignored, and any earlier RibbonLayout.xml remains as it was.
        Try
            Dim settingsFile = Path.Combine(GetUserSettingsDir(), "RibbonLayout.xml")

            Dim doc As XDocument = New XDocument(
                New XElement("RibbonSettings",
                    New XElement("QatItems", C1Ribbon1.QatItemNames),
                    New XElement("QatBelowRibbon", C1Ribbon1.Qat.BelowRibbon),
                    New XElement("Minimized", C1Ribbon1.Minimized)
                )
            )

            doc.Save(settingsFile)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ribbon-Layout aus der XML-Datei laden
    ''' </summary>
    Private Sub LoadRibbonLayout()
        ' Malformed XML or an unparseable flag ends loading silently. Settings applied before the
        ' failure stay in effect.
        Try
            Dim settingsFile As String = Path.Combine(GetUserSettingsDir(), "RibbonLayout.xml")

            ' Prüfe ob Datei existiert
            If Not File.Exists(settingsFile) Then
                ' Beim ersten Start: Verwende Werte aus My.Settings (Designer-Umgebung)
                If Not String.IsNullOrEmpty(My.Settings.QatItems) Then
                    C1Ribbon1.QatItemNames = My.Settings.QatItems
                    C1Ribbon1.Qat.BelowRibbon = My.Settings.QatBelowRibbon
                    C1Ribbon1.Minimized = My.Settings.RibbonMinimized

                    ' Speichere sofort in XML für zukünftige Starts
                    SaveRibbonLayout()
                End If
                ' When My.Settings has no QAT items, no XML is written, so this first-start path
                ' runs again on every start.
                Return
            End If

            ' Lade aus XML-Datei
            Dim doc As XDocument = XDocument.Load(settingsFile)
            Dim root As XElement = doc.Root

            ' QAT-Items laden
            Dim qatItems As String = root.Elements("QatItems").Value
            If Not String.IsNullOrEmpty(qatItems) Then
                C1Ribbon1.QatItemNames = qatItems
            End If

            ' QAT-Position laden
            Dim qatBelow As String = root.Elements("QatBelowRibbon").Value
            If Not String.IsNullOrEmpty(qatBelow) Then
                ' XElement writes Boolean as "true"/"false", and Boolean.Parse accepts that
                ' case-insensitively.
                C1Ribbon1.Qat.BelowRibbon = Boolean.Parse(qatBelow)
            End If

            ' Minimiert-Status laden
            Dim minimized As String = root.Elements("Minimized").Value
            If Not String.IsNullOrEmpty(minimized) Then
                C1Ribbon1.Minimized = Boolean.Parse(minimized)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pfad zum Benutzer-spezifischen Einstellungs-Ordner ermitteln und ggf. erstellen
    ''' </summary>
    ''' <returns>Pfad zum Einstellungs-Ordner</returns>
    Private Shared Function GetUserSettingsDir() As String
        Dim appDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' The fallback applies only when the value is Nothing. An empty string passes through, and
        ' Path.Combine then leaves out that folder level.
        Dim companyName As String = If(My.Application.Info.CompanyName, "TORVENEX")
        Dim productName As String = If(My.Application.Info.ProductName, "WasserbilanzExpert")

        Dim userSettingsPath As String = Path.Combine(appDataDir, companyName, productName)

        If Not Directory.Exists(userSettingsPath) Then
            Directory.CreateDirectory(userSettingsPath)
        End If

        Return userSettingsPath
    End Function

    ''' <summary>
    ''' Pfad zum gemeinsamen Einstellungs-Ordner aller Benutzer ermitteln und ggf. erstellen
    ''' </summary>
    ''' <returns>Pfad zum Einstellungs-Ordner</returns>
    Private Shared Function GetAllUsersSettingsDir() As String
        ' CommonApplicationData is shared by all accounts, so each standard is extracted once per
        ' machine.
        Dim appDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim companyName As String = If(My.Application.Info.CompanyName, "TORVENEX")
        Dim productName As String = If(My.Application.Info.ProductName, "WasserbilanzExpert")

        Dim userSettingsPath As String = Path.Combine(appDataDir, companyName, productName)

        If Not Directory.Exists(userSettingsPath) Then
            Directory.CreateDirectory(userSettingsPath)
        End If

        Return userSettingsPath
    End Function

#End Region

#Region "Drag-and-Drop Funktionalität für fg_eingabe - NEU"

    ' Variablen für Drag-and-Drop

    ''' <summary>
    ''' Drag &amp; Drop für Systemelemente in fg_eingabe einrichten
    ''' </summary>
    Private Sub InitializeDragDrop()
        ' Konfiguriere fg_eingabe für Drag & Drop
        fg_eingabe.Cols.Fixed = 1

        ' Drag & Drop für Zeilen aktivieren
        fg_eingabe.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows

        ' Event-Handler zuweisen
        AddHandler fg_eingabe.BeforeDragRow, AddressOf fg_eingabe_BeforeDrag
        AddHandler fg_eingabe.DraggingRow, AddressOf fg_eingabe_DragRow
        AddHandler fg_eingabe.AfterDragRow, AddressOf fg_eingabe_AfterDrag
    End Sub

    ''' <summary>
    ''' Event-Handler: Bevor eine Zeile gezogen wird
    ''' </summary>
    Private Sub fg_eingabe_BeforeDrag(sender As Object, e As DragRowColEventArgs)
        ' This is recorded before the cancel checks, so a refused drag still overwrites it.
        dragSourceRow = e.Row

        ' Verhindere Drag & Drop für die erste Zeile
        If e.Row <= 0 Then
            e.Cancel = True
            Return
        End If

        ' Verhindere Drag & Drop für die letzte Zeile (NewRow)
        If fg_eingabe.AllowAddNew AndAlso e.Row >= fg_eingabe.Rows.Count - 1 Then
            e.Cancel = True
            Return
        End If

        If IsDemoModus = True Then
            e.Cancel = True
            Return
        End If

        ' Ignoriere weitere Änderungen während des Drag-Vorgangs
        clsSystemVariante.IgnoreListChanges = True
        clsSystemVariante.IsDragMode = True
    End Sub

    ''' <summary>
    ''' Event-Handler: Während des Ziehens
    ''' </summary>
    Private Sub fg_eingabe_DragRow(sender As Object, e As DragRowColEventArgs)
        ' Positions outside the data rows are ignored, so the last valid target is kept.
        If e.Row > 0 AndAlso e.Row < fg_eingabe.Rows.Count Then
            dragTargetRow = e.Row
        End If
    End Sub

    ''' <summary>
    ''' Event-Handler: Nachdem eine Zeile gezogen wurde
    ''' </summary>
    Private Sub fg_eingabe_AfterDrag(sender As Object, e As DragRowColEventArgs)
        Try
            ' Reaktiviere Änderungsverfolgung
            clsSystemVariante.IgnoreListChanges = False
            clsSystemVariante.IsDragMode = False

            ' Runs after the flags are cleared, so the recalculation sees the reordered list.
            Calculate()

        Catch ex As Exception
            MessageBox.Show("Fehler beim Verschieben: " & ex.Message)
        Finally
            ' -1 means no drag is in progress.
            dragSourceRow = -1
            dragTargetRow = -1
        End Try
    End Sub

    ''' <summary>
    ''' Erste Spalte in fg_eingabe als Fixed Column einrichten
    ''' </summary>
    Private Sub SetupFixedColumn()
        Try
            With fg_eingabe
                ' Erste Spalte als fixiert markieren
                .Cols.Fixed = 1
                ' Column 0 is fixed and not editable. It exists only to show row numbers and
                ' status.
                .Cols(0).Width = 40

                ' Gray style for fixed column
                If .Cols(0).StyleFixed Is Nothing Then
                    .Cols(0).StyleFixed = .Styles.Add("FixedColumnStyle")
                End If
                .Cols(0).StyleFixed.BackColor = SystemColors.Control
                .Cols(0).StyleFixed.ForeColor = Color.Black

                ' Fixed-Column nicht bearbeitbar machen
                .Cols(0).AllowEditing = False

                ' Zeilennummern füllen
                UpdateRowNumbers()
            End With

        Catch ex As Exception
            MessageBox.Show("Fehler beim Einrichten der Fixed Column: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Zeilennummern in der Fixed Column aktualisieren
    ''' </summary>
    Private Sub UpdateRowNumbers()
        Try
            With fg_eingabe
                .Item(0, 0) = "#"
                For i As Integer = 1 To .Rows.Count - 1
                    ' Grid row i shows list element i-1 because row 0 is the header. For example,
                    ' row 3 shows element index 2. Rows beyond the list, such as the new row, are
                    ' blanked.
                    If i <= project.Variante(CurrentVarianteID).SystemelementeListe.Count Then
                        Dim sE As clsSystemelement = project.Variante(CurrentVarianteID).SystemelementeListe(i - 1)

                        ' An error message takes precedence, so the row number is replaced by
                        ' "Fehler!".
                        If Not sE.Fehlermeldung = "" Then
                            .Item(i, 0) = "Fehler!"
                        Else
                            ' Measures (Maßnahme) get a hollow marker and all others a filled one. For
                            ' example, row 3 of a measure shows "3 ○".
                            If sE.ObjektTyp = Definitionen.FlRWB.Maßnahme Then
                                .Item(i, 0) = i.ToString & " ○"
                            Else
                                .Item(i, 0) = i.ToString & " ●"
                            End If

                        End If

                        ' Removes any checkbox from the number column so it only shows text.
                        .SetCellCheck(i, 0, C1.Win.C1FlexGrid.CheckEnum.None)

                    Else
                        .Item(i, 0) = ""
                    End If
                Next
            End With
        Catch ex As Exception
            ' Fehler ignorieren
        End Try
    End Sub

    Private Sub fg_eingabe_AfterAddRow(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fg_eingabe.AfterAddRow
        RefreshUI()
        Exit Sub
    End Sub

#End Region

End Class
