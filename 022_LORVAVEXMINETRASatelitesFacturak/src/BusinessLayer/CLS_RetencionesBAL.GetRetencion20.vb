' Builds a version 2.0 withholding document entity for one folio by reading book datasets and
' copying their column values into CFDLib entity objects. The header book named by m_BookName
' supplies the identification, receiver, period and totals. Separate books, each filtered by the
' folio on its own key column, supply the withheld-tax lines and eleven kinds of complement. Every
' column read uses the same guard: a DBNull value is replaced by a fixed default. Many complement
' amounts default to Decimal.MinValue, and each complement section tests one chosen field against
' its default to decide whether to keep the entity. Kept complements are appended to one shared
' list in the order the books are queried.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Cancelacion
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.Data.SqlClient
Imports CFDLib.Entities.Retenciones.Complemento

Imports CFDlibSerializer.Entities.Regenerar

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL

#Region "Metodos"
        ''' <summary>
        ''' Returns a filled entity when the header book has a row whose Num_doc equals folio.
        ''' Otherwise the entity holds only the Retenciones object, with FechaExp and Version set,
        ''' and Emisor, Receptor, Periodo, Totales and Complementos are left unassigned. It never
        ''' returns Nothing. For folio 42 the header filter text is Num_doc = 42, and each detail
        ''' filter is built the same way with its own column name.
        ''' </summary>
        Public Function GetRetencion20(ByVal folio As Integer) As CFDLib.Entities.Retenciones.RetencionesEntity
            ' The entity starts empty, and each part below is assigned only on the paths that
            ' build it.
            Dim retEnt As New CFDLib.Entities.Retenciones.RetencionesEntity()

            ' Retenciones is created before the header lookup, so a folio with no header row still
            ' yields an object whose FechaExp and Version can be read.
            retEnt.Retenciones = New CFDLib.Entities.Retenciones.BaseRetencionEntity()
            ' FechaExp is the time of this call, not a value stored with the document, so two
            ' calls for the same folio give different timestamps.
            retEnt.Retenciones.FechaExp = DateTime.Now
            ' Version is fixed to 2.0 for every folio, whatever version columns the books hold.
            retEnt.Retenciones.Version = "2.0"

            '  DATOS DE IDENTIFICACION DEL COMPROBANTE --------------------------------
            Dim book As New CLS_BookDataset(m_BookName, String.Format("Num_doc = {0}", folio))

            ' Only the first header row is read, so any further rows matched by the Num_doc filter
            ' are ignored. When the table is missing or empty, every later section is skipped,
            ' including all withheld-tax and complement books.
            If Not book.HeaderTable Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                ' Id takes the requested folio rather than a column value, so it matches the
                ' filter even when the row's Folio column holds something else.
                retEnt.Retenciones.Id = folio
                '----------------------------------------------------------
                Dim _bok As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                ' The book definition for m_BookName is loaded separately from the dataset above,
                ' and only its Id is used, copied into BookId.
                Dim BE As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = _bok.GetBook(m_BookName)

                retEnt.Retenciones.BookId = BE.Id
                ' Each header field uses the same guard. A DBNull column is replaced by a default
                ' (String.Empty for text, 0 for numbers); otherwise the raw column value is
                ' assigned and converted to the property's type on assignment.
                retEnt.Retenciones.CveRetenc = If(book.HeaderTable.Rows(0)("CveRet") IsNot DBNull.Value, book.HeaderTable.Rows(0)("CveRet"), String.Empty)
                retEnt.Retenciones.DescRetenc = If(book.HeaderTable.Rows(0)("Descr") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Descr"), String.Empty)
                retEnt.Retenciones.Serie = If(book.HeaderTable.Rows(0)("serie") IsNot DBNull.Value, book.HeaderTable.Rows(0)("serie"), String.Empty)
                ' FolioInt falls back to 0 when the Folio column is null, so a zero here cannot be
                ' told apart from a stored folio of zero.
                retEnt.Retenciones.FolioInt = If(book.HeaderTable.Rows(0)("Folio") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Folio"), 0)

                ' IsCancelled and IsGenerated fall back to 0 when null, which the property
                ' receives as its zero or false value. IIf evaluates both branches, which here
                ' only re-reads the same column.
                retEnt.Retenciones.IsCancelled = IIf(book.HeaderTable.Rows(0)("isCancelled") IsNot DBNull.Value, book.HeaderTable.Rows(0)("isCancelled"), 0)

                retEnt.Retenciones.IsGenerated = IIf(book.HeaderTable.Rows(0)("isGenerated") IsNot DBNull.Value, book.HeaderTable.Rows(0)("isGenerated"), 0)
                ' The UUID, certificate, seal, XML and SAT fields are copied as stored. Any of
                ' them that the row leaves null becomes String.Empty, so callers see an empty
                ' string rather than Nothing.
                retEnt.Retenciones.UUID = IIf(book.HeaderTable.Rows(0)("uuid") IsNot DBNull.Value, book.HeaderTable.Rows(0)("uuid"), String.Empty)
                retEnt.Retenciones.Cert = IIf(book.HeaderTable.Rows(0)("Cert") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Cert"), String.Empty)
                retEnt.Retenciones.NumCert = IIf(book.HeaderTable.Rows(0)("NumCert") IsNot DBNull.Value, book.HeaderTable.Rows(0)("NumCert"), String.Empty)
                retEnt.Retenciones.Sello = IIf(book.HeaderTable.Rows(0)("Sello") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Sello"), String.Empty)
                retEnt.Retenciones.XML = IIf(book.HeaderTable.Rows(0)("xml") IsNot DBNull.Value, book.HeaderTable.Rows(0)("xml"), String.Empty)
                retEnt.Retenciones.CertificadoSAT = IIf(book.HeaderTable.Rows(0)("CertSAT") IsNot DBNull.Value, book.HeaderTable.Rows(0)("CertSAT"), String.Empty)
                retEnt.Retenciones.SelloSAT = IIf(book.HeaderTable.Rows(0)("SelloSAT") IsNot DBNull.Value, book.HeaderTable.Rows(0)("SelloSAT"), String.Empty)

                ' CveDescripción is read from the CveDescript column with the same empty-string
                ' default.
                retEnt.Retenciones.CveDescripción = IIf(book.HeaderTable.Rows(0)("CveDescript") IsNot DBNull.Value, book.HeaderTable.Rows(0)("CveDescript"), String.Empty)

                '   DATOS DEL EMISOR ------------------------------------------------------
                retEnt.Emisor = New CFDLib.Entities.Retenciones.EmisorEntity()
                With retEnt.Emisor
                End With


                ' The receiver's nationality decides which of the two receiver shapes is filled.
                ' Email is copied regardless of that choice.
                retEnt.Receptor = New CFDLib.Entities.Retenciones.ReceptorEntity()
                retEnt.Receptor.Nacionalidad = If(book.HeaderTable.Rows(0)("NacionalidadRec") IsNot DBNull.Value, book.HeaderTable.Rows(0)("NacionalidadRec"), String.Empty)
                retEnt.Receptor.eMail = If(book.HeaderTable.Rows(0)("email") IsNot DBNull.Value, book.HeaderTable.Rows(0)("email"), String.Empty)
                ' The text is uppercased and trimmed before comparison, so values such as
                ' nacional, or NACIONAL with surrounding spaces, select the national branch. Any
                ' other text, including the empty string a null NacionalidadRec produces, falls to
                ' the foreign branch.
                If String.Equals(retEnt.Receptor.Nacionalidad.ToUpper().Trim(), "NACIONAL") Then
                    ' The national receiver takes CURP, name, RFC and fiscal address from the
                    ' header row, each defaulting to String.Empty when null.
                    retEnt.Receptor.Nacional = New CFDLib.Entities.Retenciones.RNacionalEntity() With {
                        .CURPR = If(book.HeaderTable.Rows(0)("CurpReceptor") IsNot DBNull.Value, book.HeaderTable.Rows(0)("CurpReceptor"), String.Empty),
                        .NomDenRazSocR = If(book.HeaderTable.Rows(0)("RaznSocialRecep") IsNot DBNull.Value, book.HeaderTable.Rows(0)("RaznSocialRecep"), String.Empty),
                        .RFCRecep = If(book.HeaderTable.Rows(0)("RFCReceptor") IsNot DBNull.Value, book.HeaderTable.Rows(0)("RFCReceptor"), String.Empty),
                        .DomicilioFiscalR = If(book.HeaderTable.Rows(0)("DomicilioFiscalR") IsNot DBNull.Value, book.HeaderTable.Rows(0)("DomicilioFiscalR"), String.Empty)
                    }
                Else
                    ' Setting Nacional to Nothing explicitly is what sends the next test into
                    ' building the foreign receiver.
                    retEnt.Receptor.Nacional = Nothing
                End If

                ' Both receiver parts come from the same nationality decision, so exactly one of
                ' Nacional and Extranjero ends up non-null and the receiver never carries both.
                If retEnt.Receptor.Nacional IsNot Nothing Then
                    retEnt.Receptor.Extranjero = Nothing
                Else
                    ' The foreign receiver shares the RaznSocialRecep name column with the
                    ' national one and adds the tax registration number from Registrodeident.
                    retEnt.Receptor.Extranjero = New CFDLib.Entities.Retenciones.RExtranjeroEntity() With {
                        .NomDenRazSocR = If(book.HeaderTable.Rows(0)("RaznSocialRecep") IsNot DBNull.Value, book.HeaderTable.Rows(0)("RaznSocialRecep"), String.Empty),
                        .NumRegIdTrib = If(book.HeaderTable.Rows(0)("Registrodeident") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Registrodeident"), String.Empty)
                    }
                End If


                ' The period is built whenever a header row exists, even when all its columns are
                ' null.
                retEnt.Periodo = New CFDLib.Entities.Retenciones.PeriodoEntity()
                With retEnt.Periodo
                    ' A null Ejercicio becomes 1, while the start and end month columns become
                    ' empty strings.
                    .Ejerc = If(book.HeaderTable.Rows(0)("Ejercicio") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Ejercicio"), 1)
                    .MesIniSAT = If(book.HeaderTable.Rows(0)("MesinicialSAT") IsNot DBNull.Value, book.HeaderTable.Rows(0)("MesinicialSAT"), "")
                    .MesFinSAT = If(book.HeaderTable.Rows(0)("MesFinalSAT") IsNot DBNull.Value, book.HeaderTable.Rows(0)("MesFinalSAT"), "")
                End With

                ' Header totals default to 0 when null. Most complement amounts further down
                ' default to Decimal.MinValue instead.
                retEnt.Totales = New CFDLib.Entities.Retenciones.TotalesEntity()
                With retEnt.Totales
                    .MontoTotExent = If(book.HeaderTable.Rows(0)("Montoexento") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Montoexento"), 0)
                    .MontoTotGrav = If(book.HeaderTable.Rows(0)("Montogravado") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Montogravado"), 0)

                    .MontoTotOperacion = If(book.HeaderTable.Rows(0)("Montototal") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Montototal"), 0)

                    .MontTotRet = If(book.HeaderTable.Rows(0)("Montototalreten") IsNot DBNull.Value, book.HeaderTable.Rows(0)("Montototalreten"), 0)
                    ' UtilidadBimestral and ISRCorrespondiente are read like the other totals and
                    ' hold 0 when the row leaves them null.
                    .UtilidadBimestral = If(book.HeaderTable.Rows(0)("UtilidadBimestral") IsNot DBNull.Value, book.HeaderTable.Rows(0)("UtilidadBimestral"), 0)

                    .ISRCorrespondiente = If(book.HeaderTable.Rows(0)("ISRCorrespondiente") IsNot DBNull.Value, book.HeaderTable.Rows(0)("ISRCorrespondiente"), 0)

                End With

                ' The book variable is cleared and then reassigned for each detail query, so every
                ' section below reads only the dataset loaded for it and never the header rows.
                book = Nothing
                '  DATOS IMPUESTOS RETENIDOS -----------------------------------------------
                book = New CLS_BookDataset(CLS_Retencion_ImpRetenidosBAL.BookName, String.Format("{0} = {1}", _
                                                                                                        "idRet", _
                                                                                                        folio))
                ' The withheld-tax book is filtered on idRet rather than the NoRetencin column
                ' most complement books use. For folio 42 the filter text is idRet = 42.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    ' The list is created only when at least one withheld-tax row exists. With no
                    ' rows, ImpuestosRetenidos is not assigned by this method.
                    retEnt.Totales.ImpuestosRetenidos = New List(Of CFDLib.Entities.Retenciones.ImpRetenidos)

                    ' Every row becomes one ImpRetenidos entry, in table order and with no
                    ' filtering, so a row whose columns are all null is still added with its
                    ' defaults.
                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim impR As New CFDLib.Entities.Retenciones.ImpRetenidos()
                        With impR
                            ' A null base becomes Decimal.MinValue, marking it as not supplied,
                            ' whereas a null withheld amount becomes 0.
                            .BaseRet = If(book.HeaderTable.Rows(i)("BaseImp") IsNot DBNull.Value, book.HeaderTable.Rows(i)("BaseImp"), Decimal.MinValue)
                            .Impuesto = If(book.HeaderTable.Rows(i)("Impuesto") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Impuesto"), String.Empty)
                            .MontoRet = If(book.HeaderTable.Rows(i)("montoRet") IsNot DBNull.Value, book.HeaderTable.Rows(i)("montoRet"), 0)
                            ' The payment type and tax code default to String.Empty when null.
                            .TipoPagoRetSAT = If(book.HeaderTable.Rows(i)("TipoPagoRetSAT") IsNot DBNull.Value, book.HeaderTable.Rows(i)("TipoPagoRetSAT"), String.Empty)
                        End With
                        retEnt.Totales.ImpuestosRetenidos.Add(impR)
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_EnajenaciondeAccionesBAL.BookName, String.Format("{0} = {1}", _
                                                                                                       "NoRetencin", _
                                                                                                       folio))
                ' Share-sale rows are matched on NoRetencin = folio, the key column shared by most
                ' complement books below.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    ' This first complement section always creates a new list when it has rows,
                    ' while later sections create one only if it is still Nothing. Complementos
                    ' therefore stays Nothing only when no complement book returns a row. It can
                    ' be empty when rows exist but none pass their checks.
                    retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim enajenacionDeAcciones As New CFDLib.Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity()
                        With enajenacionDeAcciones
                            .ContratoIntermediacion = If(book.HeaderTable.Rows(i)("ContratoInterme") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ContratoInterme"), String.Empty)
                            ' Gain and loss default to Decimal.MinValue, and the version defaults
                            ' to 1.0, when their columns are null.
                            .Ganancia = If(book.HeaderTable.Rows(i)("Ganancia") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Ganancia"), Decimal.MinValue)
                            .Perdida = If(book.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue)
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                        End With

                        ' A share-sale row is kept only when its intermediation contract is
                        ' non-empty. A null ContratoInterme becomes String.Empty and the row is
                        ' dropped.
                        If Not String.IsNullOrEmpty(enajenacionDeAcciones.ContratoIntermediacion) Then
                            retEnt.Complementos.Add(enajenacionDeAcciones)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_DividendosBAL.BookName, String.Format("{0} = {1}", _
                                                                                    "NoRetencin", _
                                                                                    folio))
                ' Dividend rows are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    ' Each later complement section creates the shared list only if no earlier
                    ' section did, so entries from all sections accumulate in query order.
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim dividendos As New CFDLib.Entities.Retenciones.Complemento.DividendosEntity()
                        With dividendos
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            ' DividOUtil is built only when TipoSocDistrDiv is non-null; otherwise
                            ' it is Nothing and none of its amount columns are read. Inside it,
                            ' CveTipDivOUtil is filled from the MontISRAcredRet column with an
                            ' empty-string default, and each amount defaults to Decimal.MinValue.
                            .DividOUtil = If(book.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.DividOUtilEntity With {
                                                                                                                 .CveTipDivOUtil = If(book.HeaderTable.Rows(i)("MontISRAcredRet") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontISRAcredRet"), String.Empty),
                                                                                                                 .MontDivAcumExt = If(book.HeaderTable.Rows(i)("MontDivAcumExt") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontDivAcumExt"), Decimal.MinValue),
                                                                                                                 .MontDivAcumNal = If(book.HeaderTable.Rows(i)("MontDivAcumNal") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontDivAcumNal"), Decimal.MinValue),
                                                                                                                 .MontISRAcredNal = If(book.HeaderTable.Rows(i)("MontISRAcredNal") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontISRAcredNal"), Decimal.MinValue),
                                                                                                                 .MontISRAcredRetExtranjero = If(book.HeaderTable.Rows(i)("ImporteExtranje") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ImporteExtranje"), Decimal.MinValue),
                                                                                                                 .MontISRAcredRetMexico = If(book.HeaderTable.Rows(i)("MontISRAcrRetEx") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontISRAcrRetEx"), Decimal.MinValue),
                                                                                                                 .MontRetExtDivExt = If(book.HeaderTable.Rows(i)("MontRetExtDivEx") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontRetExtDivEx"), Decimal.MinValue),
                                                                                                                 .TipoSocDistrDiv = If(book.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, book.HeaderTable.Rows(i)("TipoSocDistrDiv"), String.Empty)
                                                                                                                }, Nothing)
                            ' This runs after DividOUtil is assigned, and the .DividOUtil test
                            ' reads that new value. Remanente is built when ProporcionRem is
                            ' non-null or when DividOUtil is Nothing. A row without
                            ' TipoSocDistrDiv therefore always gets a Remanente, which holds
                            ' Decimal.MinValue if ProporcionRem is also null.
                            .Remanente = If(book.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value OrElse .DividOUtil Is Nothing, New CFDLib.Entities.Retenciones.Complemento.RemanenteEntity With {
                                                                                                                .ProporcionRem = If(book.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ProporcionRem"), Decimal.MinValue)
                                                                                                             }, Nothing)
                        End With

                        ' OrElse reads Remanente only when DividOUtil is Nothing, and the previous
                        ' step guarantees Remanente exists in that case. If TipoSocDistrDiv and
                        ' ProporcionRem are both null, DividOUtil is Nothing and ProporcionRem
                        ' equals Decimal.MinValue, so the row is skipped. If TipoSocDistrDiv is
                        ' set, the row is kept whatever ProporcionRem holds.
                        If dividendos.DividOUtil IsNot Nothing OrElse dividendos.Remanente.ProporcionRem <> Decimal.MinValue Then
                            retEnt.Complementos.Add(dividendos)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_InteresesBAL.BookName, String.Format("{0} = {1}", _
                                                                                  "NoRetencin", _
                                                                                  folio))
                ' Interest rows are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim intereses As New CFDLib.Entities.Retenciones.Complemento.InteresesEntity()
                        With intereses
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            ' Nominal interest, real interest and the loss amount default to
                            ' Decimal.MinValue when null.
                            .MontIntNominal = If(book.HeaderTable.Rows(i)("InteresNominal") IsNot DBNull.Value, book.HeaderTable.Rows(i)("InteresNominal"), Decimal.MinValue)
                            .MontIntReal = If(book.HeaderTable.Rows(i)("Interesreal") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Interesreal"), Decimal.MinValue)
                            ' Flag columns are converted with CBool and written as SI or NO. A
                            ' true value gives SI, a false value gives NO, and a null column also
                            ' gives NO, so NO does not distinguish false from missing.
                            .OperFinancDerivad = If(book.HeaderTable.Rows(i)("Operacinderivad") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("Operacinderivad")), "SI", "NO"), "NO")
                            .Perdida = If(book.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue)
                            .RetiroAORESRetInt = If(book.HeaderTable.Rows(i)("RetiroAORESRetI") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("RetiroAORESRetI")), "SI", "NO"), "NO")
                            .SistFinanciero = If(book.HeaderTable.Rows(i)("Sistemafinancie") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("Sistemafinancie")), "SI", "NO"), "NO")
                        End With

                        ' An interest row is kept only when InteresNominal was present, because a
                        ' null there leaves Decimal.MinValue. Rows with only real interest are
                        ' dropped.
                        If intereses.MontIntNominal <> Decimal.MinValue Then
                            retEnt.Complementos.Add(intereses)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_ArrendamientoenFideicomisoBAL.BookName, String.Format("{0} = {1}", _
                                                                                                      "NoRetencin", _
                                                                                                      folio))
                ' Trust lease rows are matched on NoRetencin = folio, and each row maps one to one
                ' onto an ArrendamientoenfideicomisoEntity.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim arrendamientoEnFideicomiso As New CFDLib.Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity()
                        With arrendamientoEnFideicomiso
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            ' Each amount defaults to Decimal.MinValue, and the description to
                            ' String.Empty, when null.
                            .DeduccCorresp = If(book.HeaderTable.Rows(i)("DeduccCorresp") IsNot DBNull.Value, book.HeaderTable.Rows(i)("DeduccCorresp"), Decimal.MinValue)
                            .DescrMontOtrosConceptDistr = If(book.HeaderTable.Rows(i)("DescrMontOtrosC") IsNot DBNull.Value, book.HeaderTable.Rows(i)("DescrMontOtrosC"), String.Empty)
                            .MontOtrosConceptDistr = If(book.HeaderTable.Rows(i)("MontOtrosConcep") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontOtrosConcep"), Decimal.MinValue)
                            .MontResFiscDistFibras = If(book.HeaderTable.Rows(i)("MontResFiscDist") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontResFiscDist"), Decimal.MinValue)
                            .MontTotRet = If(book.HeaderTable.Rows(i)("MontTotRet") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotRet"), Decimal.MinValue)
                            .PagProvEfecPorFiduc = If(book.HeaderTable.Rows(i)("PagProvEfecPorF") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PagProvEfecPorF"), Decimal.MinValue)
                            .RendimFideicom = If(book.HeaderTable.Rows(i)("RendimFideicom") IsNot DBNull.Value, book.HeaderTable.Rows(i)("RendimFideicom"), Decimal.MinValue)
                        End With

                        ' Only PagProvEfecPorF decides whether a trust lease row is kept. The
                        ' other amounts may still hold Decimal.MinValue in a kept entity.
                        If arrendamientoEnFideicomiso.PagProvEfecPorFiduc <> Decimal.MinValue Then
                            retEnt.Complementos.Add(arrendamientoEnFideicomiso)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_PagosaExtranjerosBAL.BookName, String.Format("{0} = {1}", _
                                                                                                      "NoRetencin", _
                                                                                                      folio))
                ' Rows for payments to foreigners are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim pagosaExtranjeros As New CFDLib.Entities.Retenciones.Complemento.PagosaextranjerosEntity()
                        With pagosaExtranjeros
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            ' The beneficiary flag becomes SI or NO through CBool, with a null
                            ' column treated as NO. The choice between the two payee shapes below
                            ' depends on this value.
                            .EsBenefEfectDelCobro = If(book.HeaderTable.Rows(i)("EsBenefEfectDelCobro") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("EsBenefEfectDelCobro")), "SI", "NO"), "NO")
                            ' EsBenefEfectDelCobro is always "SI" or "NO" at this point.
                            ' NoBeneficiario is built exactly when the flag is not "SI" and
                            ' PaisDeResidPara is not null.
                            .NoBeneficiario = If(.EsBenefEfectDelCobro <> "SI" AndAlso book.HeaderTable.Rows(i)("PaisDeResidPara") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.PENoBeneficiarioEntity With {
                     .ConceptoPago = If(book.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ConceptoPago"), String.Empty),
                     .DescripcionConcepto = If(book.HeaderTable.Rows(i)("DescripcionConc") IsNot DBNull.Value, book.HeaderTable.Rows(i)("DescripcionConc"), String.Empty),
                      .PaisDeResidParaEfecFisc = If(book.HeaderTable.Rows(i)("PaisDeResidPara") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PaisDeResidPara"), String.Empty)
                    }, Nothing)
                            ' Beneficiario is built exactly when NoBeneficiario is Nothing, so
                            ' each payment entity carries one of the two and never both. A flag of
                            ' SI gives NoBeneficiario Nothing and a Beneficiario built from CURP,
                            ' name and RFC. A flag of NO with a null PaisDeResidPara also falls
                            ' through to Beneficiario.
                            .Beneficiario = If(.NoBeneficiario Is Nothing, New CFDLib.Entities.Retenciones.Complemento.PEBeneficiarioEntity With {
                     .ConceptoPago = If(book.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ConceptoPago"), String.Empty),
                     .DescripcionConcepto = If(book.HeaderTable.Rows(i)("DescripcionConc") IsNot DBNull.Value, book.HeaderTable.Rows(i)("DescripcionConc"), String.Empty),
                     .CURP = If(book.HeaderTable.Rows(i)("CURP") IsNot DBNull.Value, book.HeaderTable.Rows(i)("CURP"), String.Empty),
                     .NomDenRazSocB = If(book.HeaderTable.Rows(i)("NomDenRazSocB") IsNot DBNull.Value, book.HeaderTable.Rows(i)("NomDenRazSocB"), String.Empty),
                     .RFC = If(book.HeaderTable.Rows(i)("RFC") IsNot DBNull.Value, book.HeaderTable.Rows(i)("RFC"), String.Empty)
                    }, Nothing)
                        End With

                        ' A row with a non-beneficiary part is always kept. A row on the
                        ' beneficiary path is kept only when NomDenRazSocB is non-empty, so a null
                        ' name drops it.
                        If pagosaExtranjeros.NoBeneficiario IsNot Nothing OrElse (pagosaExtranjeros.Beneficiario IsNot Nothing AndAlso Not String.IsNullOrEmpty(pagosaExtranjeros.Beneficiario.NomDenRazSocB)) Then
                            retEnt.Complementos.Add(pagosaExtranjeros)
                        End If
                    Next
                End If
                book = Nothing

                '--------------------------------------------------------------------------------------------------

                book = New CLS_BookDataset(CLS_PremiosBAL.BookName, String.Format("{0} = {1}", _
                                                                                              "NoRetencin", _
                                                                                              folio))
                ' Prize rows are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim premios As New CFDLib.Entities.Retenciones.Complemento.PremiosEntity()
                        With premios
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            .EntidadFederativa = If(book.HeaderTable.Rows(i)("EntidadFederati") IsNot DBNull.Value, book.HeaderTable.Rows(i)("EntidadFederati"), String.Empty)
                            ' Paid, exempt and taxed amounts default to Decimal.MinValue when
                            ' null, and the exempt amount is read from the Montoexcento column.
                            .MontTotPago = If(book.HeaderTable.Rows(i)("Montopagado") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Montopagado"), Decimal.MinValue)
                            .MontTotPagoExent = If(book.HeaderTable.Rows(i)("Montoexcento") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Montoexcento"), Decimal.MinValue)
                            .MontTotPagoGrav = If(book.HeaderTable.Rows(i)("Montogravado") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Montogravado"), Decimal.MinValue)
                        End With

                        ' A prize row is kept only when the EntidadFederati column yields a
                        ' non-empty value. The amounts play no part in this decision.
                        If Not String.IsNullOrEmpty(premios.EntidadFederativa) Then
                            retEnt.Complementos.Add(premios)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_FideicomisoNoEmpresarialBAL.BookName, String.Format("{0} = {1}", _
                                                                                                   "NoRetencin", _
                                                                                                   folio))
                ' Non-business trust rows are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim fideicomisoNoEmp As New CFDLib.Entities.Retenciones.Complemento.FideicomisonoempresarialEntity()
                        With fideicomisoNoEmp
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            ' Each of the three trust parts is built only when its driving amount
                            ' column is non-null: MontTotEgresPer for outflows, MontTotEntradas
                            ' for inflows and MontRetRelPagFi for withholdings. Inside an outflow
                            ' part the IntegracEgresos child is always created, with an empty
                            ' concept when ConceptoEgresos is null.
                            .DeduccOSalidas = If(book.HeaderTable.Rows(i)("MontTotEgresPer") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.DeduccOSalidasEntity With {
                                                                                                    .IntegracEgresos = New CFDLib.Entities.Retenciones.Complemento.IntegracEgresosEntity With {
                                                                                                        .Concepto = If(book.HeaderTable.Rows(i)("ConceptoEgresos") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ConceptoEgresos"), String.Empty)
                                                                                                    },
                                                                                                    .MontTotEgresPeriodo = If(book.HeaderTable.Rows(i)("MontTotEgresPer") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotEgresPer"), Decimal.MinValue),
                                                                                                    .PartPropDelFideicom = If(book.HeaderTable.Rows(i)("PartPropDelFide") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PartPropDelFide"), Decimal.MinValue),
                                                                                                    .PropDelMontTot = If(book.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue)
                                                                                                }, Nothing)

                            ' Inflows mirror outflows and read the same PropDelMontTot column, so
                            ' both parts carry the same proportion when both exist.
                            .IngresosOEntradas = If(book.HeaderTable.Rows(i)("MontTotEntradas") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.IngresosOEntradasEntity With {
                                                                                                    .IntegracIngresos = New CFDLib.Entities.Retenciones.Complemento.IntegracIngresosEntity With {
                                                                                                        .Concepto = If(book.HeaderTable.Rows(i)("ConceptoIngresos") IsNot DBNull.Value, book.HeaderTable.Rows(i)("ConceptoIngresos"), String.Empty)
                                                                                                    },
                                                                                                    .MontTotEntradasPeriodo = If(book.HeaderTable.Rows(i)("MontTotEntradas") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotEntradas"), Decimal.MinValue),
                                                                                                    .PartPropAcumDelFideicom = If(book.HeaderTable.Rows(i)("PartPropAcumDel") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PartPropAcumDel"), Decimal.MinValue),
                                                                                                    .PropDelMontTot = If(book.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue)
                                                                                                }, Nothing)

                            ' The withholding part carries a description, defaulting to
                            ' String.Empty, and its amount, which is non-null whenever this part
                            ' exists.
                            .RetEfectFideicomiso = If(book.HeaderTable.Rows(i)("MontRetRelPagFi") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.RetEfectFideicomisoEntity With {
                                                                                                        .DescRetRelPagFideic = If(book.HeaderTable.Rows(i)("DescRetRelPagFi") IsNot DBNull.Value, book.HeaderTable.Rows(i)("DescRetRelPagFi"), String.Empty),
                                                                                                        .MontRetRelPagFideic = If(book.HeaderTable.Rows(i)("MontRetRelPagFi") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontRetRelPagFi"), Decimal.MinValue)
                                                                                                    }, Nothing)
                        End With

                        ' A non-business trust row is kept when at least one of its three parts
                        ' was built. A row with all three driving amounts null is dropped.
                        If fideicomisoNoEmp.DeduccOSalidas IsNot Nothing OrElse _
                           fideicomisoNoEmp.IngresosOEntradas IsNot Nothing OrElse _
                           fideicomisoNoEmp.RetEfectFideicomiso IsNot Nothing Then
                            retEnt.Complementos.Add(fideicomisoNoEmp)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_PlanesDeRetiroBAL.BookName, String.Format("{0} = {1}", _
                                                                                        "NoRetencin", _
                                                                                        folio))
                ' Retirement plan rows are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim planesDeRetiro As New CFDLib.Entities.Retenciones.Complemento.PlanesderetiroEntity()
                        With planesDeRetiro
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            ' These yes/no columns become SI or NO through CBool, but a null
                            ' column gives String.Empty here, unlike the interest section, where
                            ' null gives NO.
                            .HuboRetirosAnioInmAnt = If(book.HeaderTable.Rows(i)("HuRetAnioInmAnt") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("HuRetAnioInmAnt")), "SI", "NO"), String.Empty)
                            .HuboRetirosAnioInmAntPer = If(book.HeaderTable.Rows(i)("HuRetAnioAntPer") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("HuRetAnioAntPer")), "SI", "NO"), String.Empty)
                            ' Each retirement amount defaults to Decimal.MinValue when its column
                            ' is null.
                            .MontIntRealesDevengAniooInmAnt = If(book.HeaderTable.Rows(i)("MontIntRealesDe") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontIntRealesDe"), Decimal.MinValue)
                            .MontTotAportAnioInmAnterior = If(book.HeaderTable.Rows(i)("MontTotAportAni") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotAportAni"), Decimal.MinValue)
                            .MontTotExedenteAnioInmAnt = If(book.HeaderTable.Rows(i)("MontTotExedente") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotExedente"), Decimal.MinValue)
                            .MontTotExentRetiradoAnioInmAnt = If(book.HeaderTable.Rows(i)("MontTotExentRet") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotExentRet"), Decimal.MinValue)
                            .MontTotRetiradoAnioInmAnt = If(book.HeaderTable.Rows(i)("MontTotRetirado") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotRetirado"), Decimal.MinValue)
                            .MontTotRetiradoAnioInmAntPer = If(book.HeaderTable.Rows(i)("MontTotRetAnInA") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotRetAnInA"), Decimal.MinValue)
                            .SistemaFinanc = If(book.HeaderTable.Rows(i)("SistemaFinanc") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("SistemaFinanc")), "SI", "NO"), String.Empty)
                        End With

                        ' A retirement plan row is kept only when MontIntRealesDe was present.
                        If planesDeRetiro.MontIntRealesDevengAniooInmAnt <> Decimal.MinValue Then
                            retEnt.Complementos.Add(planesDeRetiro)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_InteresesHipotecariosBAL.BookName, String.Format("{0} = {1}", _
                                                                                    "NoRetencin", _
                                                                                    folio))
                ' Mortgage interest rows are matched on NoRetencin = folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim interesesHipotecarios As New CFDLib.Entities.Retenciones.Complemento.IntereseshipotecariosEntity()
                        With interesesHipotecarios
                            .Version = If(book.HeaderTable.Rows(i)("Versoin") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Versoin"), "1.0")
                            ' The financial-institution credit flag becomes SI or NO, or
                            ' String.Empty when null.
                            .CreditoDeInstFinanc = If(book.HeaderTable.Rows(i)("CreditoDeInstFi") IsNot DBNull.Value, If(CBool(book.HeaderTable.Rows(i)("CreditoDeInstFi")), "SI", "NO"), String.Empty)
                            .MontTotIntNominalesDev = If(book.HeaderTable.Rows(i)("MontTotIntNomin") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotIntNomin"), Decimal.MinValue)
                            .MontTotIntNominalesDevYPag = If(book.HeaderTable.Rows(i)("MoTotIntNDevYP") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MoTotIntNDevYP"), Decimal.MinValue)
                            .MontTotIntRealPagDeduc = If(book.HeaderTable.Rows(i)("MontTotIntRealP") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontTotIntRealP"), Decimal.MinValue)
                            .NumContrato = If(book.HeaderTable.Rows(i)("NumContrato") IsNot DBNull.Value, book.HeaderTable.Rows(i)("NumContrato"), String.Empty)
                            .PropDeducDelCredit = If(book.HeaderTable.Rows(i)("PropDeducDelCre") IsNot DBNull.Value, book.HeaderTable.Rows(i)("PropDeducDelCre"), Decimal.MinValue)
                            .SaldoInsoluto = If(book.HeaderTable.Rows(i)("SaldoInsoluto") IsNot DBNull.Value, book.HeaderTable.Rows(i)("SaldoInsoluto"), Decimal.MinValue)
                        End With

                        ' A mortgage interest row is kept only when SaldoInsoluto was present. Its
                        ' other amounts can still be Decimal.MinValue in a kept entity.
                        If interesesHipotecarios.SaldoInsoluto <> Decimal.MinValue Then
                            retEnt.Complementos.Add(interesesHipotecarios)
                        End If
                    Next
                End If
                book = Nothing

                book = New CLS_BookDataset(CLS_OperacionesConDerivadosBAL.BookName, String.Format("{0} = {1}", _
                                                                                    "NoVersion", _
                                                                                    folio))
                ' Derivative rows are matched on the NoVersion column against the folio, for
                ' example NoVersion = 42, rather than on the NoRetencin column used by most other
                ' complement books.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim operacionesConDerivados As New CFDLib.Entities.Retenciones.Complemento.OperacionesconderivadosEntity()
                        With operacionesConDerivados
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            .MontGanAcum = If(book.HeaderTable.Rows(i)("MontGanAcum") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontGanAcum"), Decimal.MinValue)
                            .MontPerdDed = If(book.HeaderTable.Rows(i)("MontPerdDed") IsNot DBNull.Value, book.HeaderTable.Rows(i)("MontPerdDed"), Decimal.MinValue)
                        End With

                        ' A derivative row is kept only when MontGanAcum was present. A row with
                        ' only MontPerdDed is dropped.
                        If operacionesConDerivados.MontGanAcum <> Decimal.MinValue Then
                            retEnt.Complementos.Add(operacionesConDerivados)
                        End If
                    Next
                End If
                book = Nothing


                book = New CLS_BookDataset(CLS_SectorFinacieroBAL.BookName, String.Format("{0} = {1}", _
                                                                                    "NoRetencion", _
                                                                                    folio))
                ' Financial sector rows are matched on the NoRetencion column against the folio.
                If Not book Is Nothing AndAlso book.HeaderTable.Rows.Count > 0 Then
                    If retEnt.Complementos Is Nothing Then
                        retEnt.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To book.HeaderTable.Rows.Count - 1
                        Dim sectorFinanciero As New CFDLib.Entities.Retenciones.Complemento.SectorFinancieroEntity()
                        With sectorFinanciero
                            .Version = If(book.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, book.HeaderTable.Rows(i)("Version"), "1.0")
                            .DescripFideicom = If(book.HeaderTable.Rows(i)("DescripFideicom") IsNot DBNull.Value, book.HeaderTable.Rows(i)("DescripFideicom"), String.Empty)
                            .IdFideicom = If(book.HeaderTable.Rows(i)("IdFideicom") IsNot DBNull.Value, book.HeaderTable.Rows(i)("IdFideicom"), String.Empty)
                            .NomFideicom = If(book.HeaderTable.Rows(i)("NomFideicom") IsNot DBNull.Value, book.HeaderTable.Rows(i)("NomFideicom"), String.Empty)
                        End With

                        ' A financial sector row is kept only when IdFideicom is non-empty. Name
                        ' and description may still be empty in a kept entity.
                        If Not String.IsNullOrEmpty(sectorFinanciero.IdFideicom) Then
                            retEnt.Complementos.Add(sectorFinanciero)
                        End If
                    Next
                End If
            End If

            ' The same entity is returned on both paths. With no header row it holds only the
            ' Retenciones part set at the top of the method.
            Return retEnt
        End Function


#End Region


    End Class

End Namespace
