' Two roof-type system elements, clsSE_Einstaudach and clsSE_Steildach, split one precipitation
' depth into runoff, groundwater recharge and evaporation, and convert the parts into depths and
' volumes. The caller fills Parameter (item 0 is the storage value), Niederschlag_mm,
' Verdunstung_mm_pot and Groesse_m2, then calls CalculateAufteilungsfaktoren. That call writes the
' a-coefficients and the mm and m3 outputs on the same instance. Both classes follow the same
' steps: a regression for the runoff share, evaporation as the remainder, no recharge, then
' clsSystemelement.NormlizeAufteilungsfaktoren. Only the regression constants differ.
Namespace Flaechen


    Public Class clsSE_Einstaudach : Implements ISystemelement

        ''' <summary>
        ''' The default is overwritten by Parameter(0).Wert at the start of every calculation, so it
        ''' never reaches the formula.
        ''' </summary>
        Dim Speicher As Double = 0.6

        ''' <summary>
        ''' Returns "" on success; any exception is caught and returned as text. In that case,
        ''' outputs already assigned before the failure keep their new values.
        ''' </summary>
        Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren

            Try
                ' Needs Parameter to be set and to hold at least one item. Otherwise the indexer
                ' throws and the exception text is returned.
                Speicher = Parameter(0).Wert

                'Einstaudach 
                aAbfluss = 0.9231 + 0.00025 * Niederschlag_mm - 0.00032 * Verdunstung_mm_pot - 0.1472 * Math.Log(Speicher + 1)
                aGWN = 0
                ' Evaporation takes the remainder, so before normalisation A+G+V equals 1; in the
                ' example above, V ≈ 0.138.
                aVerdunstung = 1 - aAbfluss


                'Split-Algorithmus
                Dim A As Double
                Dim G As Double
                Dim E As Double
                Dim V As Double

                A = aAbfluss
                G = aGWN
                V = aVerdunstung
                ' The fourth share is passed as 0, and the value the call leaves in E is not
                ' copied to any property, so aEntnahme is not set here.
                E = 0

                Call clsSystemelement.NormlizeAufteilungsfaktoren(A, G, V, E)

                ' The properties take back whatever values the normaliser leaves in the locals, so
                ' the depths below use the normalised shares.
                aVerdunstung = V
                aGWN = G
                aAbfluss = A

                'Berechnung der Ab- Zu- und Abflüsse
                Zufluss_mm = Niederschlag_mm
                ' Every output depth is a share of the precipitation; Zufluss_mm is the full
                ' precipitation.
                Abfluss_mm = Niederschlag_mm * aAbfluss
                GWN_mm = Niederschlag_mm * aGWN
                Verdunstung_mm = Niederschlag_mm * aVerdunstung

                ' mm / 1000 gives metres, times m² gives m³; 800 mm on 100 m² is 80 m³.
                Zufluss_m3 = Niederschlag_mm / 1000 * Groesse_m2
                Abfluss_m3 = Groesse_m2 * Abfluss_mm / 1000
                GWN_m3 = Groesse_m2 * GWN_mm / 1000
                Verdunstung_m3 = Groesse_m2 * Verdunstung_mm / 1000


                Return ""
            Catch ex As Exception
                Return ex.ToString
            End Try

        End Function


        Public Property Parameter As ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter

        ''' <summary>
        ''' This default value is not read by the calculation in this class.
        ''' </summary>
        Public Property kfWert_mmh As Double = 36 Implements ISystemelement.kfWert_mmh

        Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2

        ''' <summary>
        ''' This element always reports a non-zero size, whatever Groesse_m2 holds.
        ''' </summary>
        Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
            Get
                Return False
            End Get
        End Property

        Public Property ID As Integer Implements ISystemelement.ID
        Public Property Name As String
        Public Property ElementTyp As String Implements ISystemelement.ElementTyp
        Public Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption
        Public Property EntwaessertIn As Integer Implements ISystemelement.EntwaessertIn
        Public Property Gleichung As String Implements ISystemelement.Gleichung

        'Abbildungskoeffizienten
        Public Property aAbfluss As Double Implements ISystemelement.aAbfluss
        Public Property aGWN As Double Implements ISystemelement.aGWN
        Public Property aVerdunstung As Double Implements ISystemelement.aVerdunstung

        'Ein- und AusgWerte
        Public Property Niederschlag_mm As Double Implements ISystemelement.Niederschlag_mm
        Public Property Verdunstung_mm_pot As Double Implements ISystemelement.Verdunstung_mm_pot

        Public Property Zufluss_m3 As Double Implements ISystemelement.Zufluss_m3
        Public Property Zufluss_mm As Double Implements ISystemelement.Zufluss_mm

        Public Property Abfluss_m3 As Double Implements ISystemelement.Abfluss_m3
        Public Property Abfluss_mm As Double Implements ISystemelement.Abfluss_mm

        Public Property GWN_m3 As Double Implements ISystemelement.GWN_m3
        Public Property GWN_mm As Double Implements ISystemelement.GWN_mm

        Public Property Verdunstung_m3 As Double Implements ISystemelement.Verdunstung_m3
        Public Property Verdunstung_mm As Double Implements ISystemelement.Verdunstung_mm

        Public Property aEntnahme As Double Implements ISystemelement.aEntnahme
        Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3
        Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm

        Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung

        Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

        Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
        Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand
    End Class

    ''' <summary>
    ''' Same procedure as clsSE_Einstaudach, with its own regression constants and a default storage
    ''' of 0.3.
    ''' </summary>
    Public Class clsSE_Steildach : Implements ISystemelement

        Dim Speicher As Double = 0.3

        Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren

            Try
                ' Needs at least one item in Parameter. A missing list or an empty one ends in the
                ' catch block, which returns the error text.
                Speicher = Parameter(0).Wert

                ' Example: Niederschlag_mm=800, Verdunstung_mm_pot=600 and Speicher=0.3 give
                ' 0.9115+0.0565-0.0045-0.2063*ln(1.3) ≈ 0.909. The precipitation and evaporation
                ' terms are much weaker than in clsSE_Einstaudach, so the storage term dominates
                ' the change.
                aAbfluss = 0.9115 + 0.00007063 * Niederschlag_mm - 0.000007498 * Verdunstung_mm_pot - 0.2063 * Math.Log(Speicher + 1)
                aGWN = 0
                aVerdunstung = 1 - aAbfluss

                'Split-Algorithmus
                Dim A As Double
                Dim G As Double
                Dim E As Double
                Dim V As Double

                A = aAbfluss
                G = aGWN
                V = aVerdunstung
                ' E goes in as 0 and is discarded afterwards; only A, G and V are copied back.
                E = 0

                Call clsSystemelement.NormlizeAufteilungsfaktoren(A, G, V, E)

                aVerdunstung = V
                aGWN = G
                aAbfluss = A

                'Berechnung der Ab- Zu- und Abflüsse
                Zufluss_mm = Niederschlag_mm
                Abfluss_mm = Niederschlag_mm * aAbfluss
                GWN_mm = Niederschlag_mm * aGWN
                Verdunstung_mm = Niederschlag_mm * aVerdunstung

                ' Depth in mm times area in m², divided by 1000, gives volume in m³; each volume
                ' is the matching depth over Groesse_m2.
                Zufluss_m3 = Niederschlag_mm / 1000 * Groesse_m2
                Abfluss_m3 = Groesse_m2 * Abfluss_mm / 1000
                GWN_m3 = Groesse_m2 * GWN_mm / 1000
                Verdunstung_m3 = Groesse_m2 * Verdunstung_mm / 1000


                Return ""
            Catch ex As Exception
                Return ex.ToString
            End Try

        End Function


        Public Property Parameter As ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter
        Public Property kfWert_mmh As Double = 36 Implements ISystemelement.kfWert_mmh


        Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2
        Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2

        ''' <summary>
        ''' Always False, so a zero Groesse_m2 is still treated as a sized element; the volumes then
        ''' become 0.
        ''' </summary>
        Public ReadOnly Property IsGroesse_null As Boolean Implements ISystemelement.IsGroesse_null
            Get
                Return False
            End Get
        End Property

        Public Property ID As Integer Implements ISystemelement.ID
        Public Property Name As String
        Public Property ElementTyp As String Implements ISystemelement.ElementTyp
        Public Property ElementTypCaption As String Implements ISystemelement.ElementTypCaption
        Public Property EntwaessertIn As Integer Implements ISystemelement.EntwaessertIn
        Public Property Gleichung As String Implements ISystemelement.Gleichung

        'Abbildungskoeffizienten
        Public Property aAbfluss As Double Implements ISystemelement.aAbfluss
        Public Property aGWN As Double Implements ISystemelement.aGWN
        Public Property aVerdunstung As Double Implements ISystemelement.aVerdunstung

        'Ein- und AusgWerte
        Public Property Niederschlag_mm As Double Implements ISystemelement.Niederschlag_mm
        Public Property Verdunstung_mm_pot As Double Implements ISystemelement.Verdunstung_mm_pot

        Public Property Zufluss_m3 As Double Implements ISystemelement.Zufluss_m3
        Public Property Zufluss_mm As Double Implements ISystemelement.Zufluss_mm

        Public Property Abfluss_m3 As Double Implements ISystemelement.Abfluss_m3
        Public Property Abfluss_mm As Double Implements ISystemelement.Abfluss_mm

        Public Property GWN_m3 As Double Implements ISystemelement.GWN_m3
        Public Property GWN_mm As Double Implements ISystemelement.GWN_mm

        Public Property Verdunstung_m3 As Double Implements ISystemelement.Verdunstung_m3
        Public Property Verdunstung_mm As Double Implements ISystemelement.Verdunstung_mm

        Public Property aEntnahme As Double Implements ISystemelement.aEntnahme
        Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3
        Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm

        Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung

        Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante

        Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife

        Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

    End Class


End Namespace
