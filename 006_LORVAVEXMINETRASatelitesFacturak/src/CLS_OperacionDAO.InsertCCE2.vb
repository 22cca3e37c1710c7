' Saves the first entry of an operation's CCE list into three eBOOK books: one header record for
' the operation, one record per good linked to that header, and description records linked to each
' good. At each level the code first looks for a stored record; if one exists it is updated in
' place, otherwise a new one is inserted. The id found or returned at each level becomes the
' parent key written into the next level. So the header must be saved before its goods, and each
' good before its descriptions. Errors are passed on to the caller, and a completed run returns
' True.
Imports System.Data.OracleClient
Imports CFDs
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Facturation
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Facturation


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Metodos"

    ''' <summary>
    ''' Metodo que sirve para guardar los complementos de comercio exerior 2.0
    ''' </summary>
    Public Overridable Function InsertCCE2(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            ' Inserta el encabezado
            Dim oComercioExterior As New DataLayer.Complementos.CLS_ComercioExteriorDAO


            ' ComplementoId stays 0 when no header is stored for the operation. That 0 selects the
            ' insert branch below and also makes the description check insert every description.
            Dim ComplementoId As Long = 0
            ' The lookup matches on both BookId and operation Id. Only the first match is used;
            ' any further headers for the same operation are neither read nor changed.
            Dim ComplementosOriginales = oComercioExterior.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)
            If ComplementosOriginales.Count > 0 Then
                ComplementoId = ComplementosOriginales(0).Id
            End If

            ' Every header value comes from CCE(0), so the list needs at least one entry. Emisor,
            ' Propietario, Receptor, Destinatario and the three Domicilio objects must be
            ' non-null, or an exception is raised here before anything is written.
            Dim _CamposElemento As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With OperacionInfo
                ' These two columns are what GetComplementoByOperationId matches on a later call,
                ' so they are what lets a repeated save find and update this header.
                _CamposElemento.Add(New CLS_FieldValues("OperacionId", .Id))
                _CamposElemento.Add(New CLS_FieldValues("OperacionBookId", .BookId))
                _CamposElemento.Add(New CLS_FieldValues("Version", .CCE(0).Version))
                _CamposElemento.Add(New CLS_FieldValues("MotivoTraslado", .CCE(0).MotivoTraslado))
                _CamposElemento.Add(New CLS_FieldValues("TipoOperacion", .CCE(0).TipoOperacion))
                _CamposElemento.Add(New CLS_FieldValues("ClaveDePedimento", .CCE(0).ClaveDePedimento))
                _CamposElemento.Add(New CLS_FieldValues("CertificadoOrigen", .CCE(0).CertificadoOrigen))
                _CamposElemento.Add(New CLS_FieldValues("NumCertificadoOrigen", .CCE(0).NumCertificadoOrigen))
                _CamposElemento.Add(New CLS_FieldValues("NumeroExportadorConfiable", .CCE(0).NumeroExportadorConfiable))
                _CamposElemento.Add(New CLS_FieldValues("Incoterm", .CCE(0).Incoterm))
                _CamposElemento.Add(New CLS_FieldValues("Subdivision", .CCE(0).Subdivision))
                _CamposElemento.Add(New CLS_FieldValues("Observaciones", .CCE(0).Observaciones))
                _CamposElemento.Add(New CLS_FieldValues("TipoCambioUSD", .CCE(0).TipoCambioUSD))
                _CamposElemento.Add(New CLS_FieldValues("TotalUSD", .CCE(0).TotalUSD))
                _CamposElemento.Add(New CLS_FieldValues("EmisorCurp", .CCE(0).Emisor.Curp))
                _CamposElemento.Add(New CLS_FieldValues("CalleEmisor", .CCE(0).Emisor.Domicilio.Calle))
                _CamposElemento.Add(New CLS_FieldValues("NumeroExteriorEmisor", .CCE(0).Emisor.Domicilio.NumeroExterior))
                _CamposElemento.Add(New CLS_FieldValues("NumeroInteriorEmisor", .CCE(0).Emisor.Domicilio.NumeroInterior))
                _CamposElemento.Add(New CLS_FieldValues("ColoniaEmisor", .CCE(0).Emisor.Domicilio.Colonia))
                _CamposElemento.Add(New CLS_FieldValues("LocalidadEmisor", .CCE(0).Emisor.Domicilio.Localidad))
                _CamposElemento.Add(New CLS_FieldValues("ReferenciaEmisor", .CCE(0).Emisor.Domicilio.Referencia))
                _CamposElemento.Add(New CLS_FieldValues("MunicipioEmisor", .CCE(0).Emisor.Domicilio.Municipio))
                _CamposElemento.Add(New CLS_FieldValues("EstadoEmisor", .CCE(0).Emisor.Domicilio.Estado))
                _CamposElemento.Add(New CLS_FieldValues("PaisEmisor", .CCE(0).Emisor.Domicilio.Pais))
                _CamposElemento.Add(New CLS_FieldValues("CodigoPostalEmisor", .CCE(0).Emisor.Domicilio.CodigoPostal))
                _CamposElemento.Add(New CLS_FieldValues("PropietarioNumRegIdTrib", .CCE(0).Propietario.NumRegIdTrib))
                _CamposElemento.Add(New CLS_FieldValues("ResidenciaFiscal", .CCE(0).Propietario.ResidenciaFiscal))
                _CamposElemento.Add(New CLS_FieldValues("ReceptorCurp", .CCE(0).Receptor.Curp))
                _CamposElemento.Add(New CLS_FieldValues("ReceptorNumRegIdTrib", .CCE(0).Receptor.NumRegIdTrib))
                _CamposElemento.Add(New CLS_FieldValues("CalleReceptor", .CCE(0).Receptor.Domicilio.Calle))
                _CamposElemento.Add(New CLS_FieldValues("NumeroExteriorReceptor", .CCE(0).Receptor.Domicilio.NumeroExterior))
                _CamposElemento.Add(New CLS_FieldValues("NumeroInteriorReceptor", .CCE(0).Receptor.Domicilio.NumeroInterior))
                _CamposElemento.Add(New CLS_FieldValues("ColoniaReceptor", .CCE(0).Receptor.Domicilio.Colonia))
                _CamposElemento.Add(New CLS_FieldValues("LocalidadReceptor", .CCE(0).Receptor.Domicilio.Localidad))
                _CamposElemento.Add(New CLS_FieldValues("ReferenciaReceptor", .CCE(0).Receptor.Domicilio.Referencia))
                _CamposElemento.Add(New CLS_FieldValues("MunicipioReceptor", .CCE(0).Receptor.Domicilio.Municipio))
                _CamposElemento.Add(New CLS_FieldValues("EstadoReceptor", .CCE(0).Receptor.Domicilio.Estado))
                _CamposElemento.Add(New CLS_FieldValues("PaisReceptor", .CCE(0).Receptor.Domicilio.Pais))
                _CamposElemento.Add(New CLS_FieldValues("CodigoPostalReceptor", .CCE(0).Receptor.Domicilio.CodigoPostal))
                ' The Destinatario address is stored under unsuffixed column names such as Calle
                ' and Pais, while the Emisor and Receptor addresses carry a suffix. Keep the names
                ' as they are when adding or renaming fields.
                _CamposElemento.Add(New CLS_FieldValues("DestinatarioNumRegIdTrib", .CCE(0).Destinatario.NumRegIdTrib))
                _CamposElemento.Add(New CLS_FieldValues("Rfc", .CCE(0).Destinatario.Rfc))
                _CamposElemento.Add(New CLS_FieldValues("DestinatarioCurp", .CCE(0).Destinatario.Curp))
                _CamposElemento.Add(New CLS_FieldValues("Nombre", .CCE(0).Destinatario.Nombre))
                _CamposElemento.Add(New CLS_FieldValues("Calle", .CCE(0).Destinatario.Domicilio.Calle))
                _CamposElemento.Add(New CLS_FieldValues("NumeroExterior", .CCE(0).Destinatario.Domicilio.NumeroExterior))
                _CamposElemento.Add(New CLS_FieldValues("NumeroInterior", .CCE(0).Destinatario.Domicilio.NumeroInterior))
                _CamposElemento.Add(New CLS_FieldValues("Colonia", .CCE(0).Destinatario.Domicilio.Colonia))
                _CamposElemento.Add(New CLS_FieldValues("Localidad", .CCE(0).Destinatario.Domicilio.Localidad))
                _CamposElemento.Add(New CLS_FieldValues("Referencia", .CCE(0).Destinatario.Domicilio.Referencia))
                _CamposElemento.Add(New CLS_FieldValues("Municipio", .CCE(0).Destinatario.Domicilio.Municipio))
                _CamposElemento.Add(New CLS_FieldValues("Estado", .CCE(0).Destinatario.Domicilio.Estado))
                _CamposElemento.Add(New CLS_FieldValues("Pais", .CCE(0).Destinatario.Domicilio.Pais))
                _CamposElemento.Add(New CLS_FieldValues("CodigoPostal", .CCE(0).Destinatario.Domicilio.CodigoPostal))

            End With
            ' CCEId is the header record id that each good stores in its OperacionId column. On
            ' update it is the existing id; on insert it is the id returned by InsertinBook.
            Dim CCEId As Integer = 0
            If ComplementoId > 0 Then
                CCEId = ComplementoId
                ' The existing header is rewritten by its id with every value collected above. An
                ' empty or null value in the input therefore replaces whatever was stored before.
                CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, _CamposElemento, Nothing, ComplementoId)
            Else
                ' Inserta o actualiza sus elementos
                CCEId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, _CamposElemento)
            End If

            ' Inserta sus mercancias
            For Each oMercancia In OperacionInfo.CCE(0).Mercancias

                ' A new list is built for each good, so no header fields or fields from a previous
                ' good end up in this record.
                _CamposElemento = New List(Of CLS_FieldValues)
                With oMercancia
                    ' In the goods book, OperacionId holds the header id (CCEId), not the
                    ' operation's own Id.
                    _CamposElemento.Add(New CLS_FieldValues("OperacionId", CCEId))
                    _CamposElemento.Add(New CLS_FieldValues("NoIdentificacion", .NoIdentificacion))
                    _CamposElemento.Add(New CLS_FieldValues("FraccionArancelaria", .FraccionArancelaria))
                    _CamposElemento.Add(New CLS_FieldValues("CantidadAduana", .CantidadAduana))
                    _CamposElemento.Add(New CLS_FieldValues("UnidadAduana", .UnidadAduana))
                    _CamposElemento.Add(New CLS_FieldValues("ValorUnitarioAduana", .ValorUnitarioAduana))
                    _CamposElemento.Add(New CLS_FieldValues("ValorDolares", .ValorDolares))

                End With

                Dim CCEMercancia As New DataLayer.Complementos.CLS_ComercioExteriorDAO
                Dim MercanciaId As Integer = 0
                ' Goods are matched by NoIdentificacion within this header. For example, if header
                ' 15 already holds a good "A1", sending "A1" again updates that record, while
                ' sending "B2" inserts a new one. Stored goods that are missing from the new list
                ' are left as they are.
                Dim MercanciaOriginal = CCEMercancia.GetComplementoByOperationId2(oMercancia.NoIdentificacion, CCEId)
                If MercanciaOriginal.Count > 0 Then
                    MercanciaId = MercanciaOriginal(0).Id
                    CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BusinessLayer.Complementos.CLS_MercanciaBAL.BookName, _CamposElemento, Nothing, MercanciaOriginal(0).Id)
                Else
                    ' MercanciaId becomes the parent key written into each of this good's
                    ' descriptions.
                    MercanciaId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BusinessLayer.Complementos.CLS_MercanciaBAL.BookName, _CamposElemento)
                End If


                ' Inserta las descripciom especifica
                For Each oDescripcion In oMercancia.DescripcionesEspecificas
                    ' A description whose Marca is null or blank is skipped completely: it is
                    ' neither compared nor written.
                    If oDescripcion.Marca IsNot Nothing AndAlso oDescripcion.Marca.Trim <> "" Then
                        _CamposElemento = New List(Of CLS_FieldValues)
                        With oDescripcion
                            ' Null Modelo, SubModelo and NumeroSerie are replaced with empty
                            ' strings on the description object itself before they are stored. The
                            ' caller's data therefore changes as a side effect of saving.
                            If .Modelo Is Nothing Then
                                .Modelo = ""
                            End If
                            If .SubModelo Is Nothing Then
                                .SubModelo = ""
                            End If
                            If .NumeroSerie Is Nothing Then
                                .NumeroSerie = ""
                            End If
                            ' In the descriptions book, OperacionId holds the good's id
                            ' (MercanciaId), continuing the parent-key chain.
                            _CamposElemento.Add(New CLS_FieldValues("OperacionId", MercanciaId))
                            _CamposElemento.Add(New CLS_FieldValues("Marca", .Marca))
                            _CamposElemento.Add(New CLS_FieldValues("Modelo", .Modelo))
                            _CamposElemento.Add(New CLS_FieldValues("SubModelo", .SubModelo))
                            _CamposElemento.Add(New CLS_FieldValues("NumeroSerie", .NumeroSerie))

                        End With
                        ' Descriptions are written when the header or the good was inserted in this call.
                        ' For a good that already existed, only a description not yet stored under it is
                        ' added; stored ones are not updated. Calling this again for the
                        ' same operation therefore does not duplicate descriptions.
                        If ComplementoId <= 0 OrElse MercanciaOriginal.Count = 0 OrElse Not MercanciaOriginal(0).DescripcionesEspecificas.Exists(Function(d) d.Marca = oDescripcion.Marca AndAlso d.Modelo = oDescripcion.Modelo AndAlso d.SubModelo = oDescripcion.SubModelo AndAlso d.NumeroSerie = oDescripcion.NumeroSerie) Then
                            ' The returned id is not kept, because no record is linked beneath a
                            ' description.
                            CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL.BookName, _CamposElemento)
                        End If
                    End If
                Next


            Next

            ' This is reached only after every header, good and description write has finished
            ' without an exception.
            Return True
        Catch ex As Exception
            ' The exception is rethrown, so a failure reaches the caller as an error and never as
            ' a False result.
            Throw ex
        End Try
    End Function




#End Region

End Class
