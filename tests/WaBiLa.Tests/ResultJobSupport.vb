Imports WaBiLa_cr
Imports WaBiLa_dt

''' <summary>A project of two variants for the result, chart, diagram and report jobs, and dialogs that open dialogs.</summary>
Public Module ResultJobSupport
    ''' <summary>
    ''' "bebaut": roof 600 m² draining into a rainwater use, green roof 300 m²; "Variante 2", its copy
    ''' with a 400 m² roof. Entered as a user does: text import, grid cells, "Variante kopieren".
    ''' </summary>
    Public Function TwoVariants() As WABILA_Main_RibbonForm1
        Dim f = StartMainForm()
        ImportElements(f, "Dach" & vbTab & "Steildach, alle Deckungsmaterialien" & vbTab & "600",
                          "Gründach" & vbTab & "Gründach mit Intensivbegrünung" & vbTab & "300")
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", f, EventArgs.Empty)
        SetCell(f, 3, "ObjektTyp", FlRWB.Maßnahme)
        SetCell(f, 3, "ElementTypCaption", "Regenwassernutzung")
        SetCell(f, 3, "NameElement", "RWB")
        SetCell(f, 1, "EntwaessertInName", "RWB")
        Using New DialogAnswerer(TypeText("Variante 2"))
            CallPrivate(f, "VarianteKopieren")
        End Using
        SetCell(f, 1, "Groesse_m2", 400.0)
        Return f
    End Function

    ''' <summary>Writes a cell of the element grid as the grid's editor does (CellChanged follows).</summary>
    Public Sub SetCell(f As WABILA_Main_RibbonForm1, row As Integer, col As String, value As Object)
        f.fg_eingabe(row, f.fg_eingabe.Cols(col).Index) = value
    End Sub
End Module
