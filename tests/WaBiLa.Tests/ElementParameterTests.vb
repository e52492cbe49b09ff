Imports WaBiLa_dt

''' <summary>An element's parameters (ParameterEingabe, Form_ParameterVegetation) and a parameter changed for a type (Form_ModifyParameter).</summary>
Public Class ElementParameterTests
    ''' <summary>
    ''' The dialog answer writes 2 into the Wert column of the parameter grid's first data row and
    ''' closes the form. The assertions then follow that one value to the element, to its runoff
    ''' factor and on to the result grid.
    ''' </summary>
    <Fact>
    Public Sub ParameterDialogChangesReachTheElementAndTheResults()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)   ' a pitched roof
        ElementJobs.TypeInto(g, 1, "Groesse_m2", "200")
        Dim roof = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe(0)
        ' The roof is the only element and sits in grid row 1. It is selected before the ribbon's
        ' edit handler runs, and that handler opens the parameter dialog for it.
        ElementJobs.SelectRow(g, 1)
        Using d As New DialogAnswerer(New Action(Of Form)(
            Sub(p)
                ElementJobs.TypeInto(CType(p, ParameterEingabe).C1FlexGrid_Parameter, 1, "Wert", "2")   ' Speicher
                p.Close()
            End Sub))
            CallPrivate(f, "RibbonButton_ParameterEdit_Click", Nothing, EventArgs.Empty)   ' ribbon "bearbeiten"
        End Using
        Assert.Equal(2.0, roof.Parameter(0).Wert)
        Assert.Equal(0.738, roof.aAbfluss, 3)
        ' Row 2 of the result grid comes after the header and the reference row. Worked: 0.738 ×
        ' 200 = 147.6, plus 0.1 × 800 = 80, gives 227.6; divided by 1000 that is 0.2276, shown
        ' rounded with a decimal comma.
        Assert.Equal("0,228", CStr(f.fg_Ausgabe(2, 5)))              ' (0.738 * 200 + 0.1 * 800) / 1000
    End Sub

    ''' <summary>
    ''' Reads the a, g and v boxes as doubles and joins them with spaces. The conversion to text
    ''' follows the current culture, which is why the expected strings use decimal commas.
    ''' </summary>
    Private Shared Function ShownFactors(p As Form) As String
        Dim v As Form_ParameterVegetation = p
        Return String.Join(" ", {v.InputNumericBox_a, v.InputNumericBox_g, v.InputNumericBox_v}.Select(Function(x) CDbl(x.Value)))
    End Function

    <Fact>
    Public Sub VegetationFormRefusesToCloseWhileTheSharesDoNotSumTo100()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)
        ElementJobs.TypeInto(g, 1, "ElementTypCaption", "Vegetation: Hausgärten")
        ElementJobs.TypeInto(g, 1, "Groesse_m2", "300")
        Dim garden = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe(0)
        Dim shownA As Decimal, before = "", moved = ""
        Using d As New DialogAnswerer(
            New Action(Of Form)(
                Sub(p)
                    before = ShownFactors(p)
                    ElementJobs.Enter(CType(p, Form_ParameterVegetation).InputNumericBox_Nadel, "10")   ' 110 %
                    ' Closing through BeginInvoke lets this answer return first. The timer can
                    ' then pick up the message box that the refused close raises. Afterwards it
                    ' meets the form again as the top modal form, treats it as a new one and hands
                    ' it the third answer.
                    p.BeginInvoke(New Action(AddressOf p.Close))
                End Sub),
            DialogResult.OK,                                                    ' the message box over the form
            New Action(Of Form)(
                Sub(p)
                    Dim v As Form_ParameterVegetation = p
                    ElementJobs.Enter(v.InputNumericBox_Acker, "20")          ' 100 % again
                    moved = ShownFactors(p)
                    ' Checking sonnig first makes halbschattig a real change, so its handler runs
                    ' whichever option the form opened with.
                    v.InputRadioButton_LageSonnig.Checked = True
                    v.InputRadioButton_halbschattig.Checked = True
                    shownA = v.InputNumericBox_a.Value
                    p.BeginInvoke(New Action(AddressOf p.Close))
                End Sub))
            CallPrivate(f, "fg_Eingabe_CellButtonClick", g, New C1.Win.C1FlexGrid.RowColEventArgs(1, g.Cols("Paras").Index))
            Assert.StartsWith("Fehler: ", d.Seen(1))
        End Using
        ' 10 % moved from Acker to Nadelwald (tables' rule): RD 54.8 → 50.2 mm, ETa 360 → 370 mm of P 800.
        Assert.Equal("0,0685 0,4815 0,45", before)
        ' Each factor is a depth in mm over P 800, and the three add up to 1. Before: 54.8 / 800 =
        ' 0.0685 and 360 / 800 = 0.45, leaving 0.4815. After the move: 50.2 / 800 = 0.06275 and
        ' 370 / 800 = 0.4625, leaving 0.47475.
        Assert.Equal("0,06275 0,47475 0,4625", moved)
        ' The first five stored values add up to 100 (10 + 50 + 20 + 10 + 10), so the shares the
        ' form closed with are the ones kept on the element.
        Assert.Equal({10.0, 50, 20, 10, 10, 1}, garden.Parameter.Take(6).Select(Function(x) x.Wert).ToArray())
        Assert.Equal(CDbl(shownA), garden.aAbfluss, 3)
        Assert.Equal("|  keine Fehler", f.RibbonLabel_CalcErr_Val.Text)
    End Sub

    <Fact>
    Public Sub ParameterChangedForATypeReachesEveryElementOfIt()
        Dim f = StartMainForm()
        Dim g = f.fg_eingabe
        Dim list = WABILA_Main_RibbonForm1.project.VariantenListe(0).SystemelementeListe
        For r = 1 To 3
            CallPrivate(f, "ToolStripMenuItem_FlächeAdd_Click", Nothing, EventArgs.Empty)
        Next
        ElementJobs.TypeInto(g, 1, "Groesse_m2", "200")
        For r = 2 To 3
            ElementJobs.TypeInto(g, r, "ObjektTyp", "Maßnahme")
            ElementJobs.TypeInto(g, r, "ElementTypCaption", "Versickerungsmulde")
            ElementJobs.TypeInto(g, r, "Groesse_m2", "30")
        Next
        ElementJobs.TypeInto(g, 1, "EntwaessertInName", list(1).NameElement)
        Dim gwnBefore = list(1).aGWN
        Using d As New DialogAnswerer(New Action(Of Form)(
            Sub(p)
                Dim m As Form_ModifyParameter = p
                m.chbOnlyVariante.Checked = True
                ElementJobs.Pick(m.cmb_Element, "Versickerungsmulde")
                m.cmbParameter.Text = "kf (mm/h)"
                ElementJobs.Enter(m.numWert, "36")
                m.btnOK.PerformClick()
            End Sub))
            CallPrivate(f, "RibbonButton_EIN_Parameter_group_modify_Click", Nothing, EventArgs.Empty)
        End Using
        ' Only the two swales take 36; the roof, of another type, keeps its 0.3. The first swale's
        ' changed aGWN shows that the elements were recalculated after the dialog.
        Assert.Equal({0.3, 36, 36}, list.Select(Function(x) x.Parameter(0).Wert).ToArray())
        Assert.NotEqual(gwnBefore, list(1).aGWN)
    End Sub
End Class
