' Models a vegetated area whose water balance is the area-weighted sum of groundwater-recharge
' results. The depth properties read and write through GWNeuData, and the cubic-metre values are
' derived from them using Groesse_m2. CalculateAufteilungsfaktoren first validates the Parameter
' list with CheckParameter. It then replaces GWNeuData, calls GWNeu.GWNeu_Berechnen once per area
' share and stores the weighted fractions and depths. SetFW_AbhaengigVonBodengruppe can run
' beforehand to derive fW from the soil group, so the fW checks pass.
Namespace Flaechen
Public Class clsSE_Vegetationsflaeche
    Implements ISystemelement

#Region "Eigenschaften"

    ''' <summary>
    ''' Holds precipitation, potential evaporation and the result depths;
    ''' CalculateAufteilungsfaktoren swaps in a new instance.
    ''' </summary>
    Public Property GWNeuData As New GWNeu
    Public Property Parameter As System.ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter
    Public Property kfWert_mmh As Double = 36.0 Implements ISystemelement.kfWert_mmh
    ''' <summary>
    ''' 1 mm over 1 m² is 0.001 m³, so 50 mm on 200 m² gives 10 m³; setting this goes to Abfluss_mm,
    ''' whose setter ignores the value.
    ''' </summary>
    Public Property Abfluss_m3 As Double Implements ISystemelement.Abfluss_m3
        Set(value As Double)
            Me.Abfluss_mm = value * 1000 / Me.Groesse_m2
        End Set
        Get
            Abfluss_m3 = Me.Abfluss_mm / 1000 * Me.Groesse_m2
        End Get
    End Property
    ''' <summary>
    ''' As with GWN_mm and Verdunstung_mm, the setter discards its value, and the depth comes from
    ''' GWNeuData.
    ''' </summary>
    Public Property Abfluss_mm As Double Implements ISystemelement.Abfluss_mm
        Set(value As Double)
        End Set
        Get
            Abfluss_mm = GWNeuData.Direktabfluss_mm
        End Get
    End Property
    ''' <summary>
    ''' aAbfluss, aGWN and aVerdunstung are plain stored fractions of precipitation, written by
    ''' CalculateAufteilungsfaktoren.
    ''' </summary>
    Public Property aAbfluss As Double Implements ISystemelement.aAbfluss
    Public Property aGWN As Double Implements ISystemelement.aGWN
    Public Property GWN_mm As Double Implements ISystemelement.GWN_mm
        Set(value As Double)
        End Set
        Get
            GWN_mm = GWNeuData.Grundwasserneubildung_mm
        End Get
    End Property
    Public Property GWN_m3 As Double Implements ISystemelement.GWN_m3
        Set(value As Double)
            Me.GWN_mm = value * 1000 / Me.Groesse_m2
        End Set
        Get
            GWN_m3 = Me.GWN_mm / 1000 * Me.Groesse_m2
        End Get
    End Property

    Public Property Verdunstung_mm_pot As Double Implements ISystemelement.Verdunstung_mm_pot
        Set(value As Double)
            GWNeuData.Verdunstung_ETp = value
        End Set
        Get
            Verdunstung_mm_pot = GWNeuData.Verdunstung_ETp
        End Get
    End Property
    Public Property aVerdunstung As Double Implements ISystemelement.aVerdunstung
    Public Property Verdunstung_mm As Double Implements ISystemelement.Verdunstung_mm
        Set(value As Double)
        End Set
        Get
            Verdunstung_mm = GWNeuData.Verdunstung_ETa_mm
        End Get
    End Property
    Public Property Verdunstung_m3 As Double Implements ISystemelement.Verdunstung_m3
        Set(value As Double)
            Me.Verdunstung_mm = value * 1000 / Me.Groesse_m2
        End Set
        Get
            Verdunstung_m3 = Verdunstung_mm / 1000 * Me.Groesse_m2
        End Get
    End Property

    ''' <summary>
    ''' Stored here rather than derived; CalculateAufteilungsfaktoren sets it from precipitation and
    ''' area.
    ''' </summary>
    Public Property Zufluss_m3 As Double Implements ISystemelement.Zufluss_m3
    Public Property Zufluss_mm As Double Implements ISystemelement.Zufluss_mm
        Set(value As Double)
            Me.GWNeuData.Niederschlag_mm = value
        End Set
        Get
            Zufluss_mm = Me.GWNeuData.Niederschlag_mm
        End Get
    End Property
    ''' <summary>
    ''' Alias of Zufluss_mm, so both names share GWNeuData.Niederschlag_mm.
    ''' </summary>
    Public Property Niederschlag_mm As Double Implements ISystemelement.Niederschlag_mm
        Set(value As Double)
            Me.Zufluss_mm = value
        End Set
        Get
            Niederschlag_mm = Me.Zufluss_mm
        End Get
    End Property


    Public Property aEntnahme As Double Implements ISystemelement.aEntnahme
    Public Property Entnahme_m3 As Double Implements ISystemelement.Entnahme_m3
    Public Property Entnahme_mm As Double Implements ISystemelement.Entnahme_mm
    Public Property Fehlermeldung As String = "" Implements ISystemelement.Fehlermeldung
    Public Property BerechnungsSchleife As Integer Implements ISystemelement.BerechnungsSchleife
    Public Property SystemVariante As clsSystemVariante Implements ISystemelement.SystemVariante
    Public Property EZGGroesse_m2 As Double Implements ISystemelement.EZGGroesse_m2
    Public Property Groesse_m2 As Double Implements ISystemelement.Groesse_m2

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
    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

#End Region

#Region "Konstruktoren"
    Public Sub New(TypFlaecheMaßnahme As String)
        Me.ElementTyp = TypFlaecheMaßnahme
        Me.ElementTypCaption = Me.ElementTyp
    End Sub
#End Region

#Region "Berechnungen"
    ''' <summary>
    ''' Returns an empty string on success, otherwise the first validation message or the exception
    ''' text; a Parameter list shorter than ten entries therefore returns exception text.
    ''' </summary>
    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            Dim err As String
            err = Me.CheckParameter
            If err <> "" Then
                Return err
            End If

            ' Inputs are read from the old GWNeuData before it is replaced, so precipitation and
            ' potential evaporation carry over, but earlier result depths do not.
            Dim GWN As New GWNeu
            GWN.Niederschlag_mm = Me.Zufluss_mm
            GWN.Verdunstung_ETp = Me.Verdunstung_mm_pot
            ' Entries 7 to 9 hold the soil, relief and GWF codes, and entries 5 and 6 hold fL and
            ' fW.
            GWN.codeBoden = Me.Parameter(7).Wert
            GWN.codeRelief = Me.Parameter(8).Wert
            GWN.codeGWF = Me.Parameter(9).Wert
            Me.GWNeuData = GWN

            Dim fL As Double = Me.Parameter(5).Wert
            Dim fw As Double = Me.Parameter(6).Wert

            ' One row per share (entries 0 to 4). Column 0 is the share as a fraction, and columns
            ' 1 to 3 are overwritten below with runoff, recharge and evaporation weighted by that
            ' share.
            Dim FV_Array(,) As Double = {{Me.Parameter(0).Wert / 100, 1, 0, 0},
                                        {Me.Parameter(1).Wert / 100, 1, 0, 0},
                                        {Me.Parameter(2).Wert / 100, 1, 0, 0},
                                        {Me.Parameter(3).Wert / 100, 1, 0, 0},
                                        {Me.Parameter(4).Wert / 100, 1, 0, 0}}

            Dim FSum(2) As Double

            With Me.GWNeuData
                For i As Integer = 0 To FV_Array.GetUpperBound(0)
                    ' Each share uses its own parameter name as the first argument; a 0 % share is
                    ' still computed but adds nothing.
                    Dim res() As Double =
                        GWNeu.GWNeu_Berechnen(Me.Parameter(i).Name, .codeRelief, .codeGWF, .codeBoden,
                                           .Verdunstung_ETp, .Niederschlag_mm, fL, fw)
                    For j = 1 To FV_Array.GetUpperBound(1)
                        ' Example: shares 60 % and 40 % with runoff fractions 0.2 and 0.5 give
                        ' FSum(0) = 0.6 × 0.2 + 0.4 × 0.5 = 0.32.
                        FV_Array(i, j) = res(j - 1) * FV_Array(i, 0)
                        FSum(j - 1) += FV_Array(i, j)
                    Next
                Next

                ' With FSum(0) = 0.32 and 800 mm precipitation, Direktabfluss_mm becomes 256 mm.
                .Direktabfluss_mm = FSum(0) * Me.Niederschlag_mm
                .Grundwasserneubildung_mm = FSum(1) * Me.Niederschlag_mm
                .Verdunstung_ETa_mm = FSum(2) * Me.Niederschlag_mm

                Me.aAbfluss = FSum(0)
                Me.aGWN = FSum(1)
                Me.aVerdunstung = FSum(2)

            End With

            ' 800 mm on 500 m² gives 400 m³; the following volume setters route to depth setters
            ' that ignore the value.
            Me.Zufluss_m3 = Me.Niederschlag_mm / 1000 * Me.Groesse_m2
            Me.Abfluss_m3 = Me.Groesse_m2 * Me.Abfluss_mm / 1000
            Me.GWN_m3 = Me.Groesse_m2 * Me.GWN_mm / 1000
            Me.Verdunstung_m3 = Me.Groesse_m2 * Me.Verdunstung_mm / 1000

            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Returns the first failing rule as a message, or an empty string; every entry must be non-NaN
    ''' before the range checks run.
    ''' </summary>
    Public Function CheckParameter() As String
        Try
            For Each p As clsParameter In Me.Parameter
                If Double.IsNaN(p.Wert) Then
                    Return "Der Parameter '" & p.Name & "' ist nicht gesetzt."
                End If
            Next

            Dim s As Double
            ' Compared with a small tolerance for floating-point rounding.
            s = Me.Parameter(0).Wert + Me.Parameter(1).Wert + Me.Parameter(2).Wert + Me.Parameter(3).Wert + Me.Parameter(4).Wert
            ' Shares are percentages, so 60 + 40 + 0 + 0 + 0 passes while 60 + 39.9 fails.
            If Math.Abs(s - 100) > 0.000000001 Then
                Return "Die Summe der Flächenanteile muss 100% ergeben. Aktuell: " & s & "%"
            End If

            'fL
            If Me.Parameter(5).Wert < 0.7 Or Me.Parameter(5).Wert > 1.3 Then
                Return "Der Faktor fL (Lagefaktor) muss zwischen 0,7 und 1,3 liegen. Aktuell: " & Me.Parameter(5).Wert
            End If

            'fW
            If Me.Parameter(6).Wert < 1 Or Me.Parameter(6).Wert > 1.3 Then
                Return "Der Faktor fW (Bewässerungsfaktor) muss zwischen 1,0 und 1,3 liegen. Aktuell: " & Me.Parameter(6).Wert
            End If

            'Prüfung ob Fw = 1 bei Pseudogley
            If Me.Parameter(6).Wert > 1 And Me.Parameter(7).Wert = 5 Then
                Return "Der Faktor fW (Bewässerungsfaktor) muss bei Bodengruppe 5 (Pseudogley) gleich 1,0 sein. Aktuell: " & Me.Parameter(6).Wert
            End If

            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Sets fW (entry 6) from the soil group (entry 7): 1 gives 1.3, 5 gives 1.0, and anything else
    ''' gives 1.1, all accepted by CheckParameter. CInt rounds, so 4.6 counts as 5. Any exception,
    ''' such as a short list or NaN, leaves fW unchanged without a message.
    ''' </summary>
    Public Sub SetFW_AbhaengigVonBodengruppe()
        Try
            Select Case CInt(Me.Parameter(7).Wert)
                Case 1
                    '1 Tiefgruendig
                    Me.Parameter(6).Wert = 1.3
                Case 5 'Pseudogley
                    Me.Parameter(6).Wert = 1
                Case Else 'Normal
                    Me.Parameter(6).Wert = 1.1
            End Select

        Catch ex As Exception

        End Try
    End Sub

#End Region


End Class

End Namespace
