''' <summary>
''' Estimates the water balance of one site (actual evaporation, direct runoff and groundwater
''' recharge) from banded classes of climate, soil, groundwater depth, relief and land use. Each
''' factor is held as a label, a numeric value and an integer code, and the property setters keep
''' these in step through shared parallel arrays in which one index selects the label, the ID and
''' the representative value. LoadData must fill the two shared lookup tables from embedded
''' resources before Berechnen or GWNeu_Berechnen can look anything up, and both call it while
''' DataRead is false. The codes are joined digit by digit into keys for those tables.
''' SetGISValues_BK50_P_ETp_LandUse_Slope first turns raw GIS and user inputs into these labels.
''' </summary>
Public Class GWNeu

    ''' <summary>
    ''' The defaults agree with the default codes below: "Sand nFK gering" is BodenID 1, "Acker" is
    ''' NutzungID 12, "2 - 3" is GWFlurabstandID 3 with midpoint 2.5, and "0 - 20" is ReliefID 1
    ''' with value 10.
    ''' </summary>
    Private _BodenBeschreibung As String = "Sand nFK gering"
    Private _NutzungBeschreibung As String = "Acker"
    Private _GWFlurBeschreibung As String = "2 - 3"
    Private _GWFlurabstand_m As Double = 2.5
    Private _ReliefBeschreibung As String = "0 - 20"
    Private _ReliefEnergie_mkm2 As Double = 10
    ''' <summary>
    ''' Left empty so that Berechnen derives the climate band from _Verdunstung_ETp.
    ''' </summary>
    Private _KlimaBeschreibung As String = ""
    Private _Verdunstung_ETp As Double = DefaultETp_value


    Private _codeRelief As Integer = 1
    Private _codeGWF As Integer = 3
    Private _codeNutzung As Integer = 12
    Private _codeKlima As Integer = 1
    Private _codeBoden As Integer = 1

    ''' <summary>
    ''' The lookup tables are shared, so they are loaded at most once per process; after a failed
    ''' load DataRead stays False and the next instance or calculation tries again.
    ''' </summary>
    Public Sub New()
        If DataRead = False Then
            LoadData()
        End If
    End Sub

    Public Property BodenBeschreibung() As String
        Get
            Return _BodenBeschreibung
        End Get
        Set(ByVal value As String)
            _BodenBeschreibung = value
            ' A label that is not in Boden gives IndexOf -1, so BodenID(-1) throws
            ' IndexOutOfRangeException after the description field has already been changed. The
            ' same holds for the other label setters.
            codeBoden = GWNeu.BodenID(Array.IndexOf(GWNeu.Boden, value))

        End Set
    End Property
    Public Property NutzungBeschreibung() As String
        Get
            Return _NutzungBeschreibung
        End Get
        Set(ByVal value As String)
            _NutzungBeschreibung = value
            codeNutzung = NutzungID(Array.IndexOf(GWNeu.NutzungAlle, value))

        End Set
    End Property
    Public Property GWFlurBeschreibung() As String
        Get
            Return _GWFlurBeschreibung
        End Get
        Set(ByVal value As String)
            _GWFlurBeschreibung = value
            ' The exact depth is replaced by the midpoint of the band, for example "1 - 2" gives
            ' 1.5 m.
            _GWFlurabstand_m = GWFlurWert(Array.IndexOf(GWFlurabstand, value))
            codeGWF = GWNeu.GWFlurabstandID(Array.IndexOf(GWNeu.GWFlurabstand, value))
        End Set
    End Property
    Public Property GWFlurabstand_m() As Double
        Get
            Return _GWFlurabstand_m
        End Get
        Set(ByVal value As Double)
            _GWFlurabstand_m = value
            ' GWFlurCode writes the matching band label into _GWFlurBeschreibung by reference, and
            ' the codeGWF setter then resets the depth to the band midpoint. Setting 2.2 therefore
            ' gives code 3, label "2 - 3" and a stored value of 2.5.
            codeGWF = GWFlurCode(value, _GWFlurBeschreibung)
        End Set
    End Property
    Public Property ReliefBeschreibung() As String
        Get
            Return _ReliefBeschreibung
        End Get
        Set(ByVal value As String)
            _ReliefBeschreibung = value
            codeRelief = GWNeu.ReliefID(Array.IndexOf(GWNeu.Relief, value))
            ' The codeRelief setter has already assigned the same value, so this repeat changes
            ' nothing when the label is known.
            _ReliefEnergie_mkm2 = ReliefWert(Array.IndexOf(GWNeu.Relief, value))
        End Set
    End Property
    Public Property ReliefEnergie_mkm2() As Double
        Get
            Return _ReliefEnergie_mkm2
        End Get
        Set(ByVal value As Double)
            _ReliefEnergie_mkm2 = value
            ' As with the groundwater depth, the exact value is snapped: 35 gives code 2, label
            ' "20 - 40" and a stored value of 30.
            codeRelief = ReliefCode(value, _ReliefBeschreibung)
        End Set
    End Property
    Public Property KlimaBeschreibung() As String
        Get
            Return _KlimaBeschreibung
        End Get
        Set(ByVal value As String)
            _KlimaBeschreibung = value
            ' codeKlima is not updated here; Berechnen derives it from this label before it uses
            ' it.
            _Verdunstung_ETp = KlimaWert(Array.IndexOf(GWNeu.Klima, value))
        End Set
    End Property
    Public Property Verdunstung_ETp() As Double
        Get
            Return _Verdunstung_ETp
        End Get
        Set(ByVal value As Double)
            _Verdunstung_ETp = value
            ' The codeKlima setter replaces the ETp with the band's representative value, so 505
            ' becomes code 3 and 510.
            codeKlima = KlimaCode(_Verdunstung_ETp, _KlimaBeschreibung)
        End Set
    End Property

    Public Property codeRelief() As Integer
        Get
            Return _codeRelief
        End Get
        Set(ByVal value As Integer)
            ' A code that is not in ReliefID is stored, but the label and value keep their old
            ' contents. Berechnen then overwrites the code from the label.
            _codeRelief = value
            Dim iIndex As Integer = Array.IndexOf(GWNeu.ReliefID, value)
            If iIndex >= 0 AndAlso iIndex < GWNeu.Relief.Length Then
                _ReliefBeschreibung = GWNeu.Relief(iIndex)
                _ReliefEnergie_mkm2 = GWNeu.ReliefWert(iIndex)
            End If
        End Set
    End Property
    Public Property ReliefGefalleProzentBeschreibung() As String
        Get
            ' Relies on ReliefGefaelleProzent being parallel to ReliefID, so code 3 gives "4 -
            ' 10".
            Dim idx As Integer = Array.IndexOf(GWNeu.ReliefID, codeRelief)
            If idx >= 0 AndAlso idx < GWNeu.ReliefGefaelleProzent.Length Then
                Return GWNeu.ReliefGefaelleProzent(idx)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' An unknown percentage label is ignored and leaves codeRelief unchanged.
            Dim idx As Integer = Array.IndexOf(GWNeu.ReliefGefaelleProzent, value)
            If idx >= 0 AndAlso idx < GWNeu.ReliefID.Length Then
                codeRelief = GWNeu.ReliefID(idx)
            End If
        End Set
    End Property
    Public Property codeGWF() As Integer
        Get
            Return _codeGWF
        End Get
        Set(ByVal value As Integer)

            _codeGWF = value
            Dim iIndex As Integer = Array.IndexOf(GWNeu.GWFlurabstandID, value)
            If iIndex >= 0 AndAlso iIndex < GWNeu.GWFlurabstand.Length Then
                _GWFlurBeschreibung = GWNeu.GWFlurabstand(iIndex)
                _GWFlurabstand_m = GWNeu.GWFlurWert(iIndex)
            End If
        End Set
    End Property
    Public Property codeNutzung() As Integer
        Get
            Return _codeNutzung
        End Get
        Set(ByVal value As Integer)

            _codeNutzung = value
            Dim iIndex As Integer = Array.IndexOf(GWNeu.NutzungID, value)
            If iIndex >= 0 AndAlso iIndex < GWNeu.NutzungAlle.Length Then
                _NutzungBeschreibung = GWNeu.NutzungAlle(iIndex)
            End If
        End Set
    End Property
    Public Property codeKlima() As Integer
        Get
            Return _codeKlima
        End Get
        Set(ByVal value As Integer)

            _codeKlima = value
            Dim iIndex As Integer = Array.IndexOf(GWNeu.KlimaID, value)
            If iIndex >= 0 AndAlso iIndex < GWNeu.Klima.Length Then
                _KlimaBeschreibung = GWNeu.Klima(iIndex)
                _Verdunstung_ETp = GWNeu.KlimaWert(iIndex)


            End If
        End Set
    End Property
    Public Property codeBoden() As Integer
        Get
            Return _codeBoden
        End Get
        Set(ByVal value As Integer)

            _codeBoden = value
            Dim iIndex As Integer = Array.IndexOf(GWNeu.BodenID, value)
            If iIndex >= 0 AndAlso iIndex < GWNeu.Boden.Length Then
                _BodenBeschreibung = GWNeu.Boden(iIndex)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string on success or the exception text on failure. The output properties
    ''' are changed only when the lookups succeed.
    ''' </summary>
    Public Function Berechnen() As String
        Try

            If DataRead = False Then
                LoadData()
            End If
            '
            ' Codes berechnen
            '
            codeRelief = WaBiLa_cr.GWNeu.ReliefID(Array.IndexOf(GWNeu.Relief, _ReliefBeschreibung))
            codeGWF = WaBiLa_cr.GWNeu.GWFlurabstandID(Array.IndexOf(GWNeu.GWFlurabstand, _GWFlurBeschreibung))
            codeNutzung = WaBiLa_cr.GWNeu.NutzungID(Array.IndexOf(GWNeu.NutzungAlle, NutzungBeschreibung))
            codeBoden = WaBiLa_cr.GWNeu.BodenID(Array.IndexOf(GWNeu.Boden, BodenBeschreibung))

            If KlimaBeschreibung = "" Then
                ' KlimaBeschreibung is a property passed ByRef, so VB copies the band label back
                ' through its setter, which also resets _Verdunstung_ETp to that band's
                ' representative value.
                KlimaCode(_Verdunstung_ETp, KlimaBeschreibung)
            End If
            codeKlima = GWNeu.KlimaID(Array.IndexOf(GWNeu.Klima, KlimaBeschreibung))


            'Verdunstung berechnen
            Dim iVerdunstungCode As Integer = CInt(codeKlima.ToString & codeBoden.ToString & codeGWF.ToString & codeNutzung.ToString)
            ' The runoff key uses the relief code in the first place instead of the climate code,
            ' for example 11312.
            Dim iDirektabflussCode As Integer = CInt(codeRelief.ToString & codeBoden.ToString & codeGWF.ToString & codeNutzung.ToString)
            ' A key missing from the table throws KeyNotFoundException, which is caught and
            ' returned as text.
            Verdunstung_ETa_mm = GWNeu.Verdunstung(iVerdunstungCode)

            'Direktabfluss
            Dim Abflussanteil As Double = GWNeu.Direktabfluss(iDirektabflussCode) / 100
            ' The table holds the runoff percentage of P − ETa: with P 600, ETa 450 and 20 %,
            ' runoff is 150 × 0.2 = 30 mm. Unlike GWNeu_Berechnen, ETa is not capped at P here.
            Direktabfluss_mm = (Niederschlag_mm - Verdunstung_ETa_mm) * Abflussanteil

            'Grundwasserneubildung
            Grundwasserneubildung_mm = Niederschlag_mm - Verdunstung_ETa_mm - Direktabfluss_mm


            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds both dictionaries from scratch on each call.
    ''' </summary>
    Public Shared Sub LoadData()
        Try
            'Direktabfluss und Verdunstungswerte einlesen
            Dim ds As String() = New String(1) {}
            Direktabfluss = New Dictionary(Of Integer, Double)()
            Verdunstung = New Dictionary(Of Integer, Double)()

            ' Splits on any line-break style and drops empty lines. The loop starts at index 1, so
            ' the first line is skipped as a header.
            Dim Werte() As String = My.Resources.Direktabfluss.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            For j As Integer = 1 To Werte.GetUpperBound(0)
                ds = Werte(j).Split(New Char() {CChar(vbTab)})
                ' Each line needs a tab-separated integer key and a numeric value; CDbl parses the
                ' value with the current culture. A duplicate key or a malformed line throws, and
                ' the catch leaves DataRead False with the tables partly filled.
                Direktabfluss.Add(CInt(ds(0)), CDbl(ds(1)))
            Next


            Dim Werte2() As String = My.Resources.Verdunstung.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = 1 To Werte2.GetUpperBound(0)
                ds = Werte2(i).Split(New Char() {CChar(vbTab)})
                Verdunstung.Add(CInt(ds(0)), CDbl(ds(1)))
            Next
            DataRead = True
        Catch ex As Exception
            DataRead = False
        End Try

    End Sub
    ''' <summary>
    ''' A shared variant that takes codes directly and returns the shares of P as {runoff, recharge,
    ''' evaporation}, or Nothing on any failure. _fl and _fw scale the tabulated evaporation.
    ''' </summary>
    Public Shared Function GWNeu_Berechnen(_NutzungBeschreibung As String, _codeRelief As Integer, _codeGWF As Integer, _codeBoden As Integer, _ETP As Double, _P As Double, _fl As Double, _fw As Double) As Double()
        Try

            If DataRead = False Then
                LoadData()
            End If
            '
            ' Codes berechnen
            '

            Dim codeNutzung As Integer = WaBiLa_cr.GWNeu.NutzungID(Array.IndexOf(GWNeu.NutzungAlle, _NutzungBeschreibung))
            ' Receives the climate label that KlimaCode writes by reference; only the code is used
            ' afterwards.
            Dim ETpBeschreibung As String = ""

            Dim iKlimaCode As Integer = KlimaCode(_ETP, ETpBeschreibung)

            'Verdunstung berechnen
            Dim iVerdunstungCode As Integer = CInt(iKlimaCode.ToString & _codeBoden.ToString & _codeGWF.ToString & codeNutzung.ToString)
            Dim iDirektabflussCode As Integer = CInt(_codeRelief.ToString & _codeBoden.ToString & _codeGWF.ToString & codeNutzung.ToString)


            Dim res(2) As Double
            Dim Abflussanteil As Double = GWNeu.Direktabfluss(iDirektabflussCode) / 100
            Dim Verdunstung As Double = GWNeu.Verdunstung(iVerdunstungCode)
            Dim VerdunstungSumme As Double = Verdunstung * _fl * _fw
            ' Capping evaporation at P keeps the other two shares from going negative, so the
            ' three results always add up to 1.
            If _P < VerdunstungSumme Then VerdunstungSumme = _P

            'Direktabfluss
            res(0) = (_P - VerdunstungSumme) * Abflussanteil / _P

            'Grundwasserneubildung
            res(1) = (_P - VerdunstungSumme) * (1 - Abflussanteil) / _P


            res(2) = VerdunstungSumme / _P

            Return res

        Catch ex As Exception
            Return Nothing

        End Try
    End Function


    ''' <summary>
    ''' Shared by all instances and set only by LoadData.
    ''' </summary>
    Public Shared DataRead As Boolean = False

    ''' <summary>
    ''' The label, ID and midpoint arrays are parallel and must keep the same length and order.
    ''' </summary>
    Public Shared GWFlurabstand() As String = New String() {"0 - 1", "1 - 2", "2 - 3", "> 3"}
    Public Shared GWFlurabstandID() As Integer = New Integer() {1, 2, 3, 4}
    Public Shared GWFlurWert() As Double = New Double() {0.5, 1.5, 2.5, 3.5}

    Public Shared Boden() As String = New String() {"Sand nFK gering", "lehmiger Sand nFK mittel", "schluffiger Lehm nFK hoch", "Lössböden", "Pseudogley"}
    Public Shared BodenID() As Integer = New Integer() {1, 2, 3, 4, 5}

    ''' <summary>
    ''' The first nine entries of NutzungAlle.
    ''' </summary>
    Public Shared Nutzung() As String = New String() {"Landwirtschaftliche Nutzung", "Acker", "Grünland", "Brache", "vegetationslos", "Laubwald", "Mischwald", "Nadelwald", "Versieg. 0 % Mischveg."}

    Public Shared NutzungAlle() As String = New String() {"Landwirtschaftliche Nutzung", "Acker", "Grünland", "Brache", "vegetationslos", _
        "Laubwald", "Mischwald", "Nadelwald", "Versieg. 0 % Mischveg.", "Versieg. 1-20 % Mischveg.", "Versieg. 21-40 % Mischveg.", "Versieg. 41-60 % Mischveg.", "Versieg. 61-80 % Mischveg.", "Versieg. 81-100 % Mischveg.", "Wasserflächen mit Ablauf", _
        "Wasserflächen  ohne Ablauf", "Halde, Deponie undifferenziert", "Deponie in Betrieb (unbew.), nFK gering", "Deponie rekultiviert (Mischveg.), nFK gering", "Halde in Schüttung (unbew.), nFK gering", "Halde rekultiviert (Mischveg.), nFK gering", "Schlammteich vegetationslos, hohe nFK", _
        "Dachflächen entw.", "Asphalt, Beton entw.", "Betonverbund, entw.", "Mosaik-/Kleinpflaster, entw.", "Rasengittersteine, entw.", "verdichtet, entw.", _
        "versiegelt, nicht entw.", "Asphalt, Beton nicht entw.", "Betonverbund, nicht entw.", "Mosaik-/Kleinpflaster, nicht entw.", "Rasengittersteine, nicht entw.", "verdichtet, nicht entw."}


    ''' <summary>
    ''' Parallel to NutzungAlle, with 34 entries each. Every ID has two digits, which keeps the
    ''' table keys at five digits.
    ''' </summary>
    Public Shared NutzungID() As Integer = New Integer() {11, 12, 13, 14, 15, 21, 31, 41, 51, 52, 53, 54, 55, 56, 61, 62, 71, 72, 73, 74, 75, 76, 81, 82, 83, 84, 85, 86, 91, 92, 93, 94, 95, 96}

    Public Shared Relief() As String = New String() {"0 - 20", "20 - 40", "40 - 100", "> 100"}
    Public Shared ReliefID() As Integer = New Integer() {1, 2, 3, 4}
    Public Shared ReliefWert() As Double = New Double() {10, 30, 70, 110}
    ''' <summary>
    ''' Slope-percent bands matched by index to the relief-energy bands.
    ''' SetGISValues_BK50_P_ETp_LandUse_Slope uses the same limits of 2, 4 and 10 %.
    ''' </summary>
    Public Shared ReliefGefaelleProzent() As String = New String() {"0 - 2", "2 - 4", "4 - 10", "> 10"}

    Public Shared Klima() As String = New String() {"400 - 480", "480 - 500", "500 - 520", "520 - 540", "540 - 580", "580 - 640"}
    Public Shared KlimaID() As Integer = New Integer() {1, 2, 3, 4, 5, 6}
    ''' <summary>
    ''' The representative ETp for each band lies at or near its middle, for example 490 for "480 -
    ''' 500".
    ''' </summary>
    Public Shared KlimaWert() As Integer = New Integer() {440, 490, 510, 530, 560, 610}
    ''' <summary>
    ''' Upper limits are inclusive: 480 gives code 1 and 480.1 gives code 2. Values below 400 still
    ''' give code 1, and anything above 580 gives code 6, even beyond 640. Returning index + 1
    ''' matches KlimaID because the IDs run from 1 to 6.
    ''' </summary>
    Public Shared Function KlimaCode(ByVal ETp As Double, Optional ByRef ETp_Beschreibung As String = "") As Integer
        Dim i As Integer
        Select Case ETp
            Case Is <= 480 '400 - 480
                i = 0
                ETp_Beschreibung = Klima(i)
            Case Is <= 500 '480 - 500
                i = 1
                ETp_Beschreibung = Klima(i)
            Case Is <= 520 '500 - 520
                i = 2
                ETp_Beschreibung = Klima(i)
            Case Is <= 540 '520 - 540
                i = 3
                ETp_Beschreibung = Klima(i)
            Case Is <= 580 '540 - 580
                i = 4
                ETp_Beschreibung = Klima(i)
            Case Else '580 - 640
                i = 5
                ETp_Beschreibung = Klima(i)
        End Select
        Return i + 1

    End Function
    ''' <summary>
    ''' Uses inclusive upper limits of 20, 40 and 100, so 40 gives code 2 and 40.5 gives code 3.
    ''' </summary>
    Public Shared Function ReliefCode(ByVal dbReliefenergie As Double, Optional ByRef RelEnerBeschr As String = "") As Integer
        Dim i As Integer
        Select Case dbReliefenergie
            Case Is <= 20
                i = 0
                RelEnerBeschr = Relief(i)
            Case Is <= 40
                i = 1
                RelEnerBeschr = Relief(i)
            Case Is <= 100
                i = 2
                RelEnerBeschr = Relief(i)
            Case Else
                i = 3
                RelEnerBeschr = Relief(i)
        End Select
        Return i + 1
    End Function
    ''' <summary>
    ''' Uses inclusive limits in metres: 1.0 gives code 1, and any depth above 3 gives code 4.
    ''' </summary>
    Public Shared Function GWFlurCode(ByVal dbGWFlurAbstand As Double, Optional ByRef GWFlurBeschr As String = "") As Integer
        Dim i As Integer
        Select Case dbGWFlurAbstand
            Case Is <= 1
                i = 0
                GWFlurBeschr = GWFlurabstand(i)
            Case Is <= 2
                i = 1
                GWFlurBeschr = GWFlurabstand(i)
            Case Is <= 3
                i = 2
                GWFlurBeschr = GWFlurabstand(i)
            Case Else
                i = 3
                GWFlurBeschr = GWFlurabstand(i)
        End Select
        Return i + 1
    End Function

    ''' <summary>
    ''' Keyed by the five-digit codes built in Berechnen. They stay Nothing until LoadData runs.
    ''' </summary>
    Public Shared Verdunstung As Dictionary(Of Integer, Double)
    Public Shared Direktabfluss As Dictionary(Of Integer, Double)

    Public Property Niederschlag_mm As Double = DefaultP
    ''' <summary>
    ''' Written only by Berechnen.
    ''' </summary>
    Public Property Direktabfluss_mm As Double = 0
    Public Property Grundwasserneubildung_mm As Double = 0
    Public Property Verdunstung_ETa_mm As Double = 0

    ''' <summary>
    ''' Werte aus Gis-Schnittfläche und Eingabe des Benutzers setzen
    ''' </summary>
    ''' <param name="P">Gebietsniederschlag [mm] :   </param>
    ''' <param name="ETp">potentielle Verdunstung [mm] :  GIS (VG250) Gebietsmittel langjähriger Durchschnitt</param>
    ''' <param name="Tiefe">Gründigkeit in Dezimeter :Eingabe des Benutzers </param>
    ''' <param name="nFK">nutzbare Feldkapazität in mm  :Eingabe des Benutzers </param>
    ''' <param name="GWStufe">Tiefenstufen Grundwasserflurabstand (BK50):  Zeichenfolge von z.B. "013" - Stufe 3 dominierend ; 10 - 13dm flurfern angrenzend </param>
    ''' <param name="SWStufe">Tiefenstufen Staunässe (BK50) :  Zeichenfolge von z.B. "233" - Stufe 3 dominierend ; 20 - 23dm staunass angrenzend </param>
    ''' <param name="NeigungProz">Hangneigung: GIS von Digital Elevation Model 25m berechnet, Gebietsmittel </param>
    ''' <param name="LandUse">Flächennutzung:  GIS (DLM vs. 7.1) Diskretisierter Anteil Landnutzung (Mosaik)</param>
    ''' <returns>Fehlerbeschreibung bzw. leere Zeichenfolge</returns>
    ''' <remarks></remarks>
    Public Function SetGISValues_BK50_P_ETp_LandUse_Slope(ByVal P As Double, ByVal ETp As Double, ByVal Tiefe As Double, _
    ByVal nFK As Double, ByVal GWStufe As String, ByVal SWStufe As String, _
    ByVal NeigungProz As Double, ByVal LandUse As String) As String
        Try
            ' The precipitation and ETp are stored before the stage strings are parsed, so these
            ' two remain changed even if parsing later throws.
            Niederschlag_mm = P
            ' Goes through the setter, so the ETp is snapped to its band value, for example 505
            ' becomes 510.
            Verdunstung_ETp = ETp

            'Grundwasserflurstufen auswerten
            '-------------------------------
            Dim GWStufenSchlüssel As Integer
            Dim SWStufenSchlüssel As Integer
            ' Any "-" anywhere counts as no data and gives stage 0, which later selects the "> 3"
            ' depth band.
            If GWStufe.Contains("-") Then
                'keine Angabe
                GWStufenSchlüssel = 0
            Else
                ' A single digit is taken as it is. For longer strings such as "013", only the
                ' last character is used, giving 3. An empty string makes Substring throw, and the
                ' error text is returned.
                If GWStufe.Length = 1 AndAlso Integer.TryParse(GWStufe, GWStufenSchlüssel) Then
                Else
                    'nur die letzte Ziffer (dominierende Stufe) auswerten
                    Dim Dezimeterangabe As String = GWStufe.Substring(GWStufe.Length - 1, 1)
                    If Integer.TryParse(Dezimeterangabe, GWStufenSchlüssel) = False Then GWStufenSchlüssel = 0
                End If
            End If
            'Staunässe-Tiefenstufen auswerten
            '-------------------------------
            If SWStufe = "-" Then
                'keine Angabe
                SWStufenSchlüssel = 0
            Else
                If SWStufe.Length = 1 AndAlso Integer.TryParse(SWStufe, SWStufenSchlüssel) Then
                Else
                    'nur die letzte Ziffer (dominierende Stufe) auswerten
                    Dim Dezimeterangabe As String = SWStufe.Substring(SWStufe.Length - 1, 1)
                    If Integer.TryParse(Dezimeterangabe, SWStufenSchlüssel) = False Then SWStufenSchlüssel = 0
                End If
            End If


            'Bodenart nach nutzbarer Feldkapazität auswerten
            '-----------------------------------------------
            If SWStufenSchlüssel >= 3 Then
                BodenBeschreibung = GWNeu.Boden(4)
            Else
                ' Field capacity per decimetre: 180 mm over 10 dm gives 18, which selects
                ' "schluffiger Lehm nFK hoch". With Tiefe zero a positive nFK gives Infinity and
                ' selects "Lössböden".
                Dim nFKjeDezimeter As Double = nFK / Tiefe
                If nFKjeDezimeter >= 20 Then
                    BodenBeschreibung = GWNeu.Boden(3)
                ElseIf nFKjeDezimeter >= 16 Then
                    BodenBeschreibung = GWNeu.Boden(2)
                ElseIf nFKjeDezimeter >= 13 Then
                    BodenBeschreibung = GWNeu.Boden(1)
                Else
                    BodenBeschreibung = GWNeu.Boden(0)
                End If

            End If


            'Grundwasser-Flurabstand
            '-----------------------
            If GWStufenSchlüssel = 1 Or GWStufenSchlüssel = 2 Then
                GWFlurBeschreibung = GWFlurabstand(0)
            ElseIf GWStufenSchlüssel = 3 Or GWStufenSchlüssel = 4 Then
                GWFlurBeschreibung = GWFlurabstand(1)
            ElseIf GWStufenSchlüssel = 5 Then
                GWFlurBeschreibung = GWFlurabstand(2)
            Else
                GWFlurBeschreibung = GWFlurabstand(3)

            End If

            'Geländeausbildung (Hangneigung)
            '-------------------------------
            If (NeigungProz > 10.0) Then
                ReliefBeschreibung = GWNeu.Relief(3)
            ElseIf (NeigungProz > 4.0) Then
                ReliefBeschreibung = GWNeu.Relief(2)
            ElseIf (NeigungProz > 2.0) Then
                ReliefBeschreibung = GWNeu.Relief(1)
            Else
                ReliefBeschreibung = GWNeu.Relief(0)
            End If

            ' The match is exact and case-sensitive. An unknown land use keeps the previous label
            ' and code.
            If NutzungAlle.Contains(LandUse) Then NutzungBeschreibung = LandUse

            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

End Class
