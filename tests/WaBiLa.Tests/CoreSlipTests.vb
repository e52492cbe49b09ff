Imports System.IO
Imports WaBiLa_cr

''' <summary>Faults that gave wrong results in the core, each caught on the job where it showed.</summary>
Public Class CoreSlipTests

    <Fact>
    Public Sub NewProjectTakesTheConfiguredPotentialEvaporation()
        ' The first NewProject loads the options so that the shared settings exist before one
        ' value is changed.
        NewProject()
        Try
            ' The value is set only in memory and not saved. The NewProject in Finally reloads the
            ' file and so undoes it for other tests.
            clsWABILAOptions.settings.pot_evaporation = 600
            Dim p As New clsSystem
            Assert.Equal(600, p.UnbebauterZustand.Verdunstung_mm_pot)
        Finally
            NewProject()
        End Try
    End Sub

    <Fact>
    Public Sub UndevelopedListHoldsOnlyTheCurrentProject()
        NewProject()
        ' Two projects in a row must not stack their undeveloped entries. The second still has
        ' exactly one.
        Assert.Equal(1, NewProject().UnbebauterZustand.ListeUnbebauterZustand.Count)
        ' In list mode a loaded project has the file's entries only: one of 1,000 m².
        Dim p = NewProject()
        ' List mode is switched on before saving, so the file carries the list entries.
        p.UnbebauterZustand.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.ListeFlächen
        Dim file = Path.Combine(Path.GetTempPath(), "CoreListe.wxl")
        Try
            p.FileAndPath = New FileInfo(file)
            Assert.Equal("", p.Save(p.VariantenListe))
            Dim q As New clsSystem(file)
            Assert.Equal(1, q.UnbebauterZustand.ListeUnbebauterZustand.Count)
            ' In list mode the area comes from the file's single entry, 1,000 m², not from the
            ' 10,000 m² set on the site.
            Assert.Equal(1000, q.UnbebauterZustand.Groesse_m2)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub SaveAndLoadKeepTheGroundwaterDepthClass()
        Dim p = NewProject()
        Dim file = Path.Combine(Path.GetTempPath(), "CoreGWFlur.wxl")
        Try
            p.FileAndPath = New FileInfo(file)
            p.Save(p.VariantenListe)
            Dim gw = New clsSystem(file).UnbebauterZustand.GWNeuData.GWNeuData
            ' The text "2 - 3" and its class code 3 must both come back after a round trip.
            Assert.Equal("2 - 3", gw.GWFlurBeschreibung)
            Assert.Equal(3, gw.codeGWF)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ManyAreasIntoOneMeasureLoseNoInflow()
        ' A 100,000 m² site leaves room for 400 roofs of 10 m² each.
        Dim p = NewProject(100000)
        Dim v = p.VariantenListe(0)
        Dim pipe = AddElement(v, Definitionen.FlRWB.Maßnahme, "Rohr, Rinne, steiler Graben", 0, "Rinne")
        Dim roofs As New List(Of clsSystemelement)
        For i = 1 To 400
            Dim roof = AddElement(v, Definitionen.FlRWB.Fläche, "Steildach, alle Deckungsmaterialien", 10, "Dach " & i)
            roof.EntwaessertIn = pipe.ID
            roofs.Add(roof)
        Next
        ' Ten runs over the same project: inflow must not pile up between calculations. Each run,
        ' the pipe's catchment stays 400 × 10 = 4000 m², and its inflow equals the sum of the roof
        ' runoffs.
        For run = 1 To 10
            Assert.Equal("", p.BerechnungBebauterZustand())
            Assert.Equal(4000, pipe.EZGGroesse_m2)
            Assert.Equal(roofs.Sum(Function(r) r.Abfluss_m3), pipe.Zufluss_m3, 6)
            ' A VolFehler of zero means the variant's water volumes balance.
            Assert.Equal(0, v.VolFehler, 9)
        Next
    End Sub

    <Fact>
    Public Sub WithdrawalUpstreamOfAMeasureIsCounted()
        Dim p = NewProject()
        Dim v = p.VariantenListe(0)
        Dim roof = AddElement(v, Definitionen.FlRWB.Fläche, "Steildach, alle Deckungsmaterialien", 1000, "Dach")
        Dim rwn = AddElement(v, Definitionen.FlRWB.Maßnahme, "Regenwassernutzung", 0, "Zisterne")
        Dim pipe = AddElement(v, Definitionen.FlRWB.Maßnahme, "Rohr, Rinne, steiler Graben", 0, "Rinne")
        ' The chain is roof → cistern → pipe. Targets are given by name after all three elements
        ' have been added.
        roof.EntwaessertInName = "Zisterne"
        rwn.EntwaessertInName = "Rinne"
        Assert.Equal("", p.BerechnungBebauterZustand())
        ' Over 100 m³ taken from a 1000 m² roof shows that the cistern really withdraws water.
        Assert.True(rwn.Entnahme_m3 > 100)
        ' The variant's total withdrawal must be this element's withdrawal, since it is the only
        ' withdrawing element.
        Assert.Equal(rwn.Entnahme_m3, v.BebauterZustand.Entnahme_m3, 6)
        Assert.Equal(0, v.VolFehler, 9)
        ' Partly covered, the withdrawal is one of the shares of the inflow, not added on top.
        rwn.AnteilFlaeche = 0.5
        p.BerechnungBebauterZustand()
        ' The balance must close: inflow equals runoff, groundwater recharge, evaporation and
        ' withdrawal together.
        Assert.Equal(rwn.Zufluss_m3, rwn.Abfluss_m3 + rwn.GWN_m3 + rwn.Verdunstung_m3 + rwn.Entnahme_m3, 6)
    End Sub
End Class
