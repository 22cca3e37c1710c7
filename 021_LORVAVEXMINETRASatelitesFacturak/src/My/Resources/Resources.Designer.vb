' The screens' resources (images are blank placeholders; ContenedorAzure and Alfa are encrypted values, not supplied).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        Private Function Img(name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name, Culture), Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property AddIcon() As Global.System.Drawing.Bitmap
            Get
                Return Img("AddIcon")
            End Get
        End Property

        Friend ReadOnly Property AddIcon24x24() As Global.System.Drawing.Bitmap
            Get
                Return Img("AddIcon24x24")
            End Get
        End Property

        Friend ReadOnly Property attachment_16x16() As Global.System.Drawing.Bitmap
            Get
                Return Img("attachment_16x16")
            End Get
        End Property

        Friend ReadOnly Property attachment_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Img("attachment_32x32")
            End Get
        End Property

        Friend ReadOnly Property Check() As Global.System.Drawing.Bitmap
            Get
                Return Img("Check")
            End Get
        End Property

        Friend ReadOnly Property CollapeRigthIcon24x24() As Global.System.Drawing.Bitmap
            Get
                Return Img("CollapeRigthIcon24x24")
            End Get
        End Property

        Friend ReadOnly Property cuentas_por_cobrar() As Global.System.Drawing.Bitmap
            Get
                Return Img("cuentas_por_cobrar")
            End Get
        End Property

        Friend ReadOnly Property Deleted() As Global.System.Drawing.Bitmap
            Get
                Return Img("Deleted")
            End Get
        End Property

        Friend ReadOnly Property DelIcon() As Global.System.Drawing.Bitmap
            Get
                Return Img("DelIcon")
            End Get
        End Property

        Friend ReadOnly Property DelIcon24x24() As Global.System.Drawing.Bitmap
            Get
                Return Img("DelIcon24x24")
            End Get
        End Property

        Friend ReadOnly Property Disable() As Global.System.Drawing.Bitmap
            Get
                Return Img("Disable")
            End Get
        End Property

        Friend ReadOnly Property Document_2_Edit_2() As Global.System.Drawing.Bitmap
            Get
                Return Img("Document_2_Edit_2")
            End Get
        End Property

        Friend ReadOnly Property draw_24() As Global.System.Drawing.Bitmap
            Get
                Return Img("draw_24")
            End Get
        End Property

        Friend ReadOnly Property Error1() As Global.System.Drawing.Bitmap
            Get
                Return Img("Error1")
            End Get
        End Property

        Friend ReadOnly Property LogoMinetra() As Global.System.Drawing.Bitmap
            Get
                Return Img("LogoMinetra")
            End Get
        End Property

        Friend ReadOnly Property notes_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Img("notes_32x32")
            End Get
        End Property

        Friend ReadOnly Property Restricted() As Global.System.Drawing.Bitmap
            Get
                Return Img("Restricted")
            End Get
        End Property

        Friend ReadOnly Property Ribbon_Save_32x32() As Global.System.Drawing.Bitmap
            Get
                Return Img("Ribbon_Save_32x32")
            End Get
        End Property

        Friend ReadOnly Property VerIcon24x24() As Global.System.Drawing.Bitmap
            Get
                Return Img("VerIcon24x24")
            End Get
        End Property

        Friend ReadOnly Property Warning() As Global.System.Drawing.Bitmap
            Get
                Return Img("Warning")
            End Get
        End Property

        Friend ReadOnly Property Alfa() As String
            Get
                Return ResourceManager.GetString("Alfa", Culture)
            End Get
        End Property

        Friend ReadOnly Property AssemblyName() As String
            Get
                Return ResourceManager.GetString("AssemblyName", Culture)
            End Get
        End Property

        Friend ReadOnly Property cfdv2() As String
            Get
                Return ResourceManager.GetString("cfdv2", Culture)
            End Get
        End Property

        Friend ReadOnly Property ContenedorAzure() As String
            Get
                Return ResourceManager.GetString("ContenedorAzure", Culture)
            End Get
        End Property

        Friend ReadOnly Property facturaPDF() As String
            Get
                Return ResourceManager.GetString("facturaPDF", Culture)
            End Get
        End Property

        Friend ReadOnly Property ModuleName() As String
            Get
                Return ResourceManager.GetString("ModuleName", Culture)
            End Get
        End Property
    End Module
End Namespace
