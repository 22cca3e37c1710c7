Namespace My.Resources
    ''' <summary>The project's resources by name (My.Resources), read from Resources.resx.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("CartaPorteCore.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Property Culture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property CP_WelvoNia As String
            Get
                Return ResourceManager.GetString("CP_WelvoNia", Culture)
            End Get
        End Property
        Friend ReadOnly Property CP_WelvoNiaVerificar33 As String
            Get
                Return ResourceManager.GetString("CP_WelvoNiaVerificar33", Culture)
            End Get
        End Property
        Friend ReadOnly Property dbo_GetFolAct As String
            Get
                Return ResourceManager.GetString("dbo_GetFolAct", Culture)
            End Get
        End Property
        Friend ReadOnly Property ico_Arrendatario As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Arrendatario", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Asistente As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Asistente", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_ATF As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_ATF", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_CapturaPrefactura As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_CapturaPrefactura", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Certificados As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Certificados", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Cliente As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Cliente", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_ControlCapturas As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_ControlCapturas", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_ControlCatalogos As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_ControlCatalogos", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_ControlFolios As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_ControlFolios", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_DatosEmpresa As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_DatosEmpresa", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Emitidos As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Emitidos", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_GeneralConfig As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_GeneralConfig", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Mercancias As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Mercancias", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Notificado As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Notificado", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Operador As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Operador", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_PendientesPorEmitir As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_PendientesPorEmitir", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Producto As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Producto", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Propietario As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Propietario", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_SeriesFolios As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_SeriesFolios", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Sucursal As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Sucursal", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property ico_Ubicaciones As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico_Ubicaciones", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property Rpt_ComplementoCartaPortev1_2 As Byte()
            Get
                Return CType(ResourceManager.GetObject("Rpt_ComplementoCartaPortev1_2", Culture), Byte())
            End Get
        End Property
        Friend ReadOnly Property RPTCartaPorte30_v2 As Byte()
            Get
                Return CType(ResourceManager.GetObject("RPTCartaPorte30_v2", Culture), Byte())
            End Get
        End Property
        Friend ReadOnly Property usp_CopyOperation As String
            Get
                Return ResourceManager.GetString("usp_CopyOperation", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_AUTOTRANSPORTE As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_AUTOTRANSPORTE", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_AUTOTRANSPORTEDET As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_AUTOTRANSPORTEDET", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_CartaPorte As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_CartaPorte", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_Comprobante As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_Comprobante", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_Conceptos As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_Conceptos", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_GetDomicilio As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_GetDomicilio", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_MERCANCIAS As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_MERCANCIAS", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_QrCode As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_QrCode", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_TIPOSFIGURA As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_TIPOSFIGURA", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_UBICACION As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_UBICACION", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_FK_UBICACIONES As String
            Get
                Return ResourceManager.GetString("USP_CP_FK_UBICACIONES", Culture)
            End Get
        End Property
        Friend ReadOnly Property USP_CP_GETCOMPROBANTE As String
            Get
                Return ResourceManager.GetString("USP_CP_GETCOMPROBANTE", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_DatosGeneralesCartaPorte As String
            Get
                Return ResourceManager.GetString("usp_DatosGeneralesCartaPorte", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_DeleteComplementoCartaPorte As String
            Get
                Return ResourceManager.GetString("usp_DeleteComplementoCartaPorte", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_GetCartaPorte As String
            Get
                Return ResourceManager.GetString("usp_GetCartaPorte", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_RPT_CP_Retenciones As String
            Get
                Return ResourceManager.GetString("usp_RPT_CP_Retenciones", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_SetCartaPorteOperacionId As String
            Get
                Return ResourceManager.GetString("usp_SetCartaPorteOperacionId", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_GetOperacionCartaPorte As String
            Get
                Return ResourceManager.GetString("usp_GetOperacionCartaPorte", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_SetOperacionCartaPorteId As String
            Get
                Return ResourceManager.GetString("usp_SetOperacionCartaPorteId", Culture)
            End Get
        End Property
        Friend ReadOnly Property usp_CartaPorteMercanciasAConceptos As String
            Get
                Return ResourceManager.GetString("usp_CartaPorteMercanciasAConceptos", Culture)
            End Get
        End Property
    End Module
End Namespace
