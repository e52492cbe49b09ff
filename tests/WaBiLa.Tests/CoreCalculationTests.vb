Imports WaBiLa_cr

''' <summary>
''' Calculation jobs of the core, with numbers checked by hand (P 800, ETp 500, site 10,000 m²,
''' undeveloped a/g/v 0.1/0.3/0.6). GWNeu numbers follow the placeholder tables' header rules:
''' ETa = 280 + 20·Klima + 10·Boden + 10·GW-Klasse + N, RD = (10·Relief + 2·Boden + M) % of (P − ETa),
''' with N, M per land use (0 for Acker and Grünland, +100/−10 forest, −100/+10 vegetationslos).
''' </summary>
Public Class CoreCalculationTests

    <Fact>
    Public Sub UndevelopedStateByFixedValuesAndByGWNeu()
        Dim uz = NewProject().UnbebauterZustand
        ' Fixed values as the base-data dialog enters them.
        uz.FixedAbfluss = 100 : uz.FixedGWN = 200 : uz.FixedVerdunstung = 500
        Assert.Equal("", uz.CalculateAufteilungsfaktoren())
        Assert.Equal({0.125, 0.25, 0.625}, {uz.aAbfluss, uz.aGWN, uz.aVerdunstung})
        uz.FixedVerdunstung = 300
        Assert.StartsWith("Summe von RD+GWN+ETa entspricht nicht dem Niederschlag", uz.CalculateAufteilungsfaktoren())

        ' GWNeu: ETp 500 → Klima 2, Sand 1, GW 2 - 3 → 3, Acker, relief 0 - 20 → ETa 360, RD 12 %.
        uz.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu
        Assert.Equal("", uz.CalculateAufteilungsfaktoren())
        Assert.Equal(52.8, uz.Abfluss_mm, 9)
        Assert.Equal(387.2, uz.GWN_mm, 9)
        Assert.Equal(360, uz.Verdunstung_mm, 9)
        Assert.Equal(0.066, uz.aAbfluss, 9)
        ' Lössböden (4): ETa 390, RD 18 % of 410.
        uz.GWNeuData.GWNeuData.BodenBeschreibung = "Lössböden"
        Assert.Equal("", uz.CalculateAufteilungsfaktoren())
        Assert.Equal(73.8, uz.Abfluss_mm, 9)
        Assert.Equal(336.2, uz.GWN_mm, 9)
        Assert.Equal(390, uz.Verdunstung_mm, 9)
        ' BK50 stage texts name the dominant stage last: "013" is GW stage 3, "021" waterlogging 1.
        With uz.GWNeuData.GWNeuData
            Assert.Equal("", .SetGISValues_BK50_P_ETp_LandUse_Slope(800, 500, 10, 150, "013", "021", 1, "Acker"))
            Assert.Equal(GWNeu.GWFlurabstand(1), .GWFlurBeschreibung)
            Assert.Equal(GWNeu.Boden(1), .BodenBeschreibung)
        End With
    End Sub

    <Fact>
    Public Sub DevelopedStateFlatRoofAndGarden()
        Dim p = RoofAndGarden()
        Assert.Equal("", p.BerechnungBebauterZustand())
        Dim v = p.VariantenListe(0)
        ' Roof a = 0.8658 + 0.0001659·800 − 0.00009945·500 − 0.1542·ln 1.6 = 0.87632.
        Assert.Equal(1402.11, Element(v, "Dach").Abfluss_m3, 2)
        Assert.Equal({0.1, 0.3, 0.6}, Element(v, "Garten").Parameter.Select(Function(par) par.Wert).ToArray)
        Assert.Equal(5000, v.MissingArea)
        With v.BebauterZustand
            Assert.Equal(204.21, .Abfluss_mm, 2)
            Assert.Equal(192.0, .GWN_mm, 2)
            Assert.Equal(403.79, .Verdunstung_mm, 2)
            Assert.Equal(0.25526, .aAbfluss, 5)
            Assert.Equal(1.0, .aAbfluss + .aGWN + .aVerdunstung, 9)
        End With
        Assert.Equal(0, v.VolFehler, 9)
        ' A share above 1 counts as the whole roof again.
        Element(v, "Dach").AnteilFlaeche = 0.5
        Element(v, "Dach").AnteilFlaeche = 50
        p.BerechnungBebauterZustand()
        Assert.Equal(1402.11, Element(v, "Dach").Abfluss_m3, 2)
    End Sub

    <Fact>
    Public Sub DevelopedStateRoofThroughPipeIntoSwale()
        Dim p = RoofPipeSwale(120)
        Assert.Equal("", p.BerechnungBebauterZustand())
        Dim v = p.VariantenListe(0)
        ' Levels: swale is the outlet (1), the pipe drains into it (2), the roof into the pipe (3).
        Assert.Equal({3, 2, 1}, v.SystemelementeListe.Select(Function(se) se.BerechnungsSchleife).ToArray)
        Dim mulde = Element(v, "Mulde")
        Assert.Equal(1120, mulde.EZGGroesse_m2)
        Assert.Equal(824.1, mulde.Zufluss_m3, 2)
        Assert.Equal(0, mulde.aAbfluss, 9)
        Assert.Equal(0.955446, mulde.aGWN, 6)
        Assert.Equal(787.39, mulde.GWN_m3, 2)
        With v.BebauterZustand
            Assert.Equal(71.04, .Abfluss_mm, 2)
            Assert.Equal(291.86, .GWN_mm, 2)
            Assert.Equal(437.1, .Verdunstung_mm, 2)
        End With
        Assert.Equal(0, v.VolFehler, 9)
    End Sub

    <Fact>
    Public Sub SwaleTooSmallForItsKfGivesItsErrorText()
        Dim p = RoofPipeSwale(100)
        Dim err = p.BerechnungBebauterZustand()
        Dim v = p.VariantenListe(0)
        Assert.Equal("Die Größe der Muldenversickerung ist zu klein für den kf-Wert! > 103 m²", Element(v, "Mulde").Fehlermeldung)
        Assert.StartsWith("Summe von RD+GWN+ETa entspricht nicht dem Niederschlag", err)
        Assert.True(Double.IsNaN(v.BebauterZustand.Abfluss_mm))
        ' The error list names the variant and the element.
        Assert.Equal("Fehlermeldungen:" & vbCrLf & "Variante: bebaut" & vbCrLf &
                     "ID 1:Mulde Die Größe der Muldenversickerung ist zu klein für den kf-Wert! > 103 m²" & vbCrLf,
                     p.WarnungenUndFehler())
    End Sub

    <Fact>
    Public Sub VegetationElementThroughTheGWNeuTables()
        Dim p = NewProject()
        Dim v = p.VariantenListe(0)
        Dim veg = AddElement(v, Definitionen.FlRWB.Fläche, "Vegetation: Hausgärten", 1000)
        ' Site codes as in the undeveloped state: Sand 1, relief 1, GW class 3.
        Assert.Equal({1.0, 1.0, 3.0}, {veg.Parameter(7).Wert, veg.Parameter(8).Wert, veg.Parameter(9).Wert})
        Assert.Equal("", p.BerechnungBebauterZustand())
        ' Shares 10 vegetationslos (ETa 260, RD 22 % of 540), 80 Grünland/Acker (360, 12 % of 440),
        ' 10 Laubwald (460, 2 % of 340): RD 11.88 + 42.24 + 0.68, ETa 26 + 288 + 46.
        Assert.Equal(54.8, veg.Abfluss_m3, 9)
        Assert.Equal(385.2, veg.GWN_m3, 9)
        Assert.Equal(360, veg.Verdunstung_m3, 9)
        ' fL 1.3 (sunny) raises each ETa by 30 %: 33.8 + 374.4 + 59.8 = 468 mm.
        veg.Parameter(5).Wert = 1.3
        Assert.Equal("", p.BerechnungBebauterZustand())
        Assert.Equal(468, veg.Verdunstung_m3, 9)
        ' Shares must add up to 100 %, up to rounding: 0.7 + 85.4 + 13.9 sums to 100.00000000000001.
        veg.Parameter(0).Wert = 0.7 : veg.Parameter(1).Wert = 85.4 : veg.Parameter(2).Wert = 13.9 : veg.Parameter(3).Wert = 0
        p.BerechnungBebauterZustand()
        Assert.Equal("", veg.Fehlermeldung)
        veg.Parameter(0).Wert = 20
        p.BerechnungBebauterZustand()
        Assert.StartsWith("Die Summe der Flächenanteile muss 100% ergeben.", veg.Fehlermeldung)
        ' On another undeveloped area the element takes that area's site codes: Lössböden 4.
        Dim loess As New Flaechen.clsUnbebauterZustand(Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu)
        loess.GWNeuData.GWNeuData.BodenBeschreibung = "Lössböden"
        p.UnbebauterZustand.ListeUnbebauterZustand.Add(loess)
        veg.ID_unbebauterZustand = loess.ID
        Assert.Equal(4.0, veg.Parameter(7).Wert)
    End Sub

    <Fact>
    Public Sub DeviationFromTheUndevelopedState()
        Dim p = RoofAndGarden()
        p.BerechnungBebauterZustand()
        Dim v = p.VariantenListe(0)
        ' RD 204.21 − 80, GWN 192 − 240, ETa 403.79 − 480 (mm/a); shares the same over P 800.
        Assert.Equal(124.2112 + 48 + 76.2112, v.WBsumme_mm, 2)
        Assert.Equal(0.155264 + 0.06 + 0.095264, v.windex, 5)
        Assert.Equal(0.155264, v.aAbflusssumme, 5)
        ' Without elements the developed state is the undeveloped one.
        v.SystemelementeListe.Clear()
        p.BerechnungBebauterZustand()
        Assert.Equal({0.0, 0.0, 0.0}, {v.WBsumme_mm, v.windex, v.aAbflusssumme})
    End Sub
End Class
