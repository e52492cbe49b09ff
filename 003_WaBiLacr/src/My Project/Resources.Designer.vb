Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The project's own resources (My Project\Resources.resx): the GWNeu lookup tables.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("WaBiLa_cr.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>Direct runoff in % of (P - ETa), by relief, soil, groundwater depth and land use.</summary>
        Friend ReadOnly Property Direktabfluss() As String
            Get
                Return ResourceManager.GetString("Direktabfluss")
            End Get
        End Property

        ''' <summary>Actual evaporation in mm/a, by climate, soil, groundwater depth and land use.</summary>
        Friend ReadOnly Property Verdunstung() As String
            Get
                Return ResourceManager.GetString("Verdunstung")
            End Get
        End Property
    End Module
End Namespace
