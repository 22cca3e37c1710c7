Imports System.Xml
Imports TheSite.CalculoImpuestos.CFDs

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.Criptografia

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBAL

#Region "Multi Emisor"

        ''' <summary>
        ''' Carga el archivo xml de CFD para registrarlo en la BD
        ''' Se asume que la comprobacion del certificado y sello ya paso 
        ''' </summary>
        ''' <returns>Retorna un mensaje con el resultado de la operacion</returns>
        Public Function ImportCFD_MultiRFC(XMLPath As String, Version As String, Row As DataRow) As Boolean

            Dim i_ComprobanteInfo As CLS_ComprobanteInfo
            ' XMLPath, Version and Row are passed through unchanged.
            i_ComprobanteInfo = ImportCfdEx_MultiRFC(XMLPath, Version, Row)

            ' The import counts as registered only when a comprobante info object comes back;
            ' Nothing gives False, and the object's details are discarded.
            Return CBool(IIf(i_ComprobanteInfo IsNot Nothing, True, False))

        End Function

#End Region

    End Class

End Namespace
