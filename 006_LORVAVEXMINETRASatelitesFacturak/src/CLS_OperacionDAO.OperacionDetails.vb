' Turns invoice detail rows into a list of CLS_OperacionDetalleInfo objects, one object per row,
' in the order the rows come. GetOperacionDetails maps a DataTable that the caller supplies.
' GetOperacionDetail loads the table itself: CLS_MAESTRA resolves the detail table name from the
' series' BookId, and the rows are then queried by the operation's Id on this object's
' ConnectionString. Both methods read the same core columns by name, and both leave a property
' untouched when its column holds DBNull. Only GetOperacionDetails also maps the tax-type,
' BaseGravada, GeneraISH and ObjetoImpuesto columns.
Imports System.Data.Common
Imports LORVAVEX.MINETRA.CoreCommon.Enumeraciones
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Funciones privadas"

    ''' <summary>
    ''' Obtiene las partidas del doocumento dado
    ''' </summary>
    ''' <param name="dt">Datatable con las partidas</param>
    ''' <returns>List(Of CLS_OperacionDetalleInfo)</returns>
    ''' <remarks></remarks>
    Public Function GetOperacionDetails(dt As DataTable) As List(Of CLS_OperacionDetalleInfo)
        ' The caller's table must contain every column named below, even ones whose values are
        ' null, because DataRow.Item throws for a missing column name and that failure ends the
        ' whole call through the Catch at the bottom.
        Try
            ' The list is created before any checks, so a Nothing table or a table with zero rows
            ' gives back an empty list rather than Nothing.
            Dim OperacionesDetail As New List(Of CLS_OperacionDetalleInfo)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Each row yields exactly one detail object, added at the end of the loop
                    ' body, so the list has the same count and order as dt.Rows.
                    For Each dr As DataRow In dt.Rows
                        With dr
                            Dim detInfo As New CLS_OperacionDetalleInfo
                            ' idDet is read with no DBNull check, unlike the amounts below, so the
                            ' row must carry a value that converts to the Id property's type.
                            detInfo.Id = .Item("idDet")
                            ' A null product key becomes the empty string.
                            detInfo.Identificacion = If(Not IsDBNull(.Item("ClaveProducto")), .Item("ClaveProducto").ToString, "")
                            ' Cantidad, ValorUnitario and Importe fall back to 0 when null; the If
                            ' operator returns Object here, and the value is converted when it is
                            ' assigned to the property.
                            detInfo.Cantidad = If(Not IsDBNull(.Item("Cantidad")), .Item("Cantidad"), 0)
                            ' Medida and Descripcion need no null check, because DBNull.ToString
                            ' returns the empty string; unlike Observaciones they are not trimmed.
                            detInfo.Unidades = .Item("Medida").ToString
                            detInfo.Descripcion = .Item("Descripcion").ToString
                            detInfo.ValorUnitario = If(Not IsDBNull(.Item("ValorUnitario")), .Item("ValorUnitario"), 0)
                            detInfo.Importe = If(Not IsDBNull(.Item("Importe")), .Item("Importe"), 0)
                            detInfo.Observaciones = .Item("ObservacionesDET").ToString.Trim
                            ' The flag is set to True only when the stored value equals 1; a null,
                            ' 0 or any other number such as 2 leaves the property as the new
                            ' object has it, because False is never assigned explicitly.
                            If Not IsDBNull(.Item("ExcluirDelCFD")) Then
                                If .Item("ExcluirDelCFD") = 1 Then
                                    detInfo.ExcluirDelCFD = True
                                End If
                            End If
                            If Not IsDBNull(.Item("ExcluirDeImpresion")) Then
                                If .Item("ExcluirDeImpresion") = 1 Then
                                    detInfo.ExcluirDeImpresion = True
                                End If
                            End If
                            ' The customs fields and CuentaPredial are copied as trimmed text;
                            ' FhaPedimento stays a string and is not parsed as a date.
                            detInfo.Pedimento = .Item("Pedimento").ToString.Trim
                            detInfo.FhaPedimento = .Item("FhaPedimento").ToString.Trim
                            detInfo.AduanaPedimento = .Item("Aduana").ToString.Trim
                            detInfo.CuentaPredial = .Item("CuentaPredial").ToString.Trim
                            'IEPS
                            If Not IsDBNull(dr.Item("IepsImporteDET")) Then
                                detInfo.IepsImporte = dr.Item("IepsImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IepsPorcentajeDET")) Then
                                detInfo.IepsPorcentaje = dr.Item("IepsPorcentajeDET")
                            End If
                            'IVA
                            If Not IsDBNull(dr.Item("IvaImporteDET")) Then
                                detInfo.IvaImporte = dr.Item("IvaImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IvaPorcientoDET")) Then
                                detInfo.IvaPorciento = dr.Item("IvaPorcientoDET")
                            End If
                            'IepsRet
                            If Not IsDBNull(dr.Item("IepsRetImporteDET")) Then
                                detInfo.IepsRetImporte = dr.Item("IepsRetImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IepsRetPorcentajeDET")) Then
                                detInfo.IepsRetPorcentaje = dr.Item("IepsRetPorcentajeDET")
                            End If
                            'IVARet
                            If Not IsDBNull(dr.Item("IVARetImporteDET")) Then
                                detInfo.IVARetImporte = dr.Item("IVARetImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IVARetPorcentajeDET")) Then
                                detInfo.IVARetPorcentaje = dr.Item("IVARetPorcentajeDET")
                            End If
                            'IsrRet
                            If Not IsDBNull(dr.Item("IsrRetImporteDET")) Then
                                detInfo.ISRRetImporte = dr.Item("IsrRetImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IsrRetPorcentajeDET")) Then
                                detInfo.ISRRetPorcentaje = dr.Item("IsrRetPorcentajeDET")
                            End If
                            ' The SAT catalogue keys follow the same rule: copied when present,
                            ' otherwise left as they were.
                            If Not IsDBNull(dr.Item("ClaveProdServ")) Then
                                detInfo.ClaveProdServ = dr.Item("ClaveProdServ")
                            End If
                            If Not IsDBNull(dr.Item("ClaveUnidad")) Then
                                detInfo.ClaveUnidad = dr.Item("ClaveUnidad")
                            End If
                            'Descuento
                            If Not IsDBNull(dr.Item("DescuentoDET")) Then
                                detInfo.DescuentoImporte = dr.Item("DescuentoDET")
                            End If
                            ' The nine extra observation columns use ToString.Trim, so a null
                            ' gives the empty string, but every column from ObservacionesDET2 to
                            ' ObservacionesDET10 must still exist in the table.
                            detInfo.Observaciones2 = .Item("ObservacionesDET2").ToString.Trim
                            detInfo.Observaciones3 = .Item("ObservacionesDET3").ToString.Trim
                            detInfo.Observaciones4 = .Item("ObservacionesDET4").ToString.Trim
                            detInfo.Observaciones5 = .Item("ObservacionesDET5").ToString.Trim
                            detInfo.Observaciones6 = .Item("ObservacionesDET6").ToString.Trim
                            detInfo.Observaciones7 = .Item("ObservacionesDET7").ToString.Trim
                            detInfo.Observaciones8 = .Item("ObservacionesDET8").ToString.Trim
                            detInfo.Observaciones9 = .Item("ObservacionesDET9").ToString.Trim
                            detInfo.Observaciones10 = .Item("ObservacionesDET10").ToString.Trim

                            ' The ten numeric extras are assigned only when non-null, so a null
                            ' leaves the property at its initial value instead of forcing 0.
                            If Not IsDBNull(.Item("ExtraNumericoDET1")) Then
                                detInfo.ExtraNumerico1 = .Item("ExtraNumericoDET1")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET2")) Then
                                detInfo.ExtraNumerico2 = .Item("ExtraNumericoDET2")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET3")) Then
                                detInfo.ExtraNumerico3 = .Item("ExtraNumericoDET3")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET4")) Then
                                detInfo.ExtraNumerico4 = .Item("ExtraNumericoDET4")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET5")) Then
                                detInfo.ExtraNumerico5 = .Item("ExtraNumericoDET5")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET6")) Then
                                detInfo.ExtraNumerico6 = .Item("ExtraNumericoDET6")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET7")) Then
                                detInfo.ExtraNumerico7 = .Item("ExtraNumericoDET7")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET8")) Then
                                detInfo.ExtraNumerico8 = .Item("ExtraNumericoDET8")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET9")) Then
                                detInfo.ExtraNumerico9 = .Item("ExtraNumericoDET9")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET10")) Then
                                detInfo.ExtraNumerico10 = .Item("ExtraNumericoDET10")
                            End If
                            ' This column and the four after it are mapped only in this method;
                            ' objects built by GetOperacionDetail never have these properties set
                            ' from the database.
                            If Not IsDBNull(.Item("TipoIVATrasladado")) Then
                                detInfo.TipoIVATrasladado = .Item("TipoIVATrasladado")
                            End If
                            If Not IsDBNull(.Item("TipoIEPSTrasladado")) Then
                                detInfo.TipoIEPSTrasladado = .Item("TipoIEPSTrasladado")
                            End If

                            If Not IsDBNull(.Item("BaseGravada")) Then
                                detInfo.BaseGravada = .Item("BaseGravada")
                            End If

                            'Cambios para poder manejo el ISH
                            If Not IsDBNull(.Item("GeneraISH")) Then
                                detInfo.GeneraISH = .Item("GeneraISH")
                            End If

                            'Obtener el Objeto de Impuesto
                            If Not IsDBNull(.Item("ObjetoImpuesto")) Then
                                detInfo.ObjetoImp = .Item("ObjetoImpuesto")
                            End If

                            OperacionesDetail.Add(detInfo)
                        End With
                    Next
                End If
            End If
            ' The list is returned even when it is empty.
            Return OperacionesDetail
        Catch ex As Exception
            ' Any failure, such as a missing column or a value that will not convert, comes back
            ' to the caller as a plain Exception. Its message is the original message prefixed
            ' with "GetOperacionDetails: ", for example "GetOperacionDetails: " followed by the
            ' DataTable's text for a missing column, so callers can only catch it as Exception.
            Throw New Exception(String.Format("GetOperacionDetails: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Obtiene las partidas del doocumento dado
    ''' </summary>
    ''' <param name="TipoInfo">Elemento con el tipo de documento</param>
    ''' <param name="OperacionInfo">Elemento que contiene el documento a buscar</param>
    ''' <returns>List(Of CLS_OperacionDetalleInfo)</returns>
    ''' <remarks></remarks>
    Private Function GetOperacionDetail(TipoInfo As CLS_TipoComprobanteInfo, OperacionInfo As CLS_OperacionInfo) As List(Of CLS_OperacionDetalleInfo)
        ' The rows are loaded here instead of being passed in, so OperacionInfo.Serie must be set
        ' and this object's ConnectionString must reach the database that holds both the book
        ' table and the detail table.
        Dim resultado As List(Of CLS_OperacionDetalleInfo)
        Try
            Dim Year As String = OperacionInfo.FechaFactura.Year.ToString
            Dim Month As String = OperacionInfo.FechaFactura.Month.ToString.PadLeft(2, "0"c)
            Dim BookName As String = String.Format("{0}{1}{2}{3}", m_BookNamePrefix, CStr(CInt(TipoInfo.TipoCfd)), Year, Month)
            ' The helper gets this object's connection string, so the table lookup runs against
            ' the same database as the query that follows.
            Dim BookLogic As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' Detail rows are kept in a table chosen by the series' BookId, so operations from
            ' different books can sit in different tables; the returned name goes into the SQL
            ' text as it is.
            Dim tableName As String = BookLogic.GetDetailTableName(OperacionInfo.Serie.BookId)
            ' All columns are selected. The num_doc>0 condition together with the equality test
            ' means an operation Id of 0 or less returns no rows; for example, Id 57 produces
            ' "where (num_doc>0)and(num_doc=57)".
            Dim sSql As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", tableName, OperacionInfo.Id)
            ' The returned table is checked for Nothing below, so a Nothing result gives an empty
            ' list, not an error.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSql, ConnectionString)
            ' The list is created only after the query succeeds. If the query fails, the exception
            ' leaves through the Catch and the Return at the end is never reached.
            resultado = New List(Of CLS_OperacionDetalleInfo)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' This loop repeats the column mapping of GetOperacionDetails for the columns
                    ' both methods share, so a change to one mapping usually has to be made in
                    ' both methods.
                    For Each dr As DataRow In dt.Rows
                        With dr
                            Dim detInfo As New CLS_OperacionDetalleInfo
                            detInfo.Id = .Item("idDet")
                            ' There is no DBNull check here, but DBNull.ToString returns the empty
                            ' string, so a null key gives the same result as the explicit check in
                            ' GetOperacionDetails.
                            detInfo.Identificacion = .Item("ClaveProducto").ToString
                            ' IIf is an ordinary function, so both of its branches are evaluated
                            ' before the choice is made. Both branches only read the same column,
                            ' and a null Cantidad still ends up as 0.
                            detInfo.Cantidad = IIf(Not IsDBNull(.Item("Cantidad")), .Item("Cantidad"), 0)
                            detInfo.Unidades = .Item("Medida").ToString
                            detInfo.Descripcion = .Item("Descripcion").ToString
                            detInfo.ValorUnitario = IIf(Not IsDBNull(.Item("ValorUnitario")), .Item("ValorUnitario"), 0)
                            detInfo.Importe = IIf(Not IsDBNull(.Item("Importe")), .Item("Importe"), 0)
                            detInfo.Observaciones = .Item("ObservacionesDET").ToString.Trim
                            ' The same rule as in GetOperacionDetails applies: only a stored 1
                            ' sets the exclusion flag, and any other value leaves the property
                            ' unchanged.
                            If Not IsDBNull(.Item("ExcluirDelCFD")) Then
                                If .Item("ExcluirDelCFD") = 1 Then
                                    detInfo.ExcluirDelCFD = True
                                End If
                            End If
                            If Not IsDBNull(.Item("ExcluirDeImpresion")) Then
                                If .Item("ExcluirDeImpresion") = 1 Then
                                    detInfo.ExcluirDeImpresion = True
                                End If
                            End If
                            detInfo.Pedimento = .Item("Pedimento").ToString.Trim
                            detInfo.FhaPedimento = .Item("FhaPedimento").ToString.Trim
                            detInfo.AduanaPedimento = .Item("Aduana").ToString.Trim
                            detInfo.CuentaPredial = .Item("CuentaPredial").ToString.Trim
                            'IEPS
                            If Not IsDBNull(dr.Item("IepsImporteDET")) Then
                                detInfo.IepsImporte = dr.Item("IepsImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IepsPorcentajeDET")) Then
                                detInfo.IepsPorcentaje = dr.Item("IepsPorcentajeDET")
                            End If
                            'IVA
                            If Not IsDBNull(dr.Item("IvaImporteDET")) Then
                                detInfo.IvaImporte = dr.Item("IvaImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IvaPorcientoDET")) Then
                                detInfo.IvaPorciento = dr.Item("IvaPorcientoDET")
                            End If
                            'IepsRet
                            If Not IsDBNull(dr.Item("IepsRetImporteDET")) Then
                                detInfo.IepsRetImporte = dr.Item("IepsRetImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IepsRetPorcentajeDET")) Then
                                detInfo.IepsRetPorcentaje = dr.Item("IepsRetPorcentajeDET")
                            End If
                            'IVARet
                            If Not IsDBNull(dr.Item("IVARetImporteDET")) Then
                                detInfo.IVARetImporte = dr.Item("IVARetImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IVARetPorcentajeDET")) Then
                                detInfo.IVARetPorcentaje = dr.Item("IVARetPorcentajeDET")
                            End If
                            'IsrRet
                            If Not IsDBNull(dr.Item("IsrRetImporteDET")) Then
                                detInfo.ISRRetImporte = dr.Item("IsrRetImporteDET")
                            End If
                            If Not IsDBNull(dr.Item("IsrRetPorcentajeDET")) Then
                                detInfo.ISRRetPorcentaje = dr.Item("IsrRetPorcentajeDET")
                            End If
                            If Not IsDBNull(dr.Item("ClaveProdServ")) Then
                                detInfo.ClaveProdServ = dr.Item("ClaveProdServ")
                            End If
                            If Not IsDBNull(dr.Item("ClaveUnidad")) Then
                                detInfo.ClaveUnidad = dr.Item("ClaveUnidad")
                            End If
                            'Descuento
                            If Not IsDBNull(dr.Item("DescuentoDET")) Then
                                detInfo.DescuentoImporte = dr.Item("DescuentoDET")
                            End If
                            ' A null observation becomes the empty string, but each of these
                            ' columns must be present in the selected table.
                            detInfo.Observaciones2 = .Item("ObservacionesDET2").ToString.Trim
                            detInfo.Observaciones3 = .Item("ObservacionesDET3").ToString.Trim
                            detInfo.Observaciones4 = .Item("ObservacionesDET4").ToString.Trim
                            detInfo.Observaciones5 = .Item("ObservacionesDET5").ToString.Trim
                            detInfo.Observaciones6 = .Item("ObservacionesDET6").ToString.Trim
                            detInfo.Observaciones7 = .Item("ObservacionesDET7").ToString.Trim
                            detInfo.Observaciones8 = .Item("ObservacionesDET8").ToString.Trim
                            detInfo.Observaciones9 = .Item("ObservacionesDET9").ToString.Trim
                            detInfo.Observaciones10 = .Item("ObservacionesDET10").ToString.Trim

                            ' The numeric extras are copied only when non-null, the same as in
                            ' GetOperacionDetails.
                            If Not IsDBNull(.Item("ExtraNumericoDET1")) Then
                                detInfo.ExtraNumerico1 = .Item("ExtraNumericoDET1")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET2")) Then
                                detInfo.ExtraNumerico2 = .Item("ExtraNumericoDET2")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET3")) Then
                                detInfo.ExtraNumerico3 = .Item("ExtraNumericoDET3")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET4")) Then
                                detInfo.ExtraNumerico4 = .Item("ExtraNumericoDET4")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET5")) Then
                                detInfo.ExtraNumerico5 = .Item("ExtraNumericoDET5")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET6")) Then
                                detInfo.ExtraNumerico6 = .Item("ExtraNumericoDET6")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET7")) Then
                                detInfo.ExtraNumerico7 = .Item("ExtraNumericoDET7")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET8")) Then
                                detInfo.ExtraNumerico8 = .Item("ExtraNumericoDET8")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET9")) Then
                                detInfo.ExtraNumerico9 = .Item("ExtraNumericoDET9")
                            End If
                            If Not IsDBNull(.Item("ExtraNumericoDET10")) Then
                                detInfo.ExtraNumerico10 = .Item("ExtraNumericoDET10")
                            End If
                            ' Each row adds exactly one object, so the list keeps the row order
                            ' the query returns.
                            resultado.Add(detInfo)
                        End With
                    Next
                End If
            End If
        Catch ex As Exception
            ' The caught exception is thrown on unchanged, with no "GetOperacionDetails: "-style
            ' prefix on its message, so callers see the original exception type and message.
            Throw ex
        End Try
        ' The result is an empty list when the table is Nothing or the query matched no rows.
        Return resultado
    End Function

#End Region

End Class
