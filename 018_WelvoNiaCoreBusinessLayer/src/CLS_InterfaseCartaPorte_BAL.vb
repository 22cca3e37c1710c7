' Overrides three steps of the inherited interface class so that operations with carta porte data
' go through CartaPorteCore. SaveCartaPorte reads the stored EDI XML for a header, inserts it,
' then links the new record to the operation. CreateCfdWithLorvavexLibrary uses the carta porte
' builder only when a general complement exists, and otherwise calls the base class. SendByMail
' sends mail only when the automatic flag is set. Each method wraps any error with its own name
' and keeps the original as the inner exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.EntityObjects

Imports System.Xml



Public Class CLS_InterfaseCartaPorte_BAL
Inherits LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase.CLS_InterfaseCartaPorte_BAL

#Region "Methods"

    '&&& INICIO DEV-18535
    Public Overrides Sub SaveCartaPorte(operacion_info As CLS_OperacionInfo, encabezado_id As Integer)
        Try

            Dim sql_dao As New CLS_GenericSQLInterfaseDAO()

            Dim xml_cp As String = sql_dao.GetEdiCartaPorteXml(encabezado_id)
            Dim doc As New XmlDocument()
            ' Text that is not well-formed XML throws here and is rewrapped by the catch.
            doc.LoadXml(xml_cp)

            Dim cp_edi_baL As New CLS_EDICartaPorte_BAL()

            Dim cp_edi_x = cp_edi_baL.InsertCCartaPorteByEDI(doc)

            ' Linking needs a positive CartaPorteId and an operation whose Id and BookId are both
            ' positive; if not, the inserted record stays unlinked and no error is raised.
            If (cp_edi_x IsNot Nothing AndAlso cp_edi_x.CartaPorteId > 0 AndAlso operacion_info IsNot Nothing) Then
                If (operacion_info.Id > 0 AndAlso operacion_info.BookId > 0) Then
                    cp_edi_baL.SetCartaPorteOperacionId(operacion_info.BookId, operacion_info.Id, cp_edi_x.CartaPorteId)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SaveCartaPorte: {0}", ex.Message), ex)
        End Try
    End Sub
    Public Overrides Function CreateCfdWithLorvavexLibrary(OperacionBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL, OperacionInfo As CLS_OperacionInfo, AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo
        Try

            Dim cp_complemento_baL As New CLS_ComplementoCartaPorte_BAL()
            Dim complemento_carta_porte_info = cp_complemento_baL.GetComplementoCartaPorteGeneral(OperacionInfo.BookId, OperacionInfo.Id)
            ' No general complement for this BookId and Id means a plain operation, so the base
            ' class builds the voucher.
            If complemento_carta_porte_info Is Nothing Then
                Return MyBase.CreateCfdWithLorvavexLibrary(OperacionBAL, OperacionInfo, AddendaInfo)
            Else
                Dim ccp_baL As New CLS_OperacionCartaPorte_BAL()

                Return ccp_baL.CreateCfdWithLorvavexLibrary(OperacionInfo, AddendaInfo)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateCfdWithLorvavexLibrary: {0}", ex.Message), ex)
        End Try
    End Function
    Public Overrides Sub SendByMail(comprobanteinfo As CLS_ComprobanteInfo, AutomaticSendToMailFactura As Boolean)
        Try
            ' When the flag is False, nothing is sent and the base SendByMail is not called.
            If (AutomaticSendToMailFactura = True) Then
                Dim cp_bal As New CartaPorteCore.BusinessLayer.CLS_ComprobanteCartaPorte_BAL()
                cp_bal.SendByMail(comprobanteinfo, Nothing, Nothing, Nothing)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SendByMail: {0}", ex.Message), ex)
        End Try
    End Sub
    '&&& FIN DEV-18535

#End Region

End Class
