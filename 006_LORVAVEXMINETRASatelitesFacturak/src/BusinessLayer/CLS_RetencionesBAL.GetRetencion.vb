' Builds one withholding document (a RetencionesEntity) from stored rows identified by a folio
' number. It first loads the header row from the class's own book and fills the general data,
' issuer, receiver, period and totals. It then queries a series of other books, one per tax-detail
' kind, using the same folio as the key. Each book's rows are turned into complement entities and
' appended to one shared Complementos list, in the order the books are queried. Missing columns
' fall back to empty text, zero, fixed defaults or Decimal.MinValue, and those markers later
' decide which complement rows are kept.
Imports CFDLib.Entities.Retenciones.Complemento
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CFDLib.Entities

Namespace BusinessLayer
Partial Public Class CLS_RetencionesBAL

    ''' <summary>
    ''' Returns a new entity on every call and never throws for a missing folio. When no header row
    ''' matches, only FechaExp and Version are set, and the receiver, period, totals and complements
    ''' are left unassigned, so callers must handle those parts being Nothing. When the header is
    ''' found, every dependent book is queried even if earlier ones had no rows.
    ''' </summary>
    Public Function GetRetencion(ByVal folio As Integer) As Retenciones.RetencionesEntity
        Dim wRetencion As Retenciones.RetencionesEntity = New Retenciones.RetencionesEntity
        ' The inner BaseRetencionEntity must exist before any header field is written, because
        ' every assignment below goes through wRetencion.Retenciones.
        wRetencion.Retenciones = New Retenciones.BaseRetencionEntity
        ' FechaExp takes the time of this call, not a stored value, so loading the same folio
        ' twice gives two different dates. Version is fixed at "1.0" whatever the stored record
        ' says.
        wRetencion.Retenciones.FechaExp = Date.Now
        wRetencion.Retenciones.Version = "1.0"

        ' The filter text is built from the integer folio, so it holds only digits and an optional
        ' sign. For example, folio 42 gives "Num_doc = 42". m_BookName names this class's own
        ' book, and the same name is used again below to look up BookId.
        Dim itmBook As New CLS_BookDataset(m_BookName, $"Num_doc = {folio}")
        ' Only the first matching row (Rows(0)) is read for every header field. If several rows
        ' share the same Num_doc, the rest are ignored.
        If Not itmBook.HeaderTable Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
            wRetencion.Retenciones.Id = folio
            ' BookId comes from a separate lookup of the book by name, so each call does one extra
            ' query beyond the dataset loads.
            wRetencion.Retenciones.BookId = New CLS_Book().GetBook(m_BookName).Id
            ' Each header field uses the same pattern: use the column value when it is not DBNull,
            ' otherwise a type-fitting fallback. The If result is an Object that is converted to
            ' the property's type when it is assigned, so a stored value of the wrong type fails
            ' here, not at the query.
            wRetencion.Retenciones.CveRetenc = If(itmBook.HeaderTable.Rows(0).Item("CveRet") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("CveRet"), String.Empty)
            wRetencion.Retenciones.DescRetenc = If(itmBook.HeaderTable.Rows(0).Item("Descr") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Descr"), String.Empty)
            wRetencion.Retenciones.Serie = If(itmBook.HeaderTable.Rows(0).Item("serie") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("serie"), String.Empty)
            ' A missing Folio becomes 0, not an empty string, because FolioInt holds a number.
            wRetencion.Retenciones.FolioInt = If(itmBook.HeaderTable.Rows(0).Item("Folio") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Folio"), 0)
            ' IIf evaluates both branches and returns Object, and CBool then turns the result into
            ' a flag. A null column gives CBool(0), which is False, and a stored 1 gives True. The
            ' same applies to isGenerated below.
            wRetencion.Retenciones.IsCancelled = CBool(IIf(Not itmBook.HeaderTable.Rows(0).Item("isCancelled") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("isCancelled"), 0))
            wRetencion.Retenciones.IsGenerated = CBool(IIf(Not itmBook.HeaderTable.Rows(0).Item("isGenerated") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("isGenerated"), 0))

            ' From here to CveDescript the fields are text, and DBNull becomes String.Empty. So an
            ' unstamped record reads as an empty UUID, certificate, seal and XML, not as Nothing.
            wRetencion.Retenciones.UUID = IIf(Not itmBook.HeaderTable.Rows(0).Item("uuid") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("uuid"), String.Empty)
            wRetencion.Retenciones.Cert = IIf(Not itmBook.HeaderTable.Rows(0).Item("Cert") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Cert"), String.Empty)
            wRetencion.Retenciones.NumCert = IIf(Not itmBook.HeaderTable.Rows(0).Item("NumCert") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("NumCert"), String.Empty)
            wRetencion.Retenciones.Sello = IIf(Not itmBook.HeaderTable.Rows(0).Item("Sello") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Sello"), String.Empty)
            wRetencion.Retenciones.XML = IIf(Not itmBook.HeaderTable.Rows(0).Item("xml") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("xml"), String.Empty)
            wRetencion.Retenciones.CertificadoSAT = IIf(Not itmBook.HeaderTable.Rows(0).Item("CertSAT") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("CertSAT"), String.Empty)
            wRetencion.Retenciones.SelloSAT = IIf(Not itmBook.HeaderTable.Rows(0).Item("SelloSAT") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("SelloSAT"), String.Empty)
            wRetencion.Retenciones.CveDescripción = IIf(Not itmBook.HeaderTable.Rows(0).Item("CveDescript") Is DBNull.Value, itmBook.HeaderTable.Rows(0).Item("CveDescript"), String.Empty)


            ' Only the issuer's CURPE is filled from the header. No other issuer field is assigned
            ' here.
            wRetencion.Emisor = New Retenciones.EmisorEntity
            wRetencion.Emisor.CURPE = If(itmBook.HeaderTable.Rows(0).Item("CURPE") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("CURPE"), String.Empty)


            wRetencion.Receptor = New Retenciones.ReceptorEntity
            With wRetencion.Receptor
                .Nacionalidad = If(itmBook.HeaderTable.Rows(0).Item("NacionalidadRec") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("NacionalidadRec"), String.Empty)
                ' eMail is read for every receiver, whichever branch below applies.
                .eMail = If(itmBook.HeaderTable.Rows(0).Item("email") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("email"), String.Empty)

                ' The receiver branch depends on the nationality text, which is upper-cased and
                ' trimmed before an exact comparison with "NACIONAL". For example, " nacional "
                ' becomes "NACIONAL" and builds the national part. Any other value, including the
                ' empty string from a null column, leaves Nacional as Nothing.
                .Nacional = If(String.Equals(.Nacionalidad.ToUpper.Trim, "NACIONAL"),
                               New Retenciones.RNacionalEntity With {
                                    .CURPR = If(itmBook.HeaderTable.Rows(0).Item("CurpReceptor") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("CurpReceptor"), String.Empty),
                                    .NomDenRazSocR = If(itmBook.HeaderTable.Rows(0).Item("RaznSocialRecep") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("RaznSocialRecep"), String.Empty),
                                    .RFCRecep = If(itmBook.HeaderTable.Rows(0).Item("RFCReceptor") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("RFCReceptor"), String.Empty)
                                    },
                               Nothing)

                ' Extranjero is built only when Nacional is Nothing, so exactly one of the two
                ' receiver parts is set. The RaznSocialRecep column feeds the name in both
                ' branches.
                .Extranjero = If(.Nacional Is Nothing,
                               New Retenciones.RExtranjeroEntity With {
                                    .NomDenRazSocR = If(itmBook.HeaderTable.Rows(0).Item("RaznSocialRecep") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("RaznSocialRecep"), String.Empty),
                                    .NumRegIdTrib = If(itmBook.HeaderTable.Rows(0).Item("Registrodeident") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Registrodeident"), String.Empty)
                                    },
                               Nothing)

            End With


            wRetencion.Periodo = New Retenciones.PeriodoEntity
            With wRetencion.Periodo
                ' Ejercicio falls back to 2004, and both months fall back to 1, when their columns
                ' are null. The SAT month fields below fall back to empty text instead of a
                ' number.
                .Ejerc = If(itmBook.HeaderTable.Rows(0).Item("Ejercicio") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Ejercicio"), CInt(2004))
                .MesIni = If(itmBook.HeaderTable.Rows(0).Item("Mesinicial") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Mesinicial"), CInt(1))
                .MesFin = If(itmBook.HeaderTable.Rows(0).Item("MesFinal") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("MesFinal"), CInt(1))
                .MesIniSAT = If(itmBook.HeaderTable.Rows(0).Item("MesinicialSAT") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("MesinicialSAT"), String.Empty)
                .MesFinSAT = If(itmBook.HeaderTable.Rows(0).Item("MesFinalSAT") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("MesFinalSAT"), String.Empty)
            End With


            wRetencion.Totales = New Retenciones.TotalesEntity

            With wRetencion.Totales
                ' Header totals default to 0 when missing, unlike complement amounts, which use
                ' Decimal.MinValue as an "absent" marker. Downstream code cannot tell a stored
                ' zero from a missing total.
                .MontoTotExent = If(itmBook.HeaderTable.Rows(0).Item("Montoexento") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Montoexento"), CDec(0))
                .MontoTotGrav = If(itmBook.HeaderTable.Rows(0).Item("Montogravado") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Montogravado"), CDec(0))
                .MontoTotOperacion = If(itmBook.HeaderTable(0).Item("Montototal") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Montototal"), CDec(0))
                .MontTotRet = If(itmBook.HeaderTable(0).Item("Montototalreten") IsNot DBNull.Value, itmBook.HeaderTable.Rows(0).Item("Montototalreten"), CDec(0))
            End With

            itmBook = Nothing
            ' The same variable is reused for each dependent book. The retained-tax rows are keyed
            ' by idRet, while most complement books below use NoRetencin; each book's key column
            ' name is used exactly as written in its filter.
            itmBook = New CLS_BookDataset(CLS_Retencion_ImpRetenidosBAL.BookName, $"idRet = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                ' The retained-tax list is only assigned when rows exist. With no rows, this
                ' method leaves ImpuestosRetenidos untouched.
                wRetencion.Totales.ImpuestosRetenidos = New List(Of Retenciones.ImpRetenidos)

                ' Rows are copied in table order, and every row is added with no filtering, unlike
                ' the complement sections below.
                For contImp = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim _impretenido As New Retenciones.ImpRetenidos
                    With _impretenido

                        ' A missing base uses Decimal.MinValue, but a missing withheld amount uses
                        ' 0. The two fields therefore signal absence differently.
                        .BaseRet = If(itmBook.HeaderTable.Rows(contImp).Item("BaseImp") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contImp).Item("BaseImp"), Decimal.MinValue)
                        .Impuesto = If(itmBook.HeaderTable.Rows(contImp).Item("Impuesto") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contImp).Item("Impuesto"), String.Empty)
                        .MontoRet = If(itmBook.HeaderTable.Rows(contImp).Item("montoRet") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contImp).Item("montoRet"), CDec(0))
                        .TipoPagoRet = If(itmBook.HeaderTable.Rows(contImp).Item("TipoPagoRet") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contImp).Item("TipoPagoRet"), String.Empty)

                    End With

                    wRetencion.Totales.ImpuestosRetenidos.Add(_impretenido)
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_EnajenaciondeAccionesBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                ' This first complement section always assigns a fresh list. Every later section
                ' creates one only when Complementos is still Nothing, so items from earlier
                ' sections are kept. If no complement book has rows, Complementos stays Nothing.
                ' If a book has rows but none pass its filter, the list can exist and be empty.
                wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For contEnajenacion = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wEnajenacion As New Retenciones.Complemento.EnajenacionDeAccionesEntity

                    With wEnajenacion
                        .ContratoIntermediacion = If(itmBook.HeaderTable.Rows(contEnajenacion).Item("ContratoInterme") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contEnajenacion).Item("ContratoInterme"), String.Empty)
                        ' Ganancia and Perdida use Decimal.MinValue as the "not stored" marker.
                        ' Code that writes this entity out has to treat that value as absent, not
                        ' as an amount.
                        .Ganancia = If(itmBook.HeaderTable.Rows(contEnajenacion).Item("Ganancia") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contEnajenacion).Item("Ganancia"), Decimal.MinValue)
                        .Perdida = If(itmBook.HeaderTable.Rows(contEnajenacion).Item("Perdida") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contEnajenacion).Item("Perdida"), Decimal.MinValue)
                        .Version = If(itmBook.HeaderTable.Rows(contEnajenacion).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(contEnajenacion).Item("Version"), "1.0")

                        ' A share-sale row is kept only when its ContratoInterme column gives
                        ' non-empty text. A row whose contract column is null becomes String.Empty
                        ' and is dropped, even if it has gain or loss amounts.
                        If Not String.IsNullOrEmpty(.ContratoIntermediacion) Then
                            wRetencion.Complementos.Add(wEnajenacion)
                        End If

                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_DividendosBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For dividendo = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wDividendo As New Retenciones.Complemento.DividendosEntity
                    With wDividendo
                        .Version = If(itmBook.HeaderTable.Rows(dividendo).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("Version"), "1.0")

                        ' The dividend-or-profit part is built only when the TipoSocDistrDiv
                        ' column has a value. Otherwise DividOUtil is Nothing, and its amount
                        ' columns are not read for this row.
                        .DividOUtil = If(itmBook.HeaderTable.Rows(dividendo).Item("TipoSocDistrDiv") IsNot DBNull.Value,
                               New Retenciones.Complemento.DividOUtilEntity With {
                                        .CveTipDivOUtil = If(itmBook.HeaderTable.Rows(dividendo).Item("MontISRAcredRet") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("MontISRAcredRet"), String.Empty),
                                        .MontDivAcumExt = If(itmBook.HeaderTable.Rows(dividendo).Item("MontDivAcumExt") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("MontDivAcumExt"), Decimal.MinValue),
                                        .MontDivAcumNal = If(itmBook.HeaderTable.Rows(dividendo).Item("MontDivAcumNal") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("MontDivAcumNal"), Decimal.MinValue),
                                        .MontISRAcredNal = If(itmBook.HeaderTable.Rows(dividendo).Item("MontISRAcredNal") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("MontISRAcredNal"), Decimal.MinValue),
                                        .MontISRAcredRetExtranjero = If(itmBook.HeaderTable.Rows(dividendo).Item("ImporteExtranje") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("ImporteExtranje"), Decimal.MinValue),
                                        .MontISRAcredRetMexico = If(itmBook.HeaderTable.Rows(dividendo).Item("MontISRAcrRetEx") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("MontISRAcrRetEx"), Decimal.MinValue),
                                        .MontRetExtDivExt = If(itmBook.HeaderTable.Rows(dividendo).Item("MontRetExtDivEx") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("MontRetExtDivEx"), Decimal.MinValue),
                                        .TipoSocDistrDiv = If(itmBook.HeaderTable.Rows(dividendo).Item("TipoSocDistrDiv") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("TipoSocDistrDiv"), String.Empty)
                               },
                               Nothing)

                        ' The OrElse means Remanente is always built whenever DividOUtil is
                        ' Nothing. That guarantee is what lets the check below read
                        ' Remanente.ProporcionRem without a null test. When ProporcionRem is null,
                        ' Remanente still exists but holds Decimal.MinValue.
                        .Remanente = If(itmBook.HeaderTable.Rows(dividendo).Item("ProporcionRem") IsNot DBNull.Value OrElse wDividendo.DividOUtil Is Nothing,
                               New Retenciones.Complemento.RemanenteEntity With {
                                        .ProporcionRem = If(itmBook.HeaderTable.Rows(dividendo).Item("ProporcionRem") IsNot DBNull.Value, itmBook.HeaderTable.Rows(dividendo).Item("ProporcionRem"), Decimal.MinValue)
                               },
                               Nothing)
                    End With


                    ' A dividend row is kept if it has a dividend part or a real remanent
                    ' proportion. For example, TipoSocDistrDiv null and ProporcionRem 0.5 gives a
                    ' row with only Remanente, and it is added. If both are null, DividOUtil is
                    ' Nothing, ProporcionRem is Decimal.MinValue, and the row is skipped.
                    If wDividendo.DividOUtil IsNot Nothing OrElse wDividendo.Remanente.ProporcionRem <> Decimal.MinValue Then
                        wRetencion.Complementos.Add(wDividendo)
                    End If
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_InteresesBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For intereses = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wIntereses As New Retenciones.Complemento.InteresesEntity
                    With wIntereses
                        .Version = If(itmBook.HeaderTable.Rows(intereses).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(intereses).Item("Version"), "1.0")
                        .MontIntNominal = If(itmBook.HeaderTable.Rows(intereses).Item("InteresNominal") IsNot DBNull.Value, itmBook.HeaderTable.Rows(intereses).Item("InteresNominal"), Decimal.MinValue)
                        .MontIntReal = If(itmBook.HeaderTable.Rows(intereses).Item("Interesreal") IsNot DBNull.Value, itmBook.HeaderTable.Rows(intereses).Item("Interesreal"), Decimal.MinValue)
                        ' Boolean columns become the text "SI" or "NO". A stored 1 passes CBool as
                        ' True and becomes "SI", and a null column becomes "NO". The same mapping
                        ' is used for the two flags below.
                        .OperFinancDerivad = If(itmBook.HeaderTable.Rows(intereses).Item("Operacinderivad") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(intereses).Item("Operacinderivad")), "SI", "NO"), "NO")
                        .Perdida = If(itmBook.HeaderTable.Rows(intereses).Item("Perdida") IsNot DBNull.Value, itmBook.HeaderTable.Rows(intereses).Item("Perdida"), Decimal.MinValue)
                        .RetiroAORESRetInt = If(itmBook.HeaderTable.Rows(intereses).Item("RetiroAORESRetI") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(intereses).Item("RetiroAORESRetI")), "SI", "NO"), "NO")
                        .SistFinanciero = If(itmBook.HeaderTable.Rows(intereses).Item("Sistemafinancie") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(intereses).Item("Sistemafinancie")), "SI", "NO"), "NO")

                        ' An interest row is added only when the nominal interest column was
                        ' present. Rows with just real interest or a loss are dropped.
                        If .MontIntNominal <> Decimal.MinValue Then
                            wRetencion.Complementos.Add(wIntereses)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_ArrendamientoenFideicomisoBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For arrendamientoF = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wArrendamientoF As New Retenciones.Complemento.ArrendamientoenfideicomisoEntity
                    With wArrendamientoF

                        .Version = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("Version"), "1.0")
                        ' Every numeric field in this section uses Decimal.MinValue when its
                        ' column is null, while the description falls back to empty text.
                        .DeduccCorresp = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("DeduccCorresp") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("DeduccCorresp"), Decimal.MinValue)
                        .DescrMontOtrosConceptDistr = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("DescrMontOtrosC") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("DescrMontOtrosC"), String.Empty)
                        .MontOtrosConceptDistr = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("MontOtrosConcep") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("MontOtrosConcep"), Decimal.MinValue)
                        .MontResFiscDistFibras = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("MontResFiscDist") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("MontResFiscDist"), Decimal.MinValue)
                        .MontTotRet = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("MontTotRet") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("MontTotRet"), Decimal.MinValue)
                        .PagProvEfecPorFiduc = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("PagProvEfecPorF") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("PagProvEfecPorF"), Decimal.MinValue)
                        .RendimFideicom = If(itmBook.HeaderTable.Rows(arrendamientoF).Item("RendimFideicom") IsNot DBNull.Value, itmBook.HeaderTable.Rows(arrendamientoF).Item("RendimFideicom"), Decimal.MinValue)

                        ' A trust-lease row is kept only when PagProvEfecPorF was stored. The
                        ' other amounts alone are not enough to add it.
                        If .PagProvEfecPorFiduc <> Decimal.MinValue Then
                            wRetencion.Complementos.Add(wArrendamientoF)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_PagosaExtranjerosBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For pagoExtranjero = 0 To itmBook.HeaderTable.Rows.Count - 1

                    Dim wExtranjero As New Retenciones.Complemento.PagosaextranjerosEntity
                    With wExtranjero
                        .Version = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("Version"), "1.0")
                        ' The flag follows the same null-as-"NO" rule as the interest flags, so a
                        ' missing beneficiary flag is treated as "not the beneficiary".
                        .EsBenefEfectDelCobro = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("EsBenefEfectDelCobro") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(pagoExtranjero).Item("EsBenefEfectDelCobro")), "SI", "NO"), "NO")

                        ' The line above always sets EsBenefEfectDelCobro to "SI" or "NO".
                        ' NoBeneficiario is built when the flag is not "SI" and PaisDeResidPara
                        ' has a value; otherwise Beneficiario is.
                        .NoBeneficiario = If(.EsBenefEfectDelCobro <> "SI" AndAlso itmBook.HeaderTable.Rows(pagoExtranjero).Item("PaisDeResidPara") IsNot DBNull.Value,
                               New Retenciones.Complemento.PENoBeneficiarioEntity With {
                                    .ConceptoPago = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("ConceptoPago") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("ConceptoPago"), String.Empty),
                                    .DescripcionConcepto = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("DescripcionConc") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("DescripcionConc"), String.Empty),
                                    .PaisDeResidParaEfecFisc = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("PaisDeResidPara") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("PaisDeResidPara"), String.Empty)
                               },
                               Nothing)

                        ' Beneficiario is filled only when NoBeneficiario was not built. This
                        ' covers both a flag of "SI" and a flag of "NO" with no country of
                        ' residence, so exactly one of the two parts is set.
                        .Beneficiario = If(.NoBeneficiario Is Nothing,
                               New Retenciones.Complemento.PEBeneficiarioEntity With {
                                    .ConceptoPago = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("ConceptoPago") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("ConceptoPago"), String.Empty),
                                    .DescripcionConcepto = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("DescripcionConc") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("DescripcionConc"), String.Empty),
                                    .CURP = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("CURP") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("CURP"), String.Empty),
                                    .NomDenRazSocB = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("NomDenRazSocB") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("NomDenRazSocB"), String.Empty),
                                    .RFC = If(itmBook.HeaderTable.Rows(pagoExtranjero).Item("RFC") IsNot DBNull.Value, itmBook.HeaderTable.Rows(pagoExtranjero).Item("RFC"), String.Empty)
                               },
                               Nothing)

                        ' A foreign payment is kept when it has a non-beneficiary part, or a
                        ' beneficiary part with a non-empty name. For example, a flag of "SI" with
                        ' NomDenRazSocB null yields a Beneficiario with an empty name, and the row
                        ' is skipped.
                        If wExtranjero.NoBeneficiario IsNot Nothing OrElse (wExtranjero.Beneficiario IsNot Nothing AndAlso Not String.IsNullOrEmpty(wExtranjero.Beneficiario.NomDenRazSocB)) Then
                            wRetencion.Complementos.Add(wExtranjero)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_PremiosBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For premio = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wPremio As New Retenciones.Complemento.PremiosEntity

                    With wPremio

                        .Version = If(itmBook.HeaderTable.Rows(premio).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(premio).Item("Version"), "1.0")
                        .EntidadFederativa = If(itmBook.HeaderTable.Rows(premio).Item("EntidadFederati") IsNot DBNull.Value, itmBook.HeaderTable.Rows(premio).Item("EntidadFederati"), String.Empty)
                        ' The amount columns fall back to Decimal.MinValue. Only the federal
                        ' entity text decides below whether the row is kept.
                        .MontTotPago = If(itmBook.HeaderTable.Rows(premio).Item("Montopagado") IsNot DBNull.Value, itmBook.HeaderTable.Rows(premio).Item("Montopagado"), Decimal.MinValue)
                        .MontTotPagoExent = If(itmBook.HeaderTable.Rows(premio).Item("Montoexcento") IsNot DBNull.Value, itmBook.HeaderTable.Rows(premio).Item("Montoexcento"), Decimal.MinValue)
                        .MontTotPagoGrav = If(itmBook.HeaderTable.Rows(premio).Item("Montogravado") IsNot DBNull.Value, itmBook.HeaderTable.Rows(premio).Item("Montogravado"), Decimal.MinValue)

                        ' A prize row with a null or empty EntidadFederati column is dropped,
                        ' whatever amounts it carries.
                        If Not String.IsNullOrEmpty(.EntidadFederativa) Then
                            wRetencion.Complementos.Add(wPremio)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_FideicomisoNoEmpresarialBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For fideicomiso = 0 To itmBook.HeaderTable.Rows.Count - 1

                    Dim wFideicomiso As New Retenciones.Complemento.FideicomisonoempresarialEntity
                    With wFideicomiso
                        .Version = If(itmBook.HeaderTable.Rows(fideicomiso).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("Version"), "1.0")
                        ' The deductions part exists only when MontTotEgresPer is stored. When it
                        ' does exist, its IntegracEgresos child is always created, with an empty
                        ' Concepto if the concept column is null. PropDelMontTot is read from the
                        ' same column here and in the income part.
                        .DeduccOSalidas = If(itmBook.HeaderTable.Rows(fideicomiso).Item("MontTotEgresPer") IsNot DBNull.Value,
                               New Retenciones.Complemento.DeduccOSalidasEntity With
                        {
                                    .IntegracEgresos = New Retenciones.Complemento.IntegracEgresosEntity With
                                    {
                                        .Concepto = If(itmBook.HeaderTable.Rows(fideicomiso).Item("ConceptoEgresos") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("ConceptoEgresos"), String.Empty)
                                              },
                                .MontTotEgresPeriodo = If(itmBook.HeaderTable.Rows(fideicomiso).Item("MontTotEgresPer") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("MontTotEgresPer"), Decimal.MinValue),
                                .PartPropDelFideicom = If(itmBook.HeaderTable.Rows(fideicomiso).Item("PartPropDelFide") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("PartPropDelFide"), Decimal.MinValue),
                                .PropDelMontTot = If(itmBook.HeaderTable.Rows(fideicomiso).Item("PropDelMontTot") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("PropDelMontTot"), Decimal.MinValue)
                               },
                               Nothing)
                        ' The income part follows the same rule, keyed on MontTotEntradas, and
                        ' always carries an IntegracIngresos child when built.
                        .IngresosOEntradas = If(itmBook.HeaderTable.Rows(fideicomiso).Item("MontTotEntradas") IsNot DBNull.Value,
                               New Retenciones.Complemento.IngresosOEntradasEntity With
                        {
                                    .IntegracIngresos = New Retenciones.Complemento.IntegracIngresosEntity With
                                    {
                                        .Concepto = If(itmBook.HeaderTable.Rows(fideicomiso).Item("ConceptoIngresos") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("ConceptoIngresos"), String.Empty)
                                              },
                                .MontTotEntradasPeriodo = If(itmBook.HeaderTable.Rows(fideicomiso).Item("MontTotEntradas") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("MontTotEntradas"), Decimal.MinValue),
                                .PartPropAcumDelFideicom = If(itmBook.HeaderTable.Rows(fideicomiso).Item("PartPropAcumDel") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("PartPropAcumDel"), Decimal.MinValue),
                                .PropDelMontTot = If(itmBook.HeaderTable.Rows(fideicomiso).Item("PropDelMontTot") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("PropDelMontTot"), Decimal.MinValue)
                               },
                               Nothing)

                        ' The trust-withholding part is built only when the withheld amount column
                        ' is present. Its description alone does not create it.
                        .RetEfectFideicomiso = If(itmBook.HeaderTable.Rows(fideicomiso).Item("MontRetRelPagFi") IsNot DBNull.Value,
                               New Retenciones.Complemento.RetEfectFideicomisoEntity With {
                                    .DescRetRelPagFideic = If(itmBook.HeaderTable.Rows(fideicomiso).Item("DescRetRelPagFi") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("DescRetRelPagFi"), String.Empty),
                                    .MontRetRelPagFideic = If(itmBook.HeaderTable.Rows(fideicomiso).Item("MontRetRelPagFi") IsNot DBNull.Value, itmBook.HeaderTable.Rows(fideicomiso).Item("MontRetRelPagFi"), Decimal.MinValue)
                               },
                               Nothing)
                        ' A non-business trust row is kept if any of its three parts was built. A
                        ' row with all three key amounts null is dropped.
                        If wFideicomiso.DeduccOSalidas IsNot Nothing OrElse wFideicomiso.IngresosOEntradas IsNot Nothing OrElse wFideicomiso.RetEfectFideicomiso IsNot Nothing Then
                            wRetencion.Complementos.Add(wFideicomiso)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_PlanesDeRetiroBAL.BookName, $"NoRetencin = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For planDeRetiro = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wPlanerRetiro As New Retenciones.Complemento.PlanesderetiroEntity
                    With wPlanerRetiro
                        .Version = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("Version"), "1.0")
                        ' In this section a null boolean column becomes String.Empty, not "NO" as
                        ' in the interest and foreign-payment sections. So "unknown" and "no" stay
                        ' distinct here.
                        .HuboRetirosAnioInmAnt = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("HuRetAnioInmAnt") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(planDeRetiro).Item("HuRetAnioInmAnt")), "SI", "NO"), String.Empty)
                        .HuboRetirosAnioInmAntPer = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("HuRetAnioAntPer") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(planDeRetiro).Item("HuRetAnioAntPer")), "SI", "NO"), String.Empty)
                        .MontIntRealesDevengAniooInmAnt = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("MontIntRealesDe") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("MontIntRealesDe"), Decimal.MinValue)
                        .MontTotAportAnioInmAnterior = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotAportAni") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotAportAni"), Decimal.MinValue)
                        .MontTotExedenteAnioInmAnt = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotExedente") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotExedente"), Decimal.MinValue)
                        .MontTotExentRetiradoAnioInmAnt = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotExentRet") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotExentRet"), Decimal.MinValue)
                        .MontTotRetiradoAnioInmAnt = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotRetirado") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotRetirado"), Decimal.MinValue)
                        .MontTotRetiradoAnioInmAntPer = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotRetAnInA") IsNot DBNull.Value, itmBook.HeaderTable.Rows(planDeRetiro).Item("MontTotRetAnInA"), Decimal.MinValue)
                        .SistemaFinanc = If(itmBook.HeaderTable.Rows(planDeRetiro).Item("SistemaFinanc") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(planDeRetiro).Item("SistemaFinanc")), "SI", "NO"), String.Empty)

                        ' A retirement-plan row is kept only when the prior-year real-interest
                        ' amount was stored.
                        If .MontIntRealesDevengAniooInmAnt <> Decimal.MinValue Then
                            wRetencion.Complementos.Add(wPlanerRetiro)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            itmBook = New CLS_BookDataset(CLS_InteresesHipotecariosBAL.BookName, $"NoRetencin = {folio}")

            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For interesHipo = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wInteresHipo As New Retenciones.Complemento.IntereseshipotecariosEntity
                    With wInteresHipo

                        .Version = If(itmBook.HeaderTable.Rows(interesHipo).Item("Versoin") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("Versoin"), "1.0")
                        ' A null credit-institution flag becomes String.Empty, and stored values
                        ' map through CBool to "SI" or "NO".
                        .CreditoDeInstFinanc = If(itmBook.HeaderTable.Rows(interesHipo).Item("CreditoDeInstFi") IsNot DBNull.Value, If(CBool(itmBook.HeaderTable.Rows(interesHipo).Item("CreditoDeInstFi")), "SI", "NO"), String.Empty)
                        .MontTotIntNominalesDev = If(itmBook.HeaderTable.Rows(interesHipo).Item("MontTotIntNomin") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("MontTotIntNomin"), Decimal.MinValue)
                        .MontTotIntNominalesDevYPag = If(itmBook.HeaderTable.Rows(interesHipo).Item("MoTotIntNDevYP") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("MoTotIntNDevYP"), Decimal.MinValue)
                        .MontTotIntRealPagDeduc = If(itmBook.HeaderTable.Rows(interesHipo).Item("MontTotIntRealP") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("MontTotIntRealP"), Decimal.MinValue)
                        .NumContrato = If(itmBook.HeaderTable.Rows(interesHipo).Item("NumContrato") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("NumContrato"), String.Empty)
                        .PropDeducDelCredit = If(itmBook.HeaderTable.Rows(interesHipo).Item("PropDeducDelCre") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("PropDeducDelCre"), Decimal.MinValue)
                        .SaldoInsoluto = If(itmBook.HeaderTable.Rows(interesHipo).Item("SaldoInsoluto") IsNot DBNull.Value, itmBook.HeaderTable.Rows(interesHipo).Item("SaldoInsoluto"), Decimal.MinValue)

                        ' A mortgage-interest row is kept only when SaldoInsoluto was stored. The
                        ' other amounts alone do not add it.
                        If .SaldoInsoluto <> Decimal.MinValue Then
                            wRetencion.Complementos.Add(wInteresHipo)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            ' This book is filtered on the NoVersion column, using the folio as the value.
            itmBook = New CLS_BookDataset(CLS_OperacionesConDerivadosBAL.BookName, $"NoVersion = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For operacionesConDerivado = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wOpeConDerivado As New Retenciones.Complemento.OperacionesconderivadosEntity
                    With wOpeConDerivado

                        .Version = If(itmBook.HeaderTable.Rows(operacionesConDerivado).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(operacionesConDerivado).Item("Version"), "1.0")

                        .MontGanAcum = If(itmBook.HeaderTable.Rows(operacionesConDerivado).Item("MontGanAcum") IsNot DBNull.Value, itmBook.HeaderTable.Rows(operacionesConDerivado).Item("MontGanAcum"), Decimal.MinValue)
                        .MontPerdDed = If(itmBook.HeaderTable.Rows(operacionesConDerivado).Item("MontPerdDed") IsNot DBNull.Value, itmBook.HeaderTable.Rows(operacionesConDerivado).Item("MontPerdDed"), Decimal.MinValue)
                        ' A derivatives row is kept only when MontGanAcum was stored. A row with
                        ' only MontPerdDed is dropped.
                        If .MontGanAcum <> Decimal.MinValue Then
                            wRetencion.Complementos.Add(wOpeConDerivado)
                        End If
                    End With
                Next
            End If

            itmBook = Nothing
            ' The financial-sector book uses NoRetencion as its key column, spelled differently
            ' from the other complement books.
            itmBook = New CLS_BookDataset(CLS_SectorFinacieroBAL.BookName, $"NoRetencion = {folio}")
            If Not itmBook Is Nothing AndAlso itmBook.HeaderTable.Rows.Count > 0 Then
                If wRetencion.Complementos Is Nothing Then wRetencion.Complementos = New List(Of Retenciones.Complemento.IComplementoEntity)
                For sectorFiananciero = 0 To itmBook.HeaderTable.Rows.Count - 1
                    Dim wSectorFinanciero As New Retenciones.Complemento.SectorFinancieroEntity
                    With wSectorFinanciero

                        .Version = If(itmBook.HeaderTable.Rows(sectorFiananciero).Item("Version") IsNot DBNull.Value, itmBook.HeaderTable.Rows(sectorFiananciero).Item("Version"), "1.0")

                        .DescripFideicom = If(itmBook.HeaderTable.Rows(sectorFiananciero).Item("DescripFideicom") IsNot DBNull.Value, itmBook.HeaderTable.Rows(sectorFiananciero).Item("DescripFideicom"), String.Empty)
                        .IdFideicom = If(itmBook.HeaderTable.Rows(sectorFiananciero).Item("IdFideicom") IsNot DBNull.Value, itmBook.HeaderTable.Rows(sectorFiananciero).Item("IdFideicom"), String.Empty)
                        .NomFideicom = If(itmBook.HeaderTable.Rows(sectorFiananciero).Item("NomFideicom") IsNot DBNull.Value, itmBook.HeaderTable.Rows(sectorFiananciero).Item("NomFideicom"), String.Empty)

                        ' A financial-sector row is kept only when IdFideicom gives non-empty
                        ' text.
                        If Not String.IsNullOrEmpty(.IdFideicom) Then
                            wRetencion.Complementos.Add(wSectorFinanciero)
                        End If
                    End With
                Next
            End If

        End If

        ' The same entity is returned on both paths. Complementos holds items in book order,
        ' starting with share sales and ending with the financial sector, and it may be Nothing or
        ' empty as described above.
        Return wRetencion
    End Function


End Class
End Namespace
