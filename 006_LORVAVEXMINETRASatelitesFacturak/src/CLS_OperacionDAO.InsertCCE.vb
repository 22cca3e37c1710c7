' Saves an operation's foreign-trade complement as a chain of linked rows in three books: one
' header row, then one row per merchandise item, then one row per specific description of each
' item. After each Update, the method reads the new row's NUM_DOC back and uses it as the
' OperacionId of the child rows at the next level. Only the first entry of OperacionInfo.CCE is
' written. The shared BookDataset field is replaced at each level, so after the call it holds the
' last book opened.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject
#Region "Metodos Complemento Comercio Exterior"
    ''' <summary>
    ''' Holds whichever book InsertCCE opened last. Each loop level opens a new dataset and assigns
    ''' it here, so the enclosing level's dataset is no longer reachable through this field.
    ''' </summary>
    Private BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset


#Region "CCE"
    ''' <summary>
    ''' Agregar nueva Complemento de Comercio Exterior al sistema
    ''' </summary>
    ''' <param name="OperacionInfo">Entidad integrada con la información a agregar de la Operacion</param>
    ''' <returns>Boolean/Excepción</returns>
    Public Overridable Function InsertCCE(
    ByVal OperacionInfo As CLS_OperacionInfo) _
    As Boolean
        ' Stays False unless every header, merchandise and description row has been written. Any
        ' exception skips the assignment to True.
        Dim Ret As Boolean = False

        Try
            ' The filter loads only the header rows already stored for this operation. The Select
            ' after Update depends on this.
            BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, String.Format("OperacionID = {0}", OperacionInfo.Id))

            Dim NuevaFilaConCatalagos As DataRow

            NuevaFilaConCatalagos = BookDataset.HeaderTable.NewRow()

            ' OperacionInfo.CCE must hold at least one element, or the first CCE(0) access throws.
            ' Emisor, Receptor, Destinatario and Domicilio must also be set before their fields
            ' are read.
            NuevaFilaConCatalagos("OperacionId") = OperacionInfo.Id
            NuevaFilaConCatalagos("Version") = OperacionInfo.CCE(0).Version
            NuevaFilaConCatalagos("TipoOperacion") = OperacionInfo.CCE(0).TipoOperacion
            NuevaFilaConCatalagos("ClaveDePedimento") = OperacionInfo.CCE(0).ClaveDePedimento
            NuevaFilaConCatalagos("CertificadoOrigen") = OperacionInfo.CCE(0).CertificadoOrigen
            NuevaFilaConCatalagos("NumCertificadoOrigen") = OperacionInfo.CCE(0).NumCertificadoOrigen
            NuevaFilaConCatalagos("NumeroExportadorConfiable") = OperacionInfo.CCE(0).NumeroExportadorConfiable
            NuevaFilaConCatalagos("Incoterm") = OperacionInfo.CCE(0).Incoterm
            NuevaFilaConCatalagos("Subdivision") = OperacionInfo.CCE(0).Subdivision
            NuevaFilaConCatalagos("Observaciones") = OperacionInfo.CCE(0).Observaciones
            NuevaFilaConCatalagos("TipoCambioUSD") = OperacionInfo.CCE(0).TipoCambioUSD
            NuevaFilaConCatalagos("TotalUSD") = OperacionInfo.CCE(0).TotalUSD
            NuevaFilaConCatalagos("EmisorCurp") = OperacionInfo.CCE(0).Emisor.Curp
            NuevaFilaConCatalagos("ReceptorCurp") = OperacionInfo.CCE(0).Receptor.Curp
            ' Destinatario
            NuevaFilaConCatalagos("ReceptorNumRegIdTrib") = OperacionInfo.CCE(0).Receptor.NumRegIdTrib
            NuevaFilaConCatalagos("DestinatarioNumRegIdTrib") = OperacionInfo.CCE(0).Destinatario.NumRegIdTrib
            NuevaFilaConCatalagos("Rfc") = OperacionInfo.CCE(0).Destinatario.Rfc
            NuevaFilaConCatalagos("DestinatarioCurp") = OperacionInfo.CCE(0).Destinatario.Curp
            NuevaFilaConCatalagos("Nombre") = OperacionInfo.CCE(0).Destinatario.Nombre
            ' Domicilio
            NuevaFilaConCatalagos("Calle") = OperacionInfo.CCE(0).Destinatario.Domicilio.Calle
            NuevaFilaConCatalagos("NumeroExterior") = OperacionInfo.CCE(0).Destinatario.Domicilio.NumeroExterior
            NuevaFilaConCatalagos("NumeroInterior") = OperacionInfo.CCE(0).Destinatario.Domicilio.NumeroInterior
            NuevaFilaConCatalagos("Colonia") = OperacionInfo.CCE(0).Destinatario.Domicilio.Colonia
            NuevaFilaConCatalagos("Localidad") = OperacionInfo.CCE(0).Destinatario.Domicilio.Localidad
            NuevaFilaConCatalagos("Referencia") = OperacionInfo.CCE(0).Destinatario.Domicilio.Referencia
            NuevaFilaConCatalagos("Municipio") = OperacionInfo.CCE(0).Destinatario.Domicilio.Municipio
            NuevaFilaConCatalagos("Estado") = OperacionInfo.CCE(0).Destinatario.Domicilio.Estado
            NuevaFilaConCatalagos("Pais") = OperacionInfo.CCE(0).Destinatario.Domicilio.Pais
            NuevaFilaConCatalagos("CodigoPostal") = OperacionInfo.CCE(0).Destinatario.Domicilio.CodigoPostal
            'Fin Domicilio


            BookDataset.HeaderTable.Rows.Add(NuevaFilaConCatalagos)
            ' Update runs before any child row is built. The NUM_DOC read on the following lines
            ' comes from the saved header.
            BookDataset.Update()

            Dim rowsResult As DataRow() = BookDataset.HeaderTable.Select("OperacionID = " & OperacionInfo.Id)

            ' The last matching row is taken. If the operation already had two header rows, this
            ' picks the third row, the one just added.
            Dim numcceMaster As Integer = rowsResult(rowsResult.Length - 1)("NUM_DOC")

            ' Mercancias
            Dim numImpuestos = 0
            ' An empty Mercancias collection still leaves the header saved and returns True.
            For Each mercancia In OperacionInfo.CCE(0).Mercancias

                ' Each item opens the merchandise book filtered by the header's NUM_DOC. That
                ' value becomes the item's OperacionId.
                BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BusinessLayer.Complementos.CLS_MercanciaBAL.BookName, String.Format("OperacionID = {0}", numcceMaster))

                NuevaFilaConCatalagos = BookDataset.HeaderTable.NewRow()

                NuevaFilaConCatalagos("OperacionId") = numcceMaster
                NuevaFilaConCatalagos("NoIdentificacion") = mercancia.NoIdentificacion
                NuevaFilaConCatalagos("FraccionArancelaria") = mercancia.FraccionArancelaria
                NuevaFilaConCatalagos("CantidadAduana") = mercancia.CantidadAduana
                NuevaFilaConCatalagos("UnidadAduana") = mercancia.UnidadAduana
                NuevaFilaConCatalagos("ValorUnitarioAduana") = mercancia.ValorUnitarioAduana
                NuevaFilaConCatalagos("ValorDolares") = mercancia.ValorDolares

                BookDataset.HeaderTable.Rows.Add(NuevaFilaConCatalagos)
                BookDataset.Update()

                ' All merchandise rows under this header are selected, including the rows added on
                ' earlier loop passes.
                Dim rowsMercancia As DataRow() = BookDataset.HeaderTable.Select("OperacionID = " & numcceMaster)

                ' The loop counter is used as the row index. For items A and B, A takes NUM_DOC
                ' from row 0 and B from row 1, which assumes the rows come back in insertion
                ' order.
                Dim nummercancia As Integer = rowsMercancia(numImpuestos)("NUM_DOC")
                ' Descripciones Especificas
                For Each mDescripEspecificas In mercancia.DescripcionesEspecificas

                    ' Each description opens the description book filtered by the item's NUM_DOC.
                    ' The row is linked to the merchandise item, not to the header.
                    BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL.BookName, String.Format("OperacionID = {0}", nummercancia))

                    NuevaFilaConCatalagos = BookDataset.HeaderTable.NewRow()
                    NuevaFilaConCatalagos("OperacionId") = nummercancia
                    NuevaFilaConCatalagos("Marca") = mDescripEspecificas.Marca
                    NuevaFilaConCatalagos("Modelo") = mDescripEspecificas.Modelo
                    NuevaFilaConCatalagos("SubModelo") = mDescripEspecificas.SubModelo
                    NuevaFilaConCatalagos("NumeroSerie") = mDescripEspecificas.NumeroSerie

                    BookDataset.HeaderTable.Rows.Add(NuevaFilaConCatalagos)
                    BookDataset.Update()
                Next
                ' The counter advances once per merchandise item, whether or not the item had
                ' descriptions, so it stays aligned with the selected rows.
                numImpuestos += 1
            Next

            Ret = True

        Catch ex As Exception
            ' Nothing is undone on failure. Rows already saved by earlier Update calls stay in
            ' place.
            Throw ex
        End Try

        ' The method returns True or throws. It never returns False.
        Return Ret

    End Function


#End Region
#End Region


End Class
