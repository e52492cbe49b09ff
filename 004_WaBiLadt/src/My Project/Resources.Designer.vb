Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's own resources (My Project\Resources.resx): icons, images and the rulebook
    ''' PDFs, all blank placeholders (README.md).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("WaBiLa_dt.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("add", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brick_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brick_add", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brick_delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brick_delete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brick_edit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brick_edit", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property brick_go() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("brick_go", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Logo_DWA_4c() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Logo_DWA_4c", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Logo_DWA_4c1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Logo_DWA_4c1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bravelio_Logo_CMYK_30mm() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bravelio_Logo_CMYK_30mm", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Wasserbilanz_Expert_Cover() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Wasserbilanz_Expert_Cover", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_NewFile_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_NewFile_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_Open_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_Open_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_Save_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_Save_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_SaveAs_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_SaveAs_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_Close_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_Close_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_Report_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_Report_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VSO_Bug_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VSO_Bug_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MethodModify_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MethodModify_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MethodAdded_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MethodAdded_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ImportFile_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ImportFile_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Settings_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpApplication_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpApplication_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CopyHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property world() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("world", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Wasserbilanz_Expert_ICONKreis_jpg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Wasserbilanz_Expert_ICONKreis_jpg", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Wasserbilanz_Expert_ICONKreis() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Wasserbilanz_Expert_ICONKreis", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DWA_A_102_2_WD_Wabila() As Byte()
            Get
                Return CType(ResourceManager.GetObject("DWA_A_102_2_WD_Wabila", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property DWA_M_102_4_WD_Wabila() As Byte()
            Get
                Return CType(ResourceManager.GetObject("DWA_M_102_4_WD_Wabila", resourceCulture), Byte())
            End Get
        End Property
    End Module
End Namespace
