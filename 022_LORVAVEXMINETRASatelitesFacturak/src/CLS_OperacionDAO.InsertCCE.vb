' Stores the first foreign-trade complement of an operation as three levels of book records: one
' header row, then one row per merchandise item, then one row per specific description of that
' item. Each level opens a fresh CLS_BookDataset filtered by its parent's id, adds a row and calls
' Update. It then reads back NUM_DOC, which becomes the parent id for the next level. The shared
' BookDataset field is reassigned at every step, so when the method finishes it holds the last
' book opened.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDlib.v4._0._0._12

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Callers get either True or the exception raised by the failing step; the Catch rethrows, so
    ''' the final Return is reached only after success.
    ''' </summary>
    Public Overridable Function InsertCCE(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Dim resultadoInsert As Boolean = False

        Try
            ' The filter uses the operation id, so the loaded table holds this operation's
            ' existing header rows, and the new row is added alongside them.
            BookDataset = New CLS_BookDataset(BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName, String.Format("OperacionID = {0}", OperacionInfo.Id))
            Dim CCERow = BookDataset.HeaderTable.NewRow()
            CCERow.Item("OperacionId") = OperacionInfo.Id
            ' OperacionInfo.CCE must contain at least one element, or Item(0) throws; any further
            ' elements are ignored.
            CCERow.Item("Version") = OperacionInfo.CCE.Item(0).Version
            CCERow.Item("TipoOperacion") = OperacionInfo.CCE.Item(0).TipoOperacion
            CCERow.Item("ClaveDePedimento") = OperacionInfo.CCE.Item(0).ClaveDePedimento
            CCERow.Item("CertificadoOrigen") = OperacionInfo.CCE.Item(0).CertificadoOrigen
            CCERow.Item("NumCertificadoOrigen") = OperacionInfo.CCE.Item(0).NumCertificadoOrigen
            CCERow.Item("NumeroExportadorConfiable") = OperacionInfo.CCE.Item(0).NumeroExportadorConfiable
            CCERow.Item("Incoterm") = OperacionInfo.CCE.Item(0).Incoterm
            CCERow.Item("Subdivision") = OperacionInfo.CCE.Item(0).Subdivision
            CCERow.Item("Observaciones") = OperacionInfo.CCE.Item(0).Observaciones
            CCERow.Item("TipoCambioUSD") = OperacionInfo.CCE.Item(0).TipoCambioUSD
            CCERow.Item("TotalUSD") = OperacionInfo.CCE.Item(0).TotalUSD
            ' Emisor, Receptor, Destinatario and its Domicilio must all be set, since a Nothing
            ' object here raises a NullReferenceException before anything is saved.
            CCERow.Item("EmisorCurp") = OperacionInfo.CCE.Item(0).Emisor.Curp
            CCERow.Item("ReceptorCurp") = OperacionInfo.CCE.Item(0).Receptor.Curp
            CCERow.Item("ReceptorNumRegIdTrib") = OperacionInfo.CCE.Item(0).Receptor.NumRegIdTrib

            'Destinatario
            CCERow.Item("DestinatarioNumRegIdTrib") = OperacionInfo.CCE.Item(0).Destinatario.NumRegIdTrib
            CCERow.Item("Rfc") = OperacionInfo.CCE.Item(0).Destinatario.Rfc
            CCERow.Item("DestinatarioCurp") = OperacionInfo.CCE.Item(0).Destinatario.Curp
            CCERow.Item("Nombre") = OperacionInfo.CCE.Item(0).Destinatario.Nombre

            CCERow.Item("Calle") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Calle
            CCERow.Item("NumeroExterior") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.NumeroExterior
            CCERow.Item("NumeroInterior") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.NumeroInterior
            CCERow.Item("Colonia") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Colonia
            CCERow.Item("Localidad") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Localidad
            CCERow.Item("Referencia") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Referencia
            CCERow.Item("Municipio") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Municipio
            'Nuevo Estado
            CCERow.Item("Estado") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Estado

            CCERow.Item("Pais") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.Pais
            CCERow.Item("CodigoPostal") = OperacionInfo.CCE.Item(0).Destinatario.Domicilio.CodigoPostal

            BookDataset.HeaderTable.Rows.Add(CCERow)
            BookDataset.Update()

            ' The header id is read back only after Update, so the Select must follow that call.
            Dim cce_rows As DataRow() = BookDataset.HeaderTable.Select("OperacionID = " & OperacionInfo.Id)
            ' The last matching row is taken as the new header; if the operation already had two
            ' headers, Select returns three rows and index 2 is used.
            Dim cce_id As Integer = cce_rows(cce_rows.Length - 1).Item("NUM_DOC")

            ' This counter marks the position of the current item, so the nth merchandise is
            ' matched to the nth row returned for this header.
            Dim mercancia_index As Integer = 0
            For Each mercancia As CLS_Mercancia In OperacionInfo.CCE.Item(0).Mercancias
                ' For child books, the OperacionId column holds the parent's NUM_DOC (cce_id), not
                ' the operation id.
                BookDataset = New CLS_BookDataset(BusinessLayer.Complementos.CLS_MercanciaBAL.BookName, String.Format("OperacionID = {0}", cce_id))
                Dim MercanciaRow = BookDataset.HeaderTable.NewRow()
                MercanciaRow.Item("OperacionId") = cce_id
                MercanciaRow.Item("NoIdentificacion") = mercancia.NoIdentificacion
                MercanciaRow.Item("FraccionArancelaria") = mercancia.FraccionArancelaria
                MercanciaRow.Item("CantidadAduana") = mercancia.CantidadAduana
                MercanciaRow.Item("UnidadAduana") = mercancia.UnidadAduana
                MercanciaRow.Item("ValorUnitarioAduana") = mercancia.ValorUnitarioAduana
                MercanciaRow.Item("ValorDolares") = mercancia.ValorDolares
                BookDataset.HeaderTable.Rows.Add(MercanciaRow)
                BookDataset.Update()

                Dim mercancia_rows As DataRow() = BookDataset.HeaderTable.Select("OperacionID = " & cce_id)
                ' For the third item, mercancia_index is 2, so the third row for cce_id is taken;
                ' this holds because the header is new and starts with no merchandise rows.
                Dim mercancia_id As Integer = mercancia_rows(mercancia_index).Item("NUM_DOC")

                For Each descripcion As CLS_DescripcionEspecifica In mercancia.DescripcionesEspecificas

                    ' Each description opens its own book keyed by mercancia_id; no id is read
                    ' back, because nothing is stored below this level.
                    BookDataset = New CLS_BookDataset(BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL.BookName, String.Format("OperacionID = {0}", mercancia_id))
                    Dim DescripcionEspecificaRow = BookDataset.HeaderTable.NewRow()
                    DescripcionEspecificaRow.Item("OperacionId") = mercancia_id
                    DescripcionEspecificaRow.Item("Marca") = descripcion.Marca
                    DescripcionEspecificaRow.Item("Modelo") = descripcion.Modelo
                    DescripcionEspecificaRow.Item("SubModelo") = descripcion.SubModelo
                    DescripcionEspecificaRow.Item("NumeroSerie") = descripcion.NumeroSerie
                    BookDataset.HeaderTable.Rows.Add(DescripcionEspecificaRow)
                    BookDataset.Update()

                Next

                ' The counter is advanced after the descriptions are stored, so the next item's
                ' lookup moves to the following row.
                mercancia_index = mercancia_index + 1

            Next

            ' This line is reached only after every header, merchandise and description row has
            ' been updated.
            resultadoInsert = True

        Catch EX As Exception
            Throw EX
        End Try

        Return resultadoInsert
    End Function

End Class
