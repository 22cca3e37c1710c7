' Turns the line-item rows of an operation into a list of CLS_OperacionDetalleInfo objects, one
' object per DataRow. GetOperacionDetails maps a DataTable the caller has already loaded.
' GetOperacionDetail finds the detail table through CLS_MAESTRA from the series book id, queries
' the rows whose num_doc matches the operation id, and maps them with the same column rules but a
' smaller set of columns. Both methods return an empty list when there are no rows and rely on the
' class's ConnectionString.
Imports LORVAVEX.MINETRA.Framework.DAL
Imports LORVAVEX.MINETRA.Framework.Utilerias
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Data
Imports System.Collections.Generic

Partial Public Class CLS_OperacionDAO : Inherits CLS_BaseDataObject


#Region "Detail"

    ''' <summary>
    ''' Obtiene los detalles de un documento
    ''' </summary>
    ''' <param name="dt">DataTable con imformación de los detalles</param>
    Public Function GetOperacionDetails(ByVal dt As DataTable) As List(Of CLS_OperacionDetalleInfo)
        ' Any failure inside the loop is rethrown by the Catch below as a plain Exception whose
        ' message starts with the method name. That covers a column missing from the table, which
        ' makes the DataRow indexer throw, and a value that cannot be converted.
        Try

            ' The list is created before the row check, so a Nothing or empty table yields an
            ' empty list, not Nothing.
            Dim details As New List(Of CLS_OperacionDetalleInfo)

            ' AndAlso short-circuits, so dt.Rows is never read when dt is Nothing.
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    Dim detInfo As New CLS_OperacionDetalleInfo

                    ' idDet is assigned without a DBNull check and relies on late-bound conversion
                    ' to the property's type.
                    detInfo.Id = dr("idDet")
                    ' DBNull.Value.ToString() already returns an empty string, so this check gives
                    ' the same result as the plain ToString used for ClaveProducto in
                    ' GetOperacionDetail.
                    detInfo.Identificacion = If(Not IsDBNull(dr("ClaveProducto")), dr("ClaveProducto").ToString(), "")
                    ' The If operator evaluates only the chosen branch, so a null Cantidad becomes
                    ' CDec(0) = 0D. A stored 3.5 stays 3.5.
                    detInfo.Cantidad = CDec(If(Not IsDBNull(dr("Cantidad")), dr("Cantidad"), 0))
                    ' Text columns go through ToString, so a null becomes an empty string. Medida
                    ' and Descripcion are kept untrimmed, while the Observaciones columns are
                    ' trimmed.
                    detInfo.Unidades = dr("Medida").ToString()
                    detInfo.Descripcion = dr("Descripcion").ToString()
                    detInfo.ValorUnitario = CDec(If(Not IsDBNull(dr("ValorUnitario")), dr("ValorUnitario"), 0))
                    detInfo.Importe = CDec(If(Not IsDBNull(dr("Importe")), dr("Importe"), 0))
                    detInfo.Observaciones = dr("ObservacionesDET").ToString().Trim()
                    ' The flag is set only when the stored value equals 1, using a late-bound
                    ' comparison. A null, 0 or 2 leaves ExcluirDelCFD at the value a new
                    ' CLS_OperacionDetalleInfo starts with. The same rule applies to
                    ' ExcluirDeImpresion below.
                    If Not IsDBNull(dr("ExcluirDelCFD")) Then
                        If dr("ExcluirDelCFD") = 1 Then
                            detInfo.ExcluirDelCFD = True
                        End If
                    End If

                    If Not IsDBNull(dr("ExcluirDeImpresion")) Then
                        If dr("ExcluirDeImpresion") = 1 Then
                            detInfo.ExcluirDeImpresion = True
                        End If
                    End If

                    ' Pedimento data is kept as trimmed text. If the FhaPedimento column holds a
                    ' date, its text follows the current culture's date format.
                    detInfo.Pedimento = dr("Pedimento").ToString().Trim()
                    detInfo.FhaPedimento = dr("FhaPedimento").ToString().Trim()
                    detInfo.AduanaPedimento = dr("Aduana").ToString().Trim()
                    detInfo.CuentaPredial = dr("CuentaPredial").ToString().Trim()

                    ' Each tax amount and rate below is assigned only when its column is not null.
                    ' A null leaves the property at its initial value instead of forcing zero.
                    If Not IsDBNull(dr("IepsImporteDET")) Then
                        detInfo.IepsImporte = CDec(dr("IepsImporteDET"))
                    End If

                    If Not IsDBNull(dr("IepsPorcentajeDET")) Then
                        detInfo.IepsPorcentaje = CDec(dr("IepsPorcentajeDET"))
                    End If

                    If Not IsDBNull(dr("IvaImporteDET")) Then
                        detInfo.IvaImporte = CDec(dr("IvaImporteDET"))
                    End If

                    If Not IsDBNull(dr("IvaPorcientoDET")) Then
                        detInfo.IvaPorciento = CDec(dr("IvaPorcientoDET"))
                    End If

                    If Not IsDBNull(dr("IepsRetImporteDET")) Then
                        detInfo.IepsRetImporte = CDec(dr("IepsRetImporteDET"))
                    End If

                    If Not IsDBNull(dr("IepsRetPorcentajeDET")) Then
                        detInfo.IepsRetPorcentaje = CDec(dr("IepsRetPorcentajeDET"))
                    End If

                    If Not IsDBNull(dr("IVARetImporteDET")) Then
                        detInfo.IVARetImporte = CDec(dr("IVARetImporteDET"))
                    End If

                    If Not IsDBNull(dr("IVARetPorcentajeDET")) Then
                        detInfo.IVARetPorcentaje = CDec(dr("IVARetPorcentajeDET"))
                    End If

                    If Not IsDBNull(dr("IsrRetImporteDET")) Then
                        detInfo.ISRRetImporte = CDec(dr("IsrRetImporteDET"))
                    End If

                    If Not IsDBNull(dr("IsrRetPorcentajeDET")) Then
                        detInfo.ISRRetPorcentaje = CDec(dr("IsrRetPorcentajeDET"))
                    End If

                    ' CType to String applies VB conversion rules, so a numeric ClaveProdServ or
                    ' ClaveUnidad column would arrive as its text form.
                    If Not IsDBNull(dr("ClaveProdServ")) Then
                        detInfo.ClaveProdServ = CType(dr("ClaveProdServ"), String)
                    End If

                    If Not IsDBNull(dr("ClaveUnidad")) Then
                        detInfo.ClaveUnidad = CType(dr("ClaveUnidad"), String)
                    End If

                    ' The discount column DescuentoDET fills DescuentoImporte, following the same
                    ' null rule as the taxes.
                    If Not IsDBNull(dr("DescuentoDET")) Then
                        detInfo.DescuentoImporte = CDec(dr("DescuentoDET"))
                    End If
                    ' The nine extra observation columns are trimmed, and a null becomes an empty
                    ' string.
                    detInfo.Observaciones2 = dr("ObservacionesDET2").ToString.Trim
                    detInfo.Observaciones3 = dr("ObservacionesDET3").ToString.Trim
                    detInfo.Observaciones4 = dr("ObservacionesDET4").ToString.Trim
                    detInfo.Observaciones5 = dr("ObservacionesDET5").ToString.Trim
                    detInfo.Observaciones6 = dr("ObservacionesDET6").ToString.Trim
                    detInfo.Observaciones7 = dr("ObservacionesDET7").ToString.Trim
                    detInfo.Observaciones8 = dr("ObservacionesDET8").ToString.Trim
                    detInfo.Observaciones9 = dr("ObservacionesDET9").ToString.Trim
                    detInfo.Observaciones10 = dr("ObservacionesDET10").ToString.Trim
                    ' The ten extra numeric columns are converted with CDec only when they are not
                    ' null.
                    If Not IsDBNull(dr("ExtraNumericoDET1")) Then
                        detInfo.ExtraNumerico1 = CDec((dr("ExtraNumericoDET1")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET2")) Then
                        detInfo.ExtraNumerico2 = CDec((dr("ExtraNumericoDET2")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET3")) Then
                        detInfo.ExtraNumerico3 = CDec((dr("ExtraNumericoDET3")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET4")) Then
                        detInfo.ExtraNumerico4 = CDec((dr("ExtraNumericoDET4")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET5")) Then
                        detInfo.ExtraNumerico5 = CDec((dr("ExtraNumericoDET5")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET6")) Then
                        detInfo.ExtraNumerico6 = CDec((dr("ExtraNumericoDET6")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET7")) Then
                        detInfo.ExtraNumerico7 = CDec((dr("ExtraNumericoDET7")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET8")) Then
                        detInfo.ExtraNumerico8 = CDec((dr("ExtraNumericoDET8")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET9")) Then
                        detInfo.ExtraNumerico9 = CDec((dr("ExtraNumericoDET9")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET10")) Then
                        detInfo.ExtraNumerico10 = CDec((dr("ExtraNumericoDET10")))
                    End If
                    ' These five columns, up to ObjetoImpuesto, are read only by this method, so
                    ' any DataTable passed in must contain them or the indexer throws.
                    If Not IsDBNull(dr("TipoIVATrasladado")) Then
                        detInfo.TipoIVATrasladado = CType(dr("TipoIVATrasladado"), String)
                    End If
                    If Not IsDBNull(dr("TipoIEPSTrasladado")) Then
                        detInfo.TipoIEPSTrasladado = CType(dr("TipoIEPSTrasladado"), String)
                    End If

                    If Not IsDBNull(dr("BaseGravada")) Then
                        detInfo.BaseGravada = CType(dr("BaseGravada"), Decimal)
                    End If

                    ' CType to Boolean maps a numeric 0 to False and any other number to True.
                    If Not IsDBNull(dr("GeneraISH")) Then
                        detInfo.GeneraISH = CType(dr("GeneraISH"), Boolean)
                    End If

                    If Not IsDBNull(dr("ObjetoImpuesto")) Then
                        detInfo.ObjetoImp = CStr(dr("ObjetoImpuesto"))
                    End If
                    ' Objects are added in the table's row order.
                    details.Add(detInfo)
                Next
            End If
            Return details
        Catch ex As Exception

            ' Only the message text is carried over. The new exception has no InnerException, so
            ' the original type and stack are not available to callers.
            Throw New Exception(String.Format("GetOperacionDetails: {0}", ex.Message))
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Reads the detail rows of one operation straight from the database. The detail table is found
    ''' through the series' book, and the rows are matched on the operation's Id.
    ''' </summary>
    Private Function GetOperacionDetail(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal OperacionInfo As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)

        Dim Query As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strAnio As String
        Dim strMes As String
        Dim strContinua() As String
        Dim strBookName As String
        Dim strTableDET As String
        Dim detInfos As List(Of CLS_OperacionDetalleInfo)
        Dim detInfo As CLS_OperacionDetalleInfo
        Dim oMaestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Try
            ' The year and month come from FechaFactura, and the month is padded to two digits, so
            ' March gives "03".
            strAnio = OperacionInfo.FechaFactura.Year.ToString
            strMes = OperacionInfo.FechaFactura.Month.ToString.PadLeft(2, "0"c)

            ' The TipoCfd enum is turned into its integer and then, by storing it in a String
            ' array, into text. For example, prefix "X", TipoCfd 2 and month 7 give "X2", then the
            ' year, then "07".
            strContinua = New String() {m_BookNamePrefix, CInt(TipoInfo.TipoCfd), strAnio, strMes}

            ' Passing the String() as the ParamArray lets its four elements fill {0} to {3} in
            ' order.
            strBookName = String.Format("{0}{1}{2}{3}", strContinua)

            ' CLS_MAESTRA shares this object's connection string and resolves the detail table
            ' name from the series' BookId.
            oMaestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            strTableDET = oMaestra.GetDetailTableName(OperacionInfo.Serie.BookId)

            ' The table name and Id are inserted as text. The num_doc>0 condition means an
            ' operation Id of 0 or below matches no rows and returns an empty list.
            Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", strTableDET, OperacionInfo.Id)

            ' There is no ORDER BY, so the details come back in whatever order the database
            ' returns them.
            dt = SqlHelper.ExecuteDatatable(
                Query, Me.ConnectionString)

            detInfos = New List(Of CLS_OperacionDetalleInfo)

            ' This is the same guard as in GetOperacionDetails: a Nothing or empty result gives an
            ' empty list.
            If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                For Each dr In dt.Rows

                    detInfo = New CLS_OperacionDetalleInfo

                    detInfo.Id = dr("idDet")
                    ' A null ClaveProducto still becomes an empty string, because DBNull.ToString
                    ' returns one.
                    detInfo.Identificacion = dr("ClaveProducto").ToString()
                    ' IIf evaluates both branches before choosing. Reading the cell does not throw
                    ' on null, so a null Cantidad ends as CDec(0) = 0D.
                    detInfo.Cantidad = CDec(IIf(Not IsDBNull(dr("Cantidad")), dr("Cantidad"), 0))
                    detInfo.Unidades = dr("Medida").ToString()
                    detInfo.Descripcion = dr("Descripcion").ToString()
                    detInfo.ValorUnitario = CDec(IIf(Not IsDBNull(dr("ValorUnitario")), dr("ValorUnitario"), 0))
                    detInfo.Importe = CDec(IIf(Not IsDBNull(dr("Importe")), dr("Importe"), 0))
                    detInfo.Observaciones = dr("ObservacionesDET").ToString().Trim()
                    ' A flag becomes True only for a stored value of 1. Any other value, or a
                    ' null, leaves the default.
                    If Not IsDBNull(dr("ExcluirDelCFD")) Then
                        If dr("ExcluirDelCFD") = 1 Then
                            detInfo.ExcluirDelCFD = True
                        End If
                    End If

                    If Not IsDBNull(dr("ExcluirDeImpresion")) Then
                        If dr("ExcluirDeImpresion") = 1 Then
                            detInfo.ExcluirDeImpresion = True
                        End If
                    End If

                    ' The text columns follow the same rules as GetOperacionDetails: ToString,
                    ' trimmed, and empty when null.
                    detInfo.Pedimento = dr("Pedimento").ToString().Trim()
                    detInfo.FhaPedimento = dr("FhaPedimento").ToString().Trim()
                    detInfo.AduanaPedimento = dr("Aduana").ToString().Trim()
                    detInfo.CuentaPredial = dr("CuentaPredial").ToString().Trim()

                    ' The tax amounts and rates are copied only when not null, which keeps the
                    ' initial values otherwise.
                    If Not IsDBNull(dr("IepsImporteDET")) Then
                        detInfo.IepsImporte = CDec(dr("IepsImporteDET"))
                    End If

                    If Not IsDBNull(dr("IepsPorcentajeDET")) Then
                        detInfo.IepsPorcentaje = CDec(dr("IepsPorcentajeDET"))
                    End If

                    If Not IsDBNull(dr("IvaImporteDET")) Then
                        detInfo.IvaImporte = CDec(dr("IvaImporteDET"))
                    End If

                    If Not IsDBNull(dr("IvaPorcientoDET")) Then
                        detInfo.IvaPorciento = CDec(dr("IvaPorcientoDET"))
                    End If

                    If Not IsDBNull(dr("IepsRetImporteDET")) Then
                        detInfo.IepsRetImporte = CDec(dr("IepsRetImporteDET"))
                    End If

                    If Not IsDBNull(dr("IepsRetPorcentajeDET")) Then
                        detInfo.IepsRetPorcentaje = CDec(dr("IepsRetPorcentajeDET"))
                    End If

                    If Not IsDBNull(dr("IVARetImporteDET")) Then
                        detInfo.IVARetImporte = CDec(dr("IVARetImporteDET"))
                    End If

                    If Not IsDBNull(dr("IVARetPorcentajeDET")) Then
                        detInfo.IVARetPorcentaje = CDec(dr("IVARetPorcentajeDET"))
                    End If

                    If Not IsDBNull(dr("IsrRetImporteDET")) Then
                        detInfo.ISRRetImporte = CDec(dr("IsrRetImporteDET"))
                    End If

                    If Not IsDBNull(dr("IsrRetPorcentajeDET")) Then
                        detInfo.ISRRetPorcentaje = CDec(dr("IsrRetPorcentajeDET"))
                    End If

                    ' The SAT product and unit keys are converted to String only when present.
                    If Not IsDBNull(dr("ClaveProdServ")) Then
                        detInfo.ClaveProdServ = CType(dr("ClaveProdServ"), String)
                    End If

                    If Not IsDBNull(dr("ClaveUnidad")) Then
                        detInfo.ClaveUnidad = CType(dr("ClaveUnidad"), String)
                    End If

                    If Not IsDBNull(dr("DescuentoDET")) Then
                        detInfo.DescuentoImporte = CDec(dr("DescuentoDET"))
                    End If

                    ' The extra observations are trimmed, and a null becomes an empty string.
                    detInfo.Observaciones2 = dr("ObservacionesDET2").ToString.Trim
                    detInfo.Observaciones3 = dr("ObservacionesDET3").ToString.Trim
                    detInfo.Observaciones4 = dr("ObservacionesDET4").ToString.Trim
                    detInfo.Observaciones5 = dr("ObservacionesDET5").ToString.Trim
                    detInfo.Observaciones6 = dr("ObservacionesDET6").ToString.Trim
                    detInfo.Observaciones7 = dr("ObservacionesDET7").ToString.Trim
                    detInfo.Observaciones8 = dr("ObservacionesDET8").ToString.Trim
                    detInfo.Observaciones9 = dr("ObservacionesDET9").ToString.Trim
                    detInfo.Observaciones10 = dr("ObservacionesDET10").ToString.Trim
                    ' The ten extra numeric columns are converted with CDec only when not null.
                    If Not IsDBNull(dr("ExtraNumericoDET1")) Then
                        detInfo.ExtraNumerico1 = CDec((dr("ExtraNumericoDET1")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET2")) Then
                        detInfo.ExtraNumerico2 = CDec((dr("ExtraNumericoDET2")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET3")) Then
                        detInfo.ExtraNumerico3 = CDec((dr("ExtraNumericoDET3")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET4")) Then
                        detInfo.ExtraNumerico4 = CDec((dr("ExtraNumericoDET4")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET5")) Then
                        detInfo.ExtraNumerico5 = CDec((dr("ExtraNumericoDET5")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET6")) Then
                        detInfo.ExtraNumerico6 = CDec((dr("ExtraNumericoDET6")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET7")) Then
                        detInfo.ExtraNumerico7 = CDec((dr("ExtraNumericoDET7")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET8")) Then
                        detInfo.ExtraNumerico8 = CDec((dr("ExtraNumericoDET8")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET9")) Then
                        detInfo.ExtraNumerico9 = CDec((dr("ExtraNumericoDET9")))
                    End If
                    If Not IsDBNull(dr("ExtraNumericoDET10")) Then
                        detInfo.ExtraNumerico10 = CDec((dr("ExtraNumericoDET10")))
                    End If

                    ' TipoIVATrasladado, TipoIEPSTrasladado, BaseGravada, GeneraISH and
                    ' ObjetoImpuesto are not read here. Objects built by this method keep their
                    ' initial values for those properties, unlike the ones from
                    ' GetOperacionDetails.
                    detInfos.Add(detInfo)

                Next
            End If
            Return detInfos
        Catch ex As Exception
            ' The caught exception is rethrown with its type and message unchanged rather than
            ' wrapped. Its stack trace restarts at this line.
            Throw ex
        Finally

        End Try
    End Function

#End Region

End Class
