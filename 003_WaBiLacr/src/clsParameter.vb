' Holds one named numeric parameter for a PropertyGrid, with optional limits and a recommended
' value. Meldung is filled by the Wert setter when a value falls outside Min or Max.
Imports System.ComponentModel

Public Class clsParameter
    ''' <summary>
    ''' Jeder Paramter kann einzeln mit Namen aufgerufen werden. z.B. cph.GetParameter("Parametername")
    ''' </summary>
    <Browsable(False)>
    Public Property Name As String = ""
    ''' <summary>
    ''' Der Name des Parameters, der im PropertyGrid angezeigt wird.
    ''' </summary>
    <DisplayName("Name")>
    Public Property Caption As String = ""
    ''' <summary>
    ''' NaN marks an unset value. Every comparison with NaN is false, so NaN passes the range check
    ''' and is stored unchanged.
    ''' </summary>
    Private _Wert As Double = Double.NaN
    Public Property Wert As Double
        Get
            Return _Wert
        End Get
        Set(value As Double)
            ' An out-of-range value is not clamped to the limit but replaced by an infinity. With
            ' Min 0 and Max 10, setting 12 stores +Infinity and a message, while setting 5 stores
            ' 5 and clears the message.
            If value < Min Then
                Meldung = "Der Parameterwert wurde geändert! Der eingegebene Wert war kleiner als der Minimalwert!"
                _Wert = Double.NegativeInfinity
            ElseIf value > Max Then
                Meldung = "Der Parameterwert wurde geändert! Der eingegebene Wert war größer als der Maximalwert!"
                _Wert = Double.PositiveInfinity
            Else
                _Wert = value
                Meldung = ""
            End If
        End Set
    End Property
    Public Property Min As Double = Double.NegativeInfinity
    Public Property Max As Double = Double.PositiveInfinity
    <DisplayName("empf. Wert")>
    Public Property Empfohlenerwert As Double = Double.NaN
    <Browsable(True)>
    Public Property Meldung As String
    Sub New()

    End Sub
    Sub New(parName As String, parWert As Double, parMin As Double, parMax As Double)
        Caption = parName
        Name = Caption
        ' Wert is assigned while Min and Max still hold their infinite defaults, so parWert is
        ' stored as given even outside parMin..parMax. The limits apply only to later assignments.
        Wert = parWert
        Min = parMin
        Max = parMax

    End Sub
    ''' <summary>
    ''' Works like the four-argument constructor and also sets the recommended value.
    ''' </summary>
    Sub New(ByVal parName As String, ByVal parWert As Double, ByVal parMin As Double, ByVal parMax As Double, ByVal defVal As Double)
        Caption = parName
        Name = Caption
        Wert = parWert
        Min = parMin
        Max = parMax
        Empfohlenerwert = defVal
    End Sub

End Class
