' Saves the foreign-trade complement of an operation across three books: a complement header, one
' goods record per Mercancia, and specific descriptions under each goods record. InsertCCE2 reads
' only the first entry of OperacionInfo.CCE and looks for an existing complement by the
' operation's book and id. It updates that complement or inserts a new one, and the resulting id
' becomes the parent key of the goods records. Goods are matched by NoIdentificacion within that
' complement and updated or inserted, and their ids in turn key the description records.
' Descriptions are never updated here: each one is inserted unless an identical one is already
' stored.
Imports LORVAVEX.MINETRA.BusinessComponents
Imports LORVAVEX.MINETRA.CoreFoundation.Base.BusinessComponents
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Operacion
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Operacion

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


#Region "Book information"

    ''' <summary>
    ''' Hands back the value of CLS_OperacionBAL.BookName, so this data object and the business
    ''' layer report the same book name.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return CLS_OperacionBAL.BookName
        End Get
    End Property

#End Region

#Region "Insercion y actualizacion"
    ''' <summary>
    ''' Returns True once every header, goods and description write has run; failures surface as
    ''' exceptions rather than as False. OperacionInfo.CCE must hold at least one entry, and its
    ''' Emisor, Propietario, Receptor and Destinatario objects, together with their Domicilio
    ''' objects, are dereferenced without null checks. A missing object therefore throws before
    ''' anything is written.
    ''' </summary>
    Public Overridable Function InsertCCE2(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean

        ' Records inserted or updated before an exception are not rolled back by this method, so a
        ' failure inside the goods loop leaves the header already saved.
        Try

            Dim CExteriorDAO As New DataLayer.Complementos.CLS_ComercioExteriorDAO

            ' Zero means no stored complement was found; this value later picks update or insert
            ' for the header and decides whether existing descriptions are checked for duplicates.
            Dim ComplementoId As Long = 0

            'busco si existe el complemento de comercio exterior
            Dim ListComplemento = CExteriorDAO.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)

            ' Only the first match is used if the lookup returns several complements for the same
            ' operation.
            If ListComplemento.Count > 0 Then
                ComplementoId = ListComplemento.Item(0).Id
            End If


            ' Every column is sent as Varchar, so numeric values are turned into text with CStr.
            ' CStr follows the current culture, so 19.5 becomes "19,5" under a comma-decimal
            ' culture.
            Dim Values As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

            ' All header values come from CCE(0); any further entries in OperacionInfo.CCE are
            ' ignored by this method.
            With OperacionInfo
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", CStr(.Id), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionBookId", CStr(.BookId), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

                ' The first entry is indexed on every line, so an empty CCE list fails here with
                ' an index exception before any write.
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", .CCE(0).Version, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoTraslado", .CCE(0).MotivoTraslado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOperacion", .CCE(0).TipoOperacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDePedimento", .CCE(0).ClaveDePedimento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                ' CertificadoOrigen and Subdivision are read through .Value and then converted to
                ' text, unlike the plain string fields around them.
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificadoOrigen", CStr(.CCE(0).CertificadoOrigen.Value), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCertificadoOrigen", .CCE(0).NumCertificadoOrigen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExportadorConfiable", .CCE(0).NumeroExportadorConfiable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Incoterm", .CCE(0).Incoterm, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subdivision", CStr(.CCE(0).Subdivision.Value), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .CCE(0).Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambioUSD", CStr(.CCE(0).TipoCambioUSD), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalUSD", CStr(.CCE(0).TotalUSD), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))


                ' Emisor address columns carry an "Emisor" suffix so they do not clash with the
                ' Destinatario address, which uses the bare column names further down.
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorCurp", .CCE(0).Emisor.Curp, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CalleEmisor", .CCE(0).Emisor.Domicilio.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExteriorEmisor", .CCE(0).Emisor.Domicilio.NumeroExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInteriorEmisor", .CCE(0).Emisor.Domicilio.NumeroInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ColoniaEmisor", .CCE(0).Emisor.Domicilio.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("LocalidadEmisor", .CCE(0).Emisor.Domicilio.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReferenciaEmisor", .CCE(0).Emisor.Domicilio.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MunicipioEmisor", .CCE(0).Emisor.Domicilio.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoEmisor", .CCE(0).Emisor.Domicilio.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PaisEmisor", .CCE(0).Emisor.Domicilio.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostalEmisor", .CCE(0).Emisor.Domicilio.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

                ' The two Propietario values are stored under PropietarioNumRegIdTrib and
                ' ResidenciaFiscal, beside the Emisor and Receptor columns.
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PropietarioNumRegIdTrib", .CCE(0).Propietario.NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .CCE(0).Propietario.ResidenciaFiscal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

                ' Receptor columns carry a "Receptor" suffix for the same reason as the Emisor
                ' ones.
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorCurp", .CCE(0).Receptor.Curp, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorNumRegIdTrib", .CCE(0).Receptor.NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CalleReceptor", .CCE(0).Receptor.Domicilio.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExteriorReceptor", .CCE(0).Receptor.Domicilio.NumeroExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInteriorReceptor", .CCE(0).Receptor.Domicilio.NumeroInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ColoniaReceptor", .CCE(0).Receptor.Domicilio.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("LocalidadReceptor", .CCE(0).Receptor.Domicilio.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReferenciaReceptor", .CCE(0).Receptor.Domicilio.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MunicipioReceptor", .CCE(0).Receptor.Domicilio.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoReceptor", .CCE(0).Receptor.Domicilio.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PaisReceptor", .CCE(0).Receptor.Domicilio.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostalReceptor", .CCE(0).Receptor.Domicilio.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))


                ' Destinatario values use the unprefixed column names Rfc, Nombre, Calle, Pais and
                ' so on.
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DestinatarioNumRegIdTrib", .CCE(0).Destinatario.NumRegIdTrib, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Rfc", .CCE(0).Destinatario.Rfc, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DestinatarioCurp", .CCE(0).Destinatario.Curp, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Nombre", .CCE(0).Destinatario.Nombre, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .CCE(0).Destinatario.Domicilio.Calle, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExterior", .CCE(0).Destinatario.Domicilio.NumeroExterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInterior", .CCE(0).Destinatario.Domicilio.NumeroInterior, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .CCE(0).Destinatario.Domicilio.Colonia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .CCE(0).Destinatario.Domicilio.Localidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .CCE(0).Destinatario.Domicilio.Referencia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .CCE(0).Destinatario.Domicilio.Municipio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .CCE(0).Destinatario.Domicilio.Estado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .CCE(0).Destinatario.Domicilio.Pais, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .CCE(0).Destinatario.Domicilio.CodigoPostal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

            End With

            ' IdRECI holds the complement header's record id and becomes the parent key of every
            ' goods record written below.
            Dim IdRECI As Integer = 0

            If ComplementoId > 0 Then

                ' The Long id is narrowed to Integer, so an id above Integer.MaxValue (for example
                ' 2,147,483,648) raises an OverflowException here.
                IdRECI = CType(ComplementoId, Integer)

                ' The existing record is updated in place; its id is kept as IdRECI, and the
                ' update's return value is not used.
                Functions.UpdateinBook(CLS_ComercioExteriorBAL.BookName, Values, Nothing, ComplementoId)
            Else

                ' The insert's result is taken as the new header id, so goods records link to the
                ' freshly created complement.
                IdRECI = Functions.InsertinBook(CLS_ComercioExteriorBAL.BookName, Values, Nothing)

            End If

            ' If Mercancias is empty, only the header is saved and the loop writes nothing.
            For Each Mercancia In OperacionInfo.CCE(0).Mercancias


                ' A fresh list is built for each goods item so that header columns are not sent to
                ' the goods book.
                Values = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With Mercancia
                    ' Despite the column name, OperacionId in the goods book holds the complement
                    ' header id, not the operation id.
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", CStr(IdRECI), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoIdentificacion", .NoIdentificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FraccionArancelaria", .FraccionArancelaria, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantidadAduana", CStr(.CantidadAduana), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UnidadAduana", .UnidadAduana, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitarioAduana", CStr(.ValorUnitarioAduana), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                    Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorDolares", CStr(.ValorDolares), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                End With

                Dim objMercancia As New DataLayer.Complementos.CLS_ComercioExteriorDAO

                ' The goods record is looked up by its NoIdentificacion under the current
                ' complement id. The same identifier under another complement is therefore a
                ' separate record.
                Dim ListMerc = objMercancia.GetComplementoByOperationId2(Mercancia.NoIdentificacion, IdRECI)

                Dim IdMerc As Integer = 0

                ' A found goods record is updated and keeps its id; otherwise a new one is
                ' inserted and its returned id is used as the parent of the descriptions.
                If ListMerc.Count > 0 Then
                    IdMerc = ListMerc.Item(0).Id
                    ' The update targets the first match's id, converted to Long for UpdateinBook,
                    ' while IdMerc keeps the same id as Integer.
                    Functions.UpdateinBook(CLS_MercanciaBAL.BookName, Values, Nothing, CLng(ListMerc.Item(0).Id))
                Else

                    IdMerc = Functions.InsertinBook(CLS_MercanciaBAL.BookName, Values, Nothing)

                End If


                ' Descriptions are processed per goods item and keyed by IdMerc, so each goods
                ' record owns its own descriptions.
                For Each item In Mercancia.DescripcionesEspecificas
                    ' A description with no Marca is skipped entirely, whatever its other fields
                    ' hold.
                    If Not item.Marca Is Nothing Then

                        ' Marca is trimmed before the test, so a Marca of " " counts as blank and
                        ' the description is skipped.
                        If item.Marca.Trim <> "" Then

                            Values = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                            With item

                                ' Null Modelo, SubModelo and NumeroSerie are replaced with empty
                                ' strings on the caller's own item objects, so the input is
                                ' changed as a side effect and those columns are stored as empty
                                ' text.
                                If item.Modelo Is Nothing Then
                                    item.Modelo = ""
                                End If
                                If item.SubModelo Is Nothing Then
                                    item.SubModelo = ""
                                End If
                                If item.NumeroSerie Is Nothing Then
                                    item.NumeroSerie = ""
                                End If

                                ' OperacionId in the description book holds the goods record id
                                ' IdMerc, linking each description to its goods item.
                                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperacionId", CStr(IdMerc), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Marca", .Marca, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Modelo", .Modelo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubModelo", .SubModelo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))
                                Values.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroSerie", .NumeroSerie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Varchar))

                            End With


                            ' The duplicate check runs only when both the complement and the goods
                            ' record already existed, and it needs that record's
                            ' DescripcionesEspecificas list to be non-null. A match on all four
                            ' fields falls into the empty branch and writes nothing. For example,
                            ' a stored ("A","","","1") blocks an incoming ("A","","","1"), but
                            ' ("A","","","2") is inserted beside the old row, which is never
                            ' removed.
                            If ComplementoId > 0 AndAlso ListMerc.Count > 0 AndAlso ListMerc.Item(0).DescripcionesEspecificas.Exists(Function(d) d.Marca = item.Marca AndAlso d.Modelo = item.Modelo AndAlso d.SubModelo = item.SubModelo AndAlso d.NumeroSerie = item.NumeroSerie) Then
                            Else
                                ' New complements and new goods records skip the check, so all
                                ' their non-blank descriptions are inserted; the returned id is
                                ' not used.
                                Functions.InsertinBook(CLS_DescripcionEspecificaBAL.BookName, Values, Nothing)
                            End If
                        End If
                    End If
                Next

            Next

            ' Reached only after the header, every goods item and every description have been
            ' processed without an exception.
            Return True
        Catch ex As Exception

            ' The caught exception is thrown again unchanged, so callers receive the original
            ' exception type.
            Throw ex

        End Try

    End Function

#End Region


End Class
