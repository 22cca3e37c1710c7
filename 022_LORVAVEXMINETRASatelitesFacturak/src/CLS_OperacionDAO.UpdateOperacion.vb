' Writes an edited operation back into its book: the operation's header fields and each detail row
' become column-name/value pairs, which go to UpdateinBook in one call. The header list is built
' first from the issuing location, the receiver and its fiscal address, payment terms, totals, tax
' buckets and delivery data. Then one separate pair list is built per detail row, in the order
' OperacionInfo.Detalle yields them. The series supplies the book id and the operation's Id
' selects the record to update. The operation Id is returned when UpdateinBook reports a positive
' count, and 0 otherwise.
Option Explicit On
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The result is computed only from UpdateinBook's return value. It is either OperacionInfo.Id
    ''' or 0, and neither parameter is modified here.
    ''' </summary>
    Public Function UpdateOperacion(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As Integer
        ' Each CLS_FieldValues pairs a destination column name with a value. Entries built without
        ' a FieldType argument use whatever default type the CLS_FieldValues constructor applies,
        ' so adding a new numeric column requires passing FieldType.Numerico explicitly, as the
        ' totals below do.
        Dim CamposyValores As New List(Of CLS_FieldValues)
        ' Rebuilt as a fresh list for every detail row inside the loop, so each row's pairs are
        ' kept apart from the others.
        Dim CamposyValoresdet As List(Of CLS_FieldValues)
        ' An outer list holding one inner pair list per detail row. Its position order matches the
        ' enumeration order of OperacionInfo.Detalle.
        Dim CamposyValoresDetalle As List(Of List(Of CLS_FieldValues))
        ' Receives UpdateinBook's return value; only whether it is greater than zero is used.
        Dim k As Integer

        ' Inside this block, ExpedidoEn, Receptor, Receptor.DomicilioFical and
        ' EntregarA.DomicilioFical are dereferenced directly. If any of them is Nothing, a
        ' NullReferenceException is raised before anything is sent to the book.
        With OperacionInfo
            ' The issuing-location fields go to columns prefixed with Exp. This keeps them
            ' distinct from the receiver's address columns below, which use the same base names
            ' without a prefix.
            CamposyValores.Add(New CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre))
            CamposyValores.Add(New CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle))
            CamposyValores.Add(New CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior))
            CamposyValores.Add(New CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior))
            CamposyValores.Add(New CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia))
            CamposyValores.Add(New CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia))
            CamposyValores.Add(New CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad))
            CamposyValores.Add(New CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio))
            CamposyValores.Add(New CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado))
            CamposyValores.Add(New CLS_FieldValues("ExpPais", .ExpedidoEn.Pais))
            CamposyValores.Add(New CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal))


            ' The receiver's identity and fiscal address map to unprefixed columns such as Calle
            ' and Colonia. The property path is DomicilioFical exactly as the model declares it.
            CamposyValores.Add(New CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente))
            CamposyValores.Add(New CLS_FieldValues("RFC", .Receptor.Rfc))
            CamposyValores.Add(New CLS_FieldValues("NombreComercial", .Receptor.NombreComercial))
            CamposyValores.Add(New CLS_FieldValues("RazonSocial", .Receptor.RazonSocial))
            CamposyValores.Add(New CLS_FieldValues("Calle", .Receptor.DomicilioFical.calle))
            CamposyValores.Add(New CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.noExterior))
            CamposyValores.Add(New CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.noInterior))
            CamposyValores.Add(New CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia))
            CamposyValores.Add(New CLS_FieldValues("Colonia", .Receptor.DomicilioFical.colonia))
            CamposyValores.Add(New CLS_FieldValues("Localidad", .Receptor.DomicilioFical.localidad))
            CamposyValores.Add(New CLS_FieldValues("Municipio", .Receptor.DomicilioFical.municipio))
            CamposyValores.Add(New CLS_FieldValues("Estado", .Receptor.DomicilioFical.estado))
            CamposyValores.Add(New CLS_FieldValues("Pais", .Receptor.DomicilioFical.Pais))
            CamposyValores.Add(New CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))

            CamposyValores.Add(New CLS_FieldValues("Email", .Receptor.Email))


            ' Payment data is passed through as-is. MetodoPago and FormaPago are stored under the
            ' column names MetododePago and FormadePago.
            CamposyValores.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
            CamposyValores.Add(New CLS_FieldValues("MetododePago", .MetodoPago))
            CamposyValores.Add(New CLS_FieldValues("NumCtaPago", .NumCtaPago))
            CamposyValores.Add(New CLS_FieldValues("FormadePago", .FormaPago))

            CamposyValores.Add(New CLS_FieldValues("Moneda", .Moneda))
            ' The VAT rate is the first value marked numeric. The plain-text fields above it carry
            ' no explicit type.
            CamposyValores.Add(New CLS_FieldValues("numIVA", .TasaIva, FieldType.Numerico))

            CamposyValores.Add(New CLS_FieldValues("NoControl", .NumeroControl))

            CamposyValores.Add(New CLS_FieldValues("NodeOrden", .NumeroOrden))
            CamposyValores.Add(New CLS_FieldValues("NoRemision", .NumeroRemision))
            CamposyValores.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
            ' The percentage and the amount of the header discount are stored separately. This
            ' method does not derive one from the other, so a caller changing one must keep the
            ' other consistent.
            CamposyValores.Add(New CLS_FieldValues("deDescuento", .DescuentoPorciento, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("Descuento", .DescuentoImporte, FieldType.Numerico))
            ' Subtotal is written to TOT_Importe and TotalImporte to TotalaPagar. The totals are
            ' stored as already computed by the caller; nothing is recalculated here.
            CamposyValores.Add(New CLS_FieldValues("TOT_Importe", .Subtotal, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("TotalaPagar", .TotalImporte, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("IVACalculado", .TotalIva, FieldType.Numerico))
            ' Ten free-text observation slots map one-to-one onto Observaciones through
            ' Observaciones10. The first slot's column has no numeric suffix.
            CamposyValores.Add(New CLS_FieldValues("Observaciones", .Observaciones1))
            CamposyValores.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
            CamposyValores.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
            CamposyValores.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
            CamposyValores.Add(New CLS_FieldValues("Observaciones5", .Observaciones5))
            CamposyValores.Add(New CLS_FieldValues("Observaciones6", .Observaciones6))
            CamposyValores.Add(New CLS_FieldValues("Observaciones7", .Observaciones7))
            CamposyValores.Add(New CLS_FieldValues("Observaciones8", .Observaciones8))
            CamposyValores.Add(New CLS_FieldValues("Observaciones9", .Observaciones9))
            CamposyValores.Add(New CLS_FieldValues("Observaciones10", .Observaciones10))

            ' Ten numeric extra slots follow the same one-to-one pattern, each marked numeric.
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("SumaOfertas", .SumaOfertas, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("SumaHoja", .SumaHoja, FieldType.Numerico))

            ' The agent key is the only header field passed with an explicit FieldType.Varchar, so
            ' it is sent as text.
            CamposyValores.Add(New CLS_FieldValues("ClaveAgente", .AgenteClave, FieldType.Varchar))
            CamposyValores.Add(New CLS_FieldValues("NombreAgente", .AgenteNombre))

            CamposyValores.Add(New CLS_FieldValues("Ruta", .Ruta))

            ' Taxable amounts and VAT amounts are split into per-rate buckets under Gravable0,
            ' Gravable10, Gravable15, Iva10 and Iva15. The caller supplies each bucket; none is
            ' computed here.
            CamposyValores.Add(New CLS_FieldValues("Gravable0", .TotalGravado0, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("Gravable10", .TotalGravado10, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("Gravable15", .TotalGravado15, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("Iva10", .TotalIva10, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("Iva15", .TotalIva15, FieldType.Numerico))
            ' Special discount, Castigo and FManejo are each stored as an amount column plus a
            ' percentage column, in the same pairing as the header discount.
            CamposyValores.Add(New CLS_FieldValues("DescEspecial", .DescuentoEspecialImporte, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("DescEspPorc", .DescuentoEspecialPorciento, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("Castigo", .CastigoImporte, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("CastigoPorc", .CastigoPorciento, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("FManejo", .FalsoManejoImporte, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("FManejoPorc", .FalsoManejoPorciento, FieldType.Numerico))
            ' Only four delivery-recipient fields are persisted: the commercial name, the legal
            ' name, the colonia and the estado. Other EntregarA data is not written.
            CamposyValores.Add(New CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial))

            CamposyValores.Add(New CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial))
            CamposyValores.Add(New CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.colonia))
            CamposyValores.Add(New CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.estado))
            ' IEPS percentage and amount are written as numeric values at the header level. The
            ' detail rows carry their own IEPS columns.
            CamposyValores.Add(New CLS_FieldValues("IepsPorcentaje", .IepsPorciento, FieldType.Numerico))
            CamposyValores.Add(New CLS_FieldValues("IepsImporte", .IepsImporte, FieldType.Numerico))


        End With

        ' If Detalle is empty, the outer list stays empty and only the header pairs reach
        ' UpdateinBook.
        CamposyValoresDetalle = New List(Of List(Of CLS_FieldValues))

        ' Detalle is enumerated once. Each element contributes exactly one inner list, so the
        ' count of inner lists equals the count of detail rows.
        For Each fila In OperacionInfo.Detalle


            ' A new list is needed on every iteration. Reusing one instance would make every entry
            ' of the outer list point to the same, last-filled list.
            CamposyValoresdet = New List(Of CLS_FieldValues)
            With fila
                ' The product identifier is sent explicitly as Varchar under the column
                ' ClaveProducto.
                CamposyValoresdet.Add(New CLS_FieldValues("ClaveProducto", .Identificacion, FieldType.Varchar))
                CamposyValoresdet.Add(New CLS_FieldValues("Cantidad", .Cantidad, FieldType.Numerico))
                ' Medida is always the literal "Pieza" for every row, whatever the row itself
                ' holds.
                CamposyValoresdet.Add(New CLS_FieldValues("Medida", "Pieza"))
                CamposyValoresdet.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                CamposyValoresdet.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("Importe", .Importe, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("Grupo", .ClaveGrupo))
                CamposyValoresdet.Add(New CLS_FieldValues("Laboratorio", .Laboratorio))
                CamposyValoresdet.Add(New CLS_FieldValues("DescripcionLarga", .DescripcionLarga))
                ' The per-row discount and VAT, as percentage and amount, go to PorcDstoDet,
                ' CantDstoDet, IVA and CantIVADet. They are stored exactly as the row provides
                ' them.
                CamposyValoresdet.Add(New CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("CantDstoDet", .DescuentoImporte, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("IVA", .IvaPorciento, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("CantIVADet", .IvaImporte, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("Obsequio", .Obsequio))
                CamposyValoresdet.Add(New CLS_FieldValues("Ubicacion", .Ubicacion))
                CamposyValoresdet.Add(New CLS_FieldValues("MargenFarmacia", .MargenFarmacia, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("Codigo", .Codigo))
                CamposyValoresdet.Add(New CLS_FieldValues("PrecioPublico", .PrecioPublico, FieldType.Numerico))
                ' Boolean flags are converted to numeric 1 or 0. For example, ExcluirDelCFD = True
                ' is sent as 1 and False as 0. IIf returns an Object here and evaluates both
                ' branches, which is harmless with constants.
                CamposyValoresdet.Add(New CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), FieldType.Numerico))
                ' Row observations and numeric extras use a DET suffix, such as ObservacionesDET
                ' and ExtraNumericoDET1, so their names differ from the header columns of the same
                ' meaning.
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET", .Observaciones))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET2", .Observaciones2))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET3", .Observaciones3))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET4", .Observaciones4))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET5", .Observaciones5))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET6", .Observaciones6))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET7", .Observaciones7))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET8", .Observaciones8))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET9", .Observaciones9))
                CamposyValoresdet.Add(New CLS_FieldValues("ObservacionesDET10", .Observaciones10))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("PrecioOferta", .PrecioOferta, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("PrecioDescuento", .PrecioDescuento, FieldType.Numerico))
                ' Row-level IEPS values go to IepsPorcentajeDET and IepsImporteDET, separate from
                ' the header's IepsPorcentaje and IepsImporte.
                CamposyValoresdet.Add(New CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, FieldType.Numerico))
                CamposyValoresdet.Add(New CLS_FieldValues("IepsImporteDET", .IepsImporte, FieldType.Numerico))
            End With
            ' The row list is added only after the With block is complete, so each inner list
            ' holds all of that row's pairs in the order shown.
            CamposyValoresDetalle.Add(CamposyValoresdet)
        Next


        ' The header pairs, all row lists and the operation Id are passed in a single call, with
        ' the book chosen by SerieInfo.BookId. How the header and rows are applied is decided
        ' inside UpdateinBook.
        k = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.UpdateinBook(SerieInfo.BookId, CamposyValores, CamposyValoresDetalle, OperacionInfo.Id)

        ' IIf yields an Object, so CInt converts it back to Integer. For example, k = 1 with Id =
        ' 57 returns 57, and k = 0 returns 0. A return of 0 therefore means either that nothing
        ' was updated or that the operation's Id is itself 0.
        Return CInt(IIf(k > 0, OperacionInfo.Id, 0))
    End Function

End Class
