' Wraps a single GWNeu calculation as a system element: the depth and volume properties read or
' write through GWNeuData, and the cubic-metre values are derived from Groesse_m2.
' CalculateAufteilungsfaktoren asks GWNeuData.Berechnen for the depths and turns them into
' fractions of the inflow. Callers must fill GWNeuData, directly or via Zufluss_mm and
' Verdunstung_mm_pot, before calculating; the Parameter list is not read here.
Namespace Flaechen
Public Class cls_BaseGWNeu
    Implements ISystemelement


#Region "Eigenschaften"
    ''' <summary>
    ''' Inputs for Berechnen and the result depths returned by Abfluss_mm, GWN_mm and
    ''' Verdunstung_mm.
    ''' </summary>
    Public Property GWNeuData As New GWNeu

    Public Property Parameter As System.ComponentModel.BindingList(Of clsParameter) Implements ISystemelement.Parameter
    Public Property kfWert_mmh As Double = 36.0 Implements ISystemelement.kfWert_mmh

    ''' <summary>
    ''' 30 mm on 400 m² gives 12 m³; setting this assigns Abfluss_mm, whose setter ignores the
    ''' value.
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
    ''' The setter discards its value, and the depth comes from GWNeuData after Berechnen.
    ''' </summary>
    Public Property Abfluss_mm As Double Implements ISystemelement.Abfluss_mm
        Set(value As Double)
        End Set
        Get
            Abfluss_mm = GWNeuData.Direktabfluss_mm
        End Get
    End Property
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
    ''' Derived both ways: setting 6 m³ on 300 m² stores 20 mm of precipitation in GWNeuData, and a
    ''' Groesse_m2 of 0 yields Infinity or NaN rather than an exception.
    ''' </summary>
    Public Property Zufluss_m3 As Double Implements ISystemelement.Zufluss_m3
        Set(value As Double)
            Me.Zufluss_mm = value * 1000 / Me.Groesse_m2
        End Set
        Get
            Zufluss_m3 = Me.Zufluss_mm / 1000 * Me.Groesse_m2
        End Get
    End Property
    Public Property Zufluss_mm As Double Implements ISystemelement.Zufluss_mm
        Set(value As Double)
            Me.GWNeuData.Niederschlag_mm = value
        End Set
        Get
            Zufluss_mm = Me.GWNeuData.Niederschlag_mm
        End Get
    End Property
    ''' <summary>
    ''' Same value as Zufluss_mm, both held in GWNeuData.Niederschlag_mm.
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

    ''' <summary>
    ''' False even when the size is 0.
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
    Public Property ID_unbebauterZustand As Integer Implements ISystemelement.ID_unbebauterZustand

#End Region

#Region "Konstruktoren"
    ''' <summary>
    ''' Parameter and the string properties stay Nothing until the caller assigns them.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region "Berechnungen"
    ''' <summary>
    ''' Returns an empty string on success, the Berechnen message (also stored in Fehlermeldung) on
    ''' failure, or the exception text; a successful run does not clear Fehlermeldung.
    ''' </summary>
    Public Function CalculateAufteilungsfaktoren() As String Implements ISystemelement.CalculateAufteilungsfaktoren
        Try
            Dim err As String = Me.GWNeuData.Berechnen
            If err <> "" Then
                Me.Fehlermeldung = err
                Return Me.Fehlermeldung
            End If

            ' Each fraction is depth over inflow, so 120 mm of runoff out of 600 mm gives aAbfluss
            ' = 0.2. A Zufluss_mm of 0 yields NaN or Infinity, not an exception.
            Me.aAbfluss = Me.GWNeuData.Direktabfluss_mm / Me.Zufluss_mm
            Me.aGWN = Me.GWNeuData.Grundwasserneubildung_mm / Me.Zufluss_mm
            Me.aVerdunstung = Me.GWNeuData.Verdunstung_ETa_mm / Me.Zufluss_mm
            Return err

        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function
#End Region

End Class
End Namespace
