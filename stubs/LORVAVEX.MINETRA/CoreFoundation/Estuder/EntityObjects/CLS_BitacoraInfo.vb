' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo: one entry of
' the framework's log (who, when, what kind, message).
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
    Public Class CLS_BitacoraInfo
        Public Enum eType
            Info
            Informativo
            [Error]
            eError
            Errorr
            ERROR_GENERAL
            ErrorImportacion
            CFD
            CFD_CBB
            CFD_ERROR
            CFDIConfiguration
            CONTABILIZACION
            Poliza
            Generacion
            Actualizar
            Modificar
            ModificarDatosDeUnaImportacion
            AutomaticSend
            CambioEstatusProduccion
            Catalogos
            Estado
            Facturak_Warning_Operacion
            PRINT_GRID
            Zilla
            eCommand
            Otros
            OTHERS
        End Enum
        Public Property Id As Integer
        Public Property UserId As Integer
        Public Property Type As eType
        Public Property Message As String = ""
        Public Property LogDate As String = ""
    End Class
End Namespace
