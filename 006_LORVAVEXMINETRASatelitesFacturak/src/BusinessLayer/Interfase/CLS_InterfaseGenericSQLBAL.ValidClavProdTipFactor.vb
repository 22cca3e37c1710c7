' Sets the transferred IVA or IEPS factor type on each operation detail line from a product
' mapping table, and does so only when the TipoFactorProducto book exists. Each line's
' ClaveProdServ selects the first mapping row, and that row's TipoImpuesto code chooses which of
' the two detail fields to overwrite.
Imports ADODB
Imports LORVAVEX.MINETRA.CoreFoundation.Cryptography
Imports ClosedXML
Imports SpreadsheetGear
Imports CFDI_TIMBRADO = LORVAVEX.CFDI.Timbrado

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        Private Sub ValidClavProdAndTipFactor(ByVal m_OperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo)
            Try
                Dim TipoFactorProductoDAL As New DataLayer.CLS_TipoFactorProducto_DAL
                Dim clsBook As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim dt As DataTable = Nothing
                ' If the book is absent, dt stays Nothing and no detail is changed.
                If clsBook.ChkifBookExists("TipoFactorProducto") Then dt = TipoFactorProductoDAL.ValidClavProdAndTipFactor()
                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        For Each Det As CLS_OperacionDetalleInfo In m_OperationInfo.Detalle
                            ' Only the first match is used; a key matching no row leaves that
                            ' detail untouched.
                            Dim foundRows() = dt.Select(String.Format("ClaveProdServ='{0}'", Det.ClaveProdServ))
                            If foundRows.Length > 0 Then
                                If foundRows(0)("TipoImpuesto") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(foundRows(0)("TipoImpuesto").ToString()) Then
                                    ' Stays empty unless TipoFactor is numeric from 1 to 3. For
                                    ' example, "2" yields "2", but "4" or "x" yields "", and that
                                    ' empty value still overwrites the chosen field.
                                    Dim tipImp As String = ""
                                    If foundRows(0)("TipoFactor") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(foundRows(0)("TipoFactor").ToString()) AndAlso IsNumeric(foundRows(0)("TipoFactor").ToString().Trim()) Then
                                        Dim tipoFactor As Int32 = Convert.ToInt32(foundRows(0)("TipoFactor").ToString().Trim())
                                        If tipoFactor >= 1 AndAlso tipoFactor <= 3 Then tipImp = tipoFactor
                                    End If
                                    ' "02" writes the IVA field and "03" the IEPS field; any other
                                    ' code leaves the detail unchanged.
                                    Select Case foundRows(0)("TipoImpuesto").ToString()
                                        Case "02"
                                            Det.TipoIVATrasladado = tipImp
                                        Case "03"
                                            Det.TipoIEPSTrasladado = tipImp
                                    End Select
                                End If
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Only the message is carried into the rethrown exception.
                Throw New Exception(ex.Message)
            End Try
        End Sub

    End Class
End Namespace
