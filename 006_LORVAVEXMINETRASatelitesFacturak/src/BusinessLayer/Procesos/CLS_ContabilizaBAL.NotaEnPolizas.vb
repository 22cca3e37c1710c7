' Builds and checks accounting journal lines (CLS_PolizaInfo) for credit notes and their
' cancellations. InsertaMovto_NotaAbono turns a note row into journal lines: one per related
' invoice, or a single line when none is related. Issued notes post as credits and cancelled notes
' as charges. Inserta_Ajuste produces one balancing line from the totals of such a list. The two
' ValidaExiste methods look up existing ePoliza headers through the ExisteNotaDeCredito lookups
' and write any folio they find back into the note document. They also reject dates earlier than
' the instance's MesProceso/AnioProceso, returning an empty string when neither conflict is found.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Operaciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Operaciones
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer.Procesos

    Partial Public Class CLS_ContabilizaBAL

        ''' <summary>
        ''' Builds a single balancing line on cuenta_Ajuste that offsets the net difference between
        ''' the charges and credits already in Movtos. The line gets folio 0 and movement 1, and the
        ''' caller decides where to add it.
        ''' </summary>
        Public Function Inserta_Ajuste(StatusFactura As String,
                                       rowFactura As DataRow,
                                       cuenta_Ajuste As String,
                                       FhaPoliza As Date,
                                       Movtos As List(Of CLS_PolizaInfo))
            Try
                Dim poliza As New CLS_PolizaInfo
                With poliza
                    .CveBusqueda1 = "FAC"
                    .CveBusqueda2 = "FAC"
                    .Estatus = "P"
                    .CveCtaContable = cuenta_Ajuste
                    .CveDepartamento = "50"
                    .EstatusDet = 0
                    Dim cuentaBAL As New CLS_CuentaContableBAL
                    Dim cuenta As CLS_CuentaContableInfo = cuentaBAL.GetCuentaInfo(cuenta_Ajuste)
                    .DescripCuenta = cuenta.Descripcion
                    ' The reference text is built from the invoice's series, folio number and
                    ' trade name, then passed through StringLimit with a limit of 150.
                    .ReferenciaMovto = StringLimit("AJUSTE FRONT FAC/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                    .FechaPoliza = FhaPoliza
                    .FechaMovto = Now
                    .FechaDocumento = CDate(rowFactura("InvoiceDate"))
                    ' A cancelled invoice switches both search keys to CAN and takes its poliza
                    ' date from CancelledOn instead of FhaPoliza.
                    If StatusFactura = "C" Then
                        .CveBusqueda1 = "CAN"
                        .CveBusqueda2 = "CAN"
                        .FechaPoliza = CDate(rowFactura("CancelledOn"))
                    End If

                    .FolioPoliza = 0
                    .NumPoliza = rowFactura("FolioNumber")
                    ' IdCapturaContable is instance state, so every line built by this object
                    ' carries the same capture id.
                    .IdCapturaContable = IdCapturaContable
                    .NumMovimiento = 1
                    'Ver si hay que ajustar
                    Dim cargo_Movtos, credito_Movtos As Double
                    ' Summing both sides of Movtos gives the net imbalance. The adjustment goes on
                    ' the opposite side so that the list plus this line nets to zero.
                    cargo_Movtos = 0 : credito_Movtos = 0
                    For Each m In Movtos
                        cargo_Movtos += m.Cargo
                        credito_Movtos += m.Credito
                    Next
                    ' For example, charges totalling 1000.50 against credits of 990.25 give Cargo
                    ' 0 and Credito 10.25. When the totals are equal, the Else branch runs and
                    ' both sides end up 0.
                    If cargo_Movtos > credito_Movtos Then
                        .Cargo = 0
                        .Credito = cargo_Movtos - credito_Movtos
                    Else
                        .Cargo = credito_Movtos - cargo_Movtos
                        .Credito = 0
                    End If
                    ' Rounding happens after the subtraction, so small floating-point residues
                    ' left from the summed Double values are reduced to two decimals.
                    .Cargo = Math.Round(.Cargo, 2)
                    .Credito = Math.Round(.Credito, 2)
                    .NumReferencia = 0
                    .ReferPoliza = ""
                    ' The process month and year are read after the cancellation override above,
                    ' so a cancelled invoice is posted to the period of its cancellation date.
                    .MesProceso = .FechaPoliza.Month
                    .AnioProceso = .FechaPoliza.Year
                End With
                Return poliza
            Catch ex As Exception
                Throw New Exception("inserta_Ajuste: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty string when the credit note has no existing ePoliza posting and its
        ''' date is not before the process period; otherwise it returns a message describing the
        ''' conflict. The note's header is expected in dtEnc row 0.
        ''' </summary>
        Private Function ValidaExiste_NotaEnPolizas(NotaBookDocument As CLS_Book_Document) As String
            Dim result As String = ""
            Try
                Dim rowNotaCredito As DataRow = NotaBookDocument.dtEnc.Rows(0)

                ' The lookup filters on the note's FolioNumber as NumReferencia with CveBusqueda1
                ' FAC, and only the first matching header is used.
                Dim rowNotaEnPolizas As DataRow = ExisteNotaDeCreditoEnPolizas(rowNotaCredito.Item("FolioNumber"))
                If rowNotaEnPolizas IsNot Nothing Then
                    Dim numpoliza As String = rowNotaEnPolizas.Item("NumPoliza").ToString.Trim
                    Dim mes = rowNotaEnPolizas.Item("MesProceso").ToString.Trim
                    Dim folio = rowNotaEnPolizas.Item("FolioPoliza").ToString.Trim
                    result = "Nota de Crédito ya existe en la Póliza: " & numpoliza & " en el Mes: " & mes & " Folio: " & folio

                    ' When the note does not yet record the folio of the poliza that was found,
                    ' the folio is written back and the document is saved. This side effect
                    ' happens even though the method still reports the note as already posted.
                    If String.IsNullOrEmpty(rowNotaCredito.Item("cxcFolioPoliza").ToString.Trim) Then
                        NotaBookDocument.dtEnc.Rows(0).Item("cxcFolioPoliza") = folio
                        NotaBookDocument.Save()
                    End If

                    Return result
                Else
                    'validamos que la fecha del documento no sea de otro periodo
                    Dim fecha_poliza As Date = rowNotaCredito.Item("InvoiceDate")
                    Dim periodo, anio As Integer
                    periodo = Month(fecha_poliza)
                    anio = Year(fecha_poliza)
                    ' Only dates before day 1 of the process month are rejected. With MesProceso
                    ' 5, an InvoiceDate in month 4 of AnioProceso fails, while one in month 6 of
                    ' the same year passes.
                    If DateTime.Compare(fecha_poliza, New Date(AnioProceso, MesProceso, 1)) < 0 Then
                        result = "Fecha de la Nota de Crédito es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:" & MesProceso & " y Anio: " & AnioProceso & " )"
                        Return result
                    End If
                End If

                Return result
            Catch ex As Exception
                ' Any failure, including a missing row 0 or a DBNull date, is rethrown with the
                ' method name prefixed to the message.
                Throw New Exception(String.Format("ValidaExiste_NotaEnPolizas: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Finds the first ePoliza header whose NumReferencia equals the given folio, with movement
        ''' type D and search key FAC. It returns Nothing when there is no match.
        ''' </summary>
        Public Shared Function ExisteNotaDeCreditoEnPolizas(FolioFactura As String) As DataRow
            Dim rowExistePoliza As DataRow = Nothing
            Try
                ' A Nothing folio becomes an empty string, and single quotes are doubled so that
                ' the value stays inside the quoted literal of the filter.
                Dim strCondicion As String = String.Format("NumReferencia='{0}' AND TipoMovimiento = 'D' AND CveBusqueda1 = 'FAC'", If(FolioFactura, "").Replace("'", "''"))
                Dim bookDts As New CLS_BookDataset("ePoliza", strCondicion)
                'carga poliza
                If bookDts.HeaderTable IsNot Nothing AndAlso bookDts.HeaderTable.Rows.Count > 0 Then
                    rowExistePoliza = bookDts.HeaderTable.Rows(0)
                End If
                Return rowExistePoliza
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty string when the cancellation of the credit note can be posted;
        ''' otherwise it returns a message. It checks three things in turn: a folio already stored
        ''' on the note, an existing CAN poliza, and whether CancelledOnSAT falls before the process
        ''' period.
        ''' </summary>
        Private Function ValidaExisteCancelacionDeNotaEnPolizas(NotaBookDocument As CLS_Book_Document) As String
            Dim result As String = ""
            Try
                Dim rowNotaCredito As DataRow = NotaBookDocument.dtEnc.Rows(0)
                Dim FolioPolizaCanc As String = rowNotaCredito.Item("cxcFolioPolizaCanc").ToString.Trim
                ' The comparison is done between strings, so a stored folio that sorts after "0"
                ' is treated as already posted. An empty value or "0" continues to the lookup.
                If FolioPolizaCanc > "0" Then
                    result = "Cancelación ya existe en la Póliza: " & FolioPolizaCanc
                    Return result
                End If


                Dim FolioFactura As String = rowNotaCredito.Item("FolioNumber")
                ' The note's FolioNumber is searched as NumReferencia among CAN headers of type D.
                Dim rowNotaEnPolizas As DataRow = ExisteNotaDeCreditoCanceladaEnPolizas(FolioFactura)
                If rowNotaEnPolizas IsNot Nothing Then
                    Dim numpoliza As String = rowNotaEnPolizas.Item("NumPoliza").ToString.Trim
                    Dim mes = rowNotaEnPolizas.Item("MesProceso").ToString.Trim
                    Dim folio = rowNotaEnPolizas.Item("FolioPoliza").ToString.Trim
                    result = "Cancelación ya existe en la Póliza: " & numpoliza & " en el Mes: " & mes & " Folio: " & folio

                    ' By this point FolioPolizaCanc is either empty or sorted no higher than "0",
                    ' and only the empty case receives the found folio and is saved.
                    If String.IsNullOrEmpty(FolioPolizaCanc) Then
                        NotaBookDocument.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = folio
                        NotaBookDocument.Save()
                    End If

                    Return result
                Else
                    'validamos que la fecha del documento no sea de otro periodo
                    Dim fecha_poliza As Date = rowNotaCredito.Item("CancelledOnSAT")
                    Dim periodo, anio As Integer
                    periodo = Month(fecha_poliza)
                    anio = Year(fecha_poliza)
                    ' This uses the same period rule as the issue check, applied to the SAT
                    ' cancellation date. A CancelledOnSAT before day 1 of MesProceso/AnioProceso
                    ' is rejected.
                    If DateTime.Compare(fecha_poliza, New Date(AnioProceso, MesProceso, 1)) < 0 Then
                        result = "Fecha de la Cancelación es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:" & MesProceso & " y Anio: " & AnioProceso & " )"
                        Return result
                    End If
                End If

                Return result
            Catch ex As Exception
                Throw New Exception(String.Format("ValidaExiste_CancelacionDeNotaEnPolizas: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Finds the first ePoliza header for a cancellation (CveBusqueda1 CAN, TipoMovimiento D)
        ''' whose NumReferencia matches the folio. It returns Nothing when none is found.
        ''' </summary>
        Public Function ExisteNotaDeCreditoCanceladaEnPolizas(FolioFactura As String) As DataRow
            Dim rowExistePoliza As DataRow = Nothing
            Try
                Dim numFolio As Long
                Dim folioCondicion As String
                ' A folio that parses as Long goes into the filter unquoted as a number, so
                ' "00123" becomes 123. Anything else is quoted, with its single quotes doubled.
                If Long.TryParse(FolioFactura, numFolio) Then
                    folioCondicion = numFolio.ToString()
                Else
                    folioCondicion = "'" & If(FolioFactura, "").Replace("'", "''") & "'"
                End If
                Dim strCondicion As String = String.Format("NumReferencia={0} AND CveBusqueda1 = 'CAN' AND TipoMovimiento = 'D'", folioCondicion)
                Dim bookDts As New CLS_BookDataset("ePoliza", strCondicion)
                'carga poliza
                If bookDts.HeaderTable IsNot Nothing AndAlso bookDts.HeaderTable.Rows.Count > 0 Then
                    rowExistePoliza = bookDts.HeaderTable.Rows(0)
                End If
                Return rowExistePoliza
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Builds the journal lines for a credit note on CveCtaContable, with nextPolizaFolio as
        ''' the folio of every line. A cancelled note ("C") gets CAN keys, a CancelledOnSAT poliza
        ''' date and the amount on the charge side instead of the credit side.
        ''' </summary>
        Private Function InsertaMovto_NotaAbono(TipoMovto As String,
                                                StatusNotaCredito As String,
                                                rowFactura As DataRow,
                                                CveCtaContable As String,
                                                nextPolizaFolio As Integer) As List(Of CLS_PolizaInfo)
            Try
                Dim docBAL As New CLS_ComprobanteBAL
                Dim result As New DataTable
                Dim listMovtos As New List(Of CLS_PolizaInfo)
                ' The related documents are read by the note's CVE_BLOQ and NUM_DOC. Their
                ' presence decides between one line per related invoice and a single line for the
                ' whole note.
                result = docBAL.GetDocumentoRelacionTable(rowFactura("CVE_BLOQ"), rowFactura("NUM_DOC"))
                If result IsNot Nothing AndAlso result.Rows.Count > 0 Then
                    ' Each related invoice yields its own line for its Monto. The line's
                    ' NumReferencia and SerieReferencia point at that invoice's folio, not at the
                    ' note's.
                    For Each rowDocRel As DataRow In result.Rows
                        Dim poliza As New CLS_PolizaInfo
                        With poliza
                            .CveBusqueda1 = "FAC"
                            .CveBusqueda2 = "FAC"
                            If StatusNotaCredito = "C" Then
                                .CveBusqueda1 = "CAN"
                                .CveBusqueda2 = "CAN"
                            End If
                            .Estatus = "P"
                            .CveCtaContable = CveCtaContable
                            .CveDepartamento = "50"
                            .EstatusDet = 0
                            Dim cuentaBAL As New CLS_CuentaContableBAL
                            Dim cuenta As CLS_CuentaContableInfo = cuentaBAL.GetCuentaInfo(CveCtaContable)
                            .DescripCuenta = cuenta.Descripcion
                            .ReferenciaMovto = StringLimit("NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial") & " Factura:  " & rowDocRel("FolioSeries") & rowDocRel("FolioNumber"), 150, Nothing)
                            If StatusNotaCredito = "C" Then
                                .ReferenciaMovto = StringLimit("CANCELA NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial") & " Factura: " & rowDocRel("FolioSeries") & rowDocRel("FolioNumber"), 150, Nothing)
                            End If
                            ' For cancellations the poliza date comes from CancelledOnSAT.
                            ' MesProceso and AnioProceso further down are still taken from
                            ' FechaTimbrado in both statuses.
                            .FechaPoliza = CDate(rowFactura("FechaTimbrado"))
                            If StatusNotaCredito = "C" Then
                                .FechaPoliza = CDate(rowFactura("CancelledOnSAT"))
                            End If
                            .FechaMovto = Now
                            .FechaDocumento = CDate(rowFactura("InvoiceDate"))
                            .FolioPoliza = nextPolizaFolio
                            .NumPoliza = rowFactura("FolioNumber")
                            .SerieReferencia = rowDocRel.Item("FolioSeries")
                            .IdCapturaContable = IdCapturaContable
                            .NumMovimiento = 1
                            ' An issued note credits the account for the related amount, and a
                            ' cancellation charges the same amount back.
                            If StatusNotaCredito <> "C" Then
                                .Cargo = 0
                                .Credito = Math.Round(rowDocRel("Monto"), 2)
                            Else
                                .Cargo = Math.Round(rowDocRel("Monto"), 2)
                                .Credito = 0
                            End If
                            .NumReferencia = rowDocRel("FolioNumber")
                            .ReferPoliza = ""
                            .MesProceso = Month(CDate(rowFactura("FechaTimbrado")))
                            .AnioProceso = Year(CDate(rowFactura("FechaTimbrado")))
                            .UUIDxml = rowFactura("UUID").ToString.Trim
                        End With
                        listMovtos.Add(poliza)
                    Next
                Else
                    ' With no related documents, a single line carries the note's whole
                    ' TotalAPagar, referenced by the note's own series.
                    Dim poliza As New CLS_PolizaInfo
                    With poliza
                        .CveBusqueda1 = "FAC"
                        .CveBusqueda2 = "FAC"
                        If StatusNotaCredito = "C" Then
                            .CveBusqueda1 = "CAN"
                            .CveBusqueda2 = "CAN"
                        End If
                        .Estatus = "P"
                        .CveCtaContable = CveCtaContable
                        .CveDepartamento = "50"
                        .EstatusDet = 0
                        Dim cuentaBAL As New CLS_CuentaContableBAL

                        If ConfigGralCxCInfo Is Nothing Or (ConfigGralCxCInfo IsNot Nothing AndAlso ConfigGralCxCInfo.Id <= 0) Then
                            ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
                        End If

                        ' The description on this line comes from CveCtaContable, the account
                        ' posted.
                        Dim cuenta As CLS_CuentaContableInfo = cuentaBAL.GetCuentaInfo(CveCtaContable)
                        .DescripCuenta = cuenta.Descripcion
                        .ReferenciaMovto = StringLimit("NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & " " & rowFactura("NombreComercial"), 150, Nothing)
                        If StatusNotaCredito = "C" Then
                            .ReferenciaMovto = StringLimit("CANCELA NOTA/" & rowFactura("FolioSerie") & rowFactura("FolioNumber") & rowFactura("NombreComercial"), 150, Nothing)
                        End If
                        .FechaPoliza = CDate(rowFactura("FechaTimbrado"))
                        If StatusNotaCredito = "C" Then
                            .FechaPoliza = CDate(rowFactura("CancelledOnSAT"))
                        End If
                        .FechaMovto = Now
                        .FechaDocumento = CDate(rowFactura("InvoiceDate"))

                        .FolioPoliza = nextPolizaFolio
                        .NumPoliza = rowFactura("FolioNumber")
                        .SerieReferencia = rowFactura("FolioSerie")
                        .IdCapturaContable = IdCapturaContable
                        .NumMovimiento = 1
                        ' The same sign rule as in the per-invoice branch applies here: the amount
                        ' is a credit when the note is issued and a charge when it is cancelled.
                        If StatusNotaCredito <> "C" Then
                            .Cargo = 0
                            .Credito = Math.Round(rowFactura("TotalAPagar"), 2)
                        Else
                            .Cargo = Math.Round(rowFactura("TotalAPagar"), 2)
                            .Credito = 0
                        End If
                        'Revisando el Log de Proceso se aclaro que en NC relacionadas a factura tiene como 
                        'referencia y num factura en poliza los relacionados
                        If Not IsDBNull(rowFactura("UUIDCFDIRelacionado")) Then
                            ' When the note names a related CFDI by UUID and that UUID resolves to
                            ' a folio, the line references that invoice's folio. An empty or
                            ' unresolved lookup falls back to the note's own FolioNumber.
                            Dim folio As String = New CLS_ComprobanteBAL().GetFolioxUUID(rowFactura("UUIDCFDIRelacionado").ToString.Trim)
                            If Not String.IsNullOrEmpty(folio) Then
                                .NumReferencia = folio
                            Else
                                .NumReferencia = rowFactura("FolioNumber")
                            End If
                        Else
                            .NumReferencia = rowFactura("FolioNumber")
                        End If
                        .ReferPoliza = ""
                        .MesProceso = Month(CDate(rowFactura("FechaTimbrado")))
                        .AnioProceso = Year(CDate(rowFactura("FechaTimbrado")))
                        .UUIDxml = rowFactura("UUID").ToString.Trim
                    End With
                    listMovtos.Add(poliza)
                End If
                ' The list always holds at least one line when no exception occurs.
                Return listMovtos
            Catch ex As Exception
                ' Failures from the document lookup, the account lookup or a DBNull date
                ' conversion all surface here, with the method name prefixed to the message.
                Throw New Exception(String.Format("insertaMovto_NotaAbono:   {0}", ex.Message))
            End Try
        End Function


    End Class
End Namespace
