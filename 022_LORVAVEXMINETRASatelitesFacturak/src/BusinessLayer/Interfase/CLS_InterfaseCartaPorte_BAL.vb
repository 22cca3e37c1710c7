Namespace BusinessLayer.Interfase
''' <summary>
''' Saving and emailing are no-ops here; subclasses override them to add behavior.
''' </summary>
Public Class CLS_InterfaseCartaPorte_BAL
    ''' <summary>
    ''' Guardar el registro asociado a la carta porte
    ''' </summary>
    ''' <param name="OperacionInfo"></param>
    ''' <param name="EncabezadoId">ComprobanteImpuestosId</param>
    Public Overridable Sub SaveCartaPorte(OperacionInfo As CLS_OperacionInfo, EncabezadoId As Integer)
        ' Se requiere implementaci  especifica

    End Sub

    Public Overridable Sub SendByMail(comprobanteinfo As CLS_ComprobanteInfo, AutomaticSendToMailFactura As Boolean)
        ' Se requiere implementaci  especifica
    End Sub

    Public Overridable Function CreateCfdWithLorvavexLibrary(
        OperacionBAL As CLS_OperacionBAL, OperacionInfo As CLS_OperacionInfo,
        AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo

        ' Builds the receipt through OperacionBAL, so a Nothing OperacionBAL raises
        ' NullReferenceException; overrides replace this path.
        Return OperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo)

    End Function

End Class
End Namespace
