' Builds a withholding entity for one folio. It reads the header row of the main book, then the
' rows of a series of related books, each filtered on a key column equal to the folio. The header
' row fills the Retenciones part (ids, keys, flags, stamping fields) and the issuer, receiver,
' period and totals. A second book supplies the withheld-tax lines. Each remaining book's rows
' become complements of one type, appended to a shared Complementos list in the order the books
' are queried. Every column read substitutes a default for DBNull, and Decimal.MinValue acts as
' the "not present" marker that later decides whether a complement row is kept.
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CFDLib.Utilerias

Namespace BusinessLayer
Partial Public Class CLS_RetencionesBAL

#Region "BD"

    ''' <summary>
    ''' Returns a fresh entity on every call, never Nothing. When no header row matches the folio,
    ''' the Retenciones part carries only the current timestamp and version "1.0", and Emisor,
    ''' Receptor, Periodo and Totales are left untouched by this method. Callers must inspect a
    ''' child part to tell a found folio from a missing one.
    ''' </summary>
    Public Function GetRetencion(folio As Integer) As CFDLib.Entities.Retenciones.RetencionesEntity
        Dim RetencionEntity As New CFDLib.Entities.Retenciones.RetencionesEntity
        RetencionEntity.Retenciones = New CFDLib.Entities.Retenciones.BaseRetencionEntity
        ' FechaExp and Version are set before the lookup, so a missing folio still gets them.
        ' FechaExp reflects the moment of the call, not any stored date.
        RetencionEntity.Retenciones.FechaExp = DateTime.Now
        RetencionEntity.Retenciones.Version = "1.0"
        ' The filter is a plain expression string. Because folio is an Integer, String.Format
        ' renders it as bare digits, e.g. folio 57 gives "Num_doc = 57", with no quoting needed.
        Dim Ds As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(m_BookName, String.Format("Num_doc = {0}", folio))
        ' Only the first header row is used below. Any further rows matching the same Num_doc are
        ' ignored.
        If Ds.HeaderTable IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
            ' Id comes from the argument, not from a column, so it always equals the requested
            ' folio.
            RetencionEntity.Retenciones.Id = folio

            ' A second lookup by book name resolves the numeric book id. It runs only when the
            ' header row was found.
            Dim b As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim mBook As CLS_BookInfo = b.GetBook(m_BookName)
            RetencionEntity.Retenciones.BookId = mBook.Id
            ' Each header field follows one pattern: the raw Object from the row is kept unless it
            ' is DBNull, in which case String.Empty or 0 is used. The Object is converted to the
            ' property's type on assignment, so a stored value that cannot be converted raises an
            ' InvalidCastException rather than falling back to the default.
            RetencionEntity.Retenciones.CveRetenc = If(Ds.HeaderTable.Rows(0)("CveRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CveRet"), String.Empty)
            RetencionEntity.Retenciones.DescRetenc = If(Ds.HeaderTable.Rows(0)("Descr") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Descr"), String.Empty)
            RetencionEntity.Retenciones.Serie = If(Ds.HeaderTable.Rows(0)("serie") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("serie"), String.Empty)
            ' Folio defaults to 0 when null. It is read independently of Num_doc, which drove the
            ' lookup, and of Id, which was taken from the argument.
            RetencionEntity.Retenciones.FolioInt = If(Ds.HeaderTable.Rows(0)("Folio") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Folio"), 0)
            ' IIf evaluates both the row value and the default before choosing, unlike the If
            ' operator used elsewhere. Since both operands are plain reads here, the outcome is
            ' the same, and a null flag becomes 0.
            RetencionEntity.Retenciones.IsCancelled = IIf(Ds.HeaderTable.Rows(0)("isCancelled") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("isCancelled"), 0)
            RetencionEntity.Retenciones.IsGenerated = IIf(Ds.HeaderTable.Rows(0)("isGenerated") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("isGenerated"), 0)
            ' The UUID, certificates, seals and stored XML are taken as stored. A record with
            ' these columns null yields empty strings for each of them.
            RetencionEntity.Retenciones.UUID = IIf(Ds.HeaderTable.Rows(0)("uuid") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("uuid"), String.Empty)
            RetencionEntity.Retenciones.Cert = IIf(Ds.HeaderTable.Rows(0)("Cert") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Cert"), String.Empty)
            RetencionEntity.Retenciones.NumCert = IIf(Ds.HeaderTable.Rows(0)("NumCert") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("NumCert"), String.Empty)
            RetencionEntity.Retenciones.Sello = IIf(Ds.HeaderTable.Rows(0)("Sello") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Sello"), String.Empty)
            RetencionEntity.Retenciones.XML = IIf(Ds.HeaderTable.Rows(0)("xml") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("xml"), String.Empty)
            RetencionEntity.Retenciones.CertificadoSAT = IIf(Ds.HeaderTable.Rows(0)("CertSAT") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CertSAT"), String.Empty)
            RetencionEntity.Retenciones.SelloSAT = IIf(Ds.HeaderTable.Rows(0)("SelloSAT") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("SelloSAT"), String.Empty)
            RetencionEntity.Retenciones.CveDescripción = IIf(Ds.HeaderTable.Rows(0)("CveDescript") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CveDescript"), String.Empty)
            ''Emisor
            RetencionEntity.Emisor = New CFDLib.Entities.Retenciones.EmisorEntity()
            ' Only the issuer's CURP is read from the header. Any other issuer properties stay at
            ' their constructor defaults.
            With RetencionEntity.Emisor
                .CURPE = If(Ds.HeaderTable.Rows(0)("CURPE") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CURPE"), String.Empty)
            End With
            ''Receptor
            RetencionEntity.Receptor = New CFDLib.Entities.Retenciones.ReceptorEntity()
            With RetencionEntity.Receptor
                ' Nacionalidad must be assigned before Nacional because the test that follows
                ' reads it. It is never Nothing here, since DBNull becomes String.Empty.
                .Nacionalidad = If(Ds.HeaderTable.Rows(0)("NacionalidadRec") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("NacionalidadRec"), String.Empty)
                .eMail = If(Ds.HeaderTable.Rows(0)("email") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("email"), String.Empty)
                ' The comparison ignores case and surrounding spaces: " nacional " becomes
                ' "NACIONAL" and selects the domestic receiver. "Extranjero", an empty string or
                ' any other text leaves Nacional as Nothing.
                .Nacional = If(String.Equals(.Nacionalidad.ToUpper().Trim(), "NACIONAL"),
                                New CFDLib.Entities.Retenciones.RNacionalEntity() With {
                                    .CURPR = If(Ds.HeaderTable.Rows(0)("CurpReceptor") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CurpReceptor"), String.Empty),
                                    .NomDenRazSocR = If(Ds.HeaderTable.Rows(0)("RaznSocialRecep") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("RaznSocialRecep"), String.Empty),
                                    .RFCRecep = If(Ds.HeaderTable.Rows(0)("RFCReceptor") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("RFCReceptor"), String.Empty)},
                                       Nothing)
                ' Extranjero is built exactly when Nacional is Nothing, so the receiver always has
                ' one of the two and never both. RaznSocialRecep feeds the name of whichever one
                ' is built.
                .Extranjero = If(.Nacional Is Nothing,
                                 New CFDLib.Entities.Retenciones.RExtranjeroEntity() With {
                                     .NomDenRazSocR = If(Ds.HeaderTable.Rows(0)("RaznSocialRecep") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("RaznSocialRecep"), String.Empty),
                                     .NumRegIdTrib = If(Ds.HeaderTable.Rows(0)("Registrodeident") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Registrodeident"), String.Empty)},
                                      Nothing)
            End With
            ''Periodo
            RetencionEntity.Periodo = New CFDLib.Entities.Retenciones.PeriodoEntity()
            With RetencionEntity.Periodo
                ' A null fiscal year reads as 2004 and a null start or final month reads as 1.
                .Ejerc = If(Ds.HeaderTable.Rows(0)("Ejercicio") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Ejercicio"), 2004)
                .MesIni = If(Ds.HeaderTable.Rows(0)("Mesinicial") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Mesinicial"), 1)
                .MesFin = If(Ds.HeaderTable.Rows(0)("MesFinal") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MesFinal"), 1)
                ' The SAT month fields are kept as strings defaulting to String.Empty, separate
                ' from the numeric MesIni and MesFin just above. No check ties the two pairs
                ' together.
                .MesIniSAT = If(Ds.HeaderTable.Rows(0)("MesinicialSAT") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MesinicialSAT"), String.Empty)
                .MesFinSAT = If(Ds.HeaderTable.Rows(0)("MesFinalSAT") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MesFinalSAT"), String.Empty)
            End With
            ''Totales
            RetencionEntity.Totales = New CFDLib.Entities.Retenciones.TotalesEntity()
            With RetencionEntity.Totales
                ' Header totals default to 0 when null, unlike the complement amounts below, which
                ' default to Decimal.MinValue. A null total is therefore indistinguishable from a
                ' stored zero.
                .MontoTotExent = If(Ds.HeaderTable.Rows(0)("Montoexento") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Montoexento"), 0)
                .MontoTotGrav = If(Ds.HeaderTable.Rows(0)("Montogravado") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Montogravado"), 0)
                ' ElementAtOrDefault(0) and Rows(0) address the same first row here, because the
                ' enclosing check guarantees at least one row. The null test goes through the LINQ
                ' extension while the value comes from the indexer.
                .MontoTotOperacion = If(Ds.HeaderTable.AsEnumerable().ElementAtOrDefault(0)("Montototal") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Montototal"), 0)
                .MontTotRet = If(Ds.HeaderTable.AsEnumerable().ElementAtOrDefault(0)("Montototalreten") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Montototalreten"), 0)
            End With
            ' Ds is reused for every following query. Each assignment replaces the previous
            ' dataset, and nothing from the header dataset is read after this point.
            Ds = Nothing
            ' Withheld-tax lines are linked through the idRet column holding the folio, e.g. folio
            ' 57 gives "idRet = 57".
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_Retencion_ImpRetenidosBAL.BookName, String.Format("{0} = {1}", "idRet", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                ' The list is created only when at least one line exists. A folio without
                ' withheld-tax rows leaves ImpuestosRetenidos as TotalesEntity initialized it.
                RetencionEntity.Totales.ImpuestosRetenidos = New List(Of CFDLib.Entities.Retenciones.ImpRetenidos)()
                ' Rows are visited in the order the dataset returns them, and that order becomes
                ' the list order.
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim detImpRet As New CFDLib.Entities.Retenciones.ImpRetenidos()
                    With detImpRet
                        ' A null base becomes Decimal.MinValue as an absence marker, while a null
                        ' withheld amount becomes 0. Every row is added whatever these values are.
                        .BaseRet = If(Ds.HeaderTable.Rows(i)("BaseImp") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("BaseImp"), Decimal.MinValue)
                        .Impuesto = If(Ds.HeaderTable.Rows(i)("Impuesto") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Impuesto"), String.Empty)
                        .MontoRet = If(Ds.HeaderTable.Rows(i)("montoRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("montoRet"), 0)
                        .TipoPagoRet = If(Ds.HeaderTable.Rows(i)("TipoPagoRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("TipoPagoRet"), String.Empty)
                    End With
                    RetencionEntity.Totales.ImpuestosRetenidos.Add(detImpRet)
                Next
            End If
            Ds = Nothing
            ' Complement books are keyed by a NoRetencin column. This first block assigns a new
            ' list unconditionally, and every later block creates the list only if it is still
            ' Nothing. All complements therefore accumulate in one list, ordered by book and then
            ' by row.
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_EnajenaciondeAccionesBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                ' If this book has rows but none passes the filter below, Complementos remains an
                ' empty list instead of Nothing. The same holds for every later block.
                RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    ' A new entity is built per row, so each matching row can yield its own
                    ' complement.
                    Dim EnajenacionEntity As New CFDLib.Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity()
                    With EnajenacionEntity
                        .ContratoIntermediacion = If(Ds.HeaderTable.Rows(i)("ContratoInterme") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ContratoInterme"), String.Empty)
                        ' Ganancia and Perdida default to Decimal.MinValue, which lets downstream
                        ' code tell a missing amount from a stored zero.
                        .Ganancia = If(Ds.HeaderTable.Rows(i)("Ganancia") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Ganancia"), Decimal.MinValue)
                        .Perdida = If(Ds.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue)
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                    End With
                    ' A row counts as a share-sale complement only when ContratoIntermediacion is
                    ' non-empty. For example, a row with a Ganancia but a null contract is
                    ' dropped.
                    If Not String.IsNullOrEmpty(EnajenacionEntity.ContratoIntermediacion) Then
                        RetencionEntity.Complementos.Add(EnajenacionEntity)
                    End If
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_DividendosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                ' From here on the list is created only if no earlier block created it, so
                ' complements from previous books are preserved.
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim DividendoEntity As New CFDLib.Entities.Retenciones.Complemento.DividendosEntity()
                    With DividendoEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        ' DividOUtil exists only when TipoSocDistrDiv is not null. Each of its
                        ' amount fields falls back to Decimal.MinValue independently.
                        .DividOUtil = If(Ds.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value,
                                         New CFDLib.Entities.Retenciones.Complemento.DividOUtilEntity() With {
                                            .CveTipDivOUtil = If(Ds.HeaderTable.Rows(i)("MontISRAcredRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontISRAcredRet"), String.Empty),
                                            .MontDivAcumExt = If(Ds.HeaderTable.Rows(i)("MontDivAcumExt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontDivAcumExt"), Decimal.MinValue),
                                            .MontDivAcumNal = If(Ds.HeaderTable.Rows(i)("MontDivAcumNal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontDivAcumNal"), Decimal.MinValue),
                                            .MontISRAcredNal = If(Ds.HeaderTable.Rows(i)("MontISRAcredNal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontISRAcredNal"), Decimal.MinValue),
                                            .MontISRAcredRetExtranjero = If(Ds.HeaderTable.Rows(i)("ImporteExtranje") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ImporteExtranje"), Decimal.MinValue),
                                            .MontISRAcredRetMexico = If(Ds.HeaderTable.Rows(i)("MontISRAcrRetEx") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontISRAcrRetEx"), Decimal.MinValue),
                                            .MontRetExtDivExt = If(Ds.HeaderTable.Rows(i)("MontRetExtDivEx") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontRetExtDivEx"), Decimal.MinValue),
                                            .TipoSocDistrDiv = If(Ds.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("TipoSocDistrDiv"), String.Empty)},
                                             Nothing)
                        ' Remanente is built when ProporcionRem has a value or when DividOUtil is
                        ' Nothing. So whenever DividOUtil is missing, a Remanente is guaranteed to
                        ' exist, possibly holding Decimal.MinValue.
                        .Remanente = If(Ds.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value OrElse .DividOUtil Is Nothing,
                                        New CFDLib.Entities.Retenciones.Complemento.RemanenteEntity() With {
                                            .ProporcionRem = If(Ds.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ProporcionRem"), Decimal.MinValue)},
                                            Nothing)
                    End With
                    ' That guarantee keeps this test from dereferencing a Nothing Remanente,
                    ' because OrElse reads Remanente.ProporcionRem only when DividOUtil is
                    ' Nothing. Traced cases: TipoSocDistrDiv set and ProporcionRem null gives
                    ' DividOUtil with Remanente Nothing, and the row is kept. Both null gives a
                    ' Remanente holding Decimal.MinValue, and the row is dropped. TipoSocDistrDiv
                    ' null with ProporcionRem 0.5 gives a kept dividend carrying only Remanente.
                    If DividendoEntity.DividOUtil IsNot Nothing OrElse DividendoEntity.Remanente.ProporcionRem <> Decimal.MinValue Then RetencionEntity.Complementos.Add(DividendoEntity)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_InteresesBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim InteresesEntity As New CFDLib.Entities.Retenciones.Complemento.InteresesEntity()
                    With InteresesEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        .MontIntNominal = If(Ds.HeaderTable.Rows(i)("InteresNominal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("InteresNominal"), Decimal.MinValue)
                        .MontIntReal = If(Ds.HeaderTable.Rows(i)("Interesreal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Interesreal"), Decimal.MinValue)
                        ' The three flags in this block are turned into "SI" or "NO" by converting
                        ' the stored Object to Boolean in the inner If. A null column becomes
                        ' "NO", so these fields are never empty.
                        .OperFinancDerivad = If(Ds.HeaderTable.Rows(i)("Operacinderivad") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("Operacinderivad"), "SI", "NO"), "NO")
                        .Perdida = If(Ds.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue)
                        .RetiroAORESRetInt = If(Ds.HeaderTable.Rows(i)("RetiroAORESRetI") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("RetiroAORESRetI"), "SI", "NO"), "NO")
                        .SistFinanciero = If(Ds.HeaderTable.Rows(i)("Sistemafinancie") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("Sistemafinancie"), "SI", "NO"), "NO")
                    End With
                    ' Only rows with a nominal interest amount are kept. A row whose
                    ' InteresNominal is null ends with MontIntNominal at Decimal.MinValue and is
                    ' skipped, even if other amounts are present.
                    If InteresesEntity.MontIntNominal <> Decimal.MinValue Then RetencionEntity.Complementos.Add(InteresesEntity)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ArrendamientoenFideicomisoBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim ArrendamientoEntity As New CFDLib.Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity()
                    With ArrendamientoEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        .DeduccCorresp = If(Ds.HeaderTable.Rows(i)("DeduccCorresp") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DeduccCorresp"), Decimal.MinValue)
                        .DescrMontOtrosConceptDistr = If(Ds.HeaderTable.Rows(i)("DescrMontOtrosC") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescrMontOtrosC"), String.Empty)
                        .MontOtrosConceptDistr = If(Ds.HeaderTable.Rows(i)("MontOtrosConcep") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontOtrosConcep"), Decimal.MinValue)
                        .MontResFiscDistFibras = If(Ds.HeaderTable.Rows(i)("MontResFiscDist") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontResFiscDist"), Decimal.MinValue)
                        .MontTotRet = If(Ds.HeaderTable.Rows(i)("MontTotRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotRet"), Decimal.MinValue)
                        .PagProvEfecPorFiduc = If(Ds.HeaderTable.Rows(i)("PagProvEfecPorF") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PagProvEfecPorF"), Decimal.MinValue)
                        .RendimFideicom = If(Ds.HeaderTable.Rows(i)("RendimFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("RendimFideicom"), Decimal.MinValue)
                    End With
                    ' Inclusion depends solely on PagProvEfecPorFiduc. A row with every other
                    ' amount filled but a null PagProvEfecPorF is dropped.
                    If ArrendamientoEntity.PagProvEfecPorFiduc <> Decimal.MinValue Then RetencionEntity.Complementos.Add(ArrendamientoEntity)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PagosaExtranjerosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim PagoExtranjeroEntity As New CFDLib.Entities.Retenciones.Complemento.PagosaextranjerosEntity()
                    With PagoExtranjeroEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        ' A null flag maps to "NO". That steers the row toward the non-beneficiary
                        ' branch below whenever a country of residence is present.
                        .EsBenefEfectDelCobro = If(Ds.HeaderTable.Rows(i)("EsBenefEfectDelCobro") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("EsBenefEfectDelCobro"), "SI", "NO"), "NO")
                        ' EsBenefEfectDelCobro is always "SI" or "NO" at this point.
                        ' NoBeneficiario is built exactly when the flag is not "SI" and
                        ' PaisDeResidPara has a value. Beneficiario below is built only when
                        ' NoBeneficiario is Nothing, so a row never carries both.
                        .NoBeneficiario = If(.EsBenefEfectDelCobro <> "SI" AndAlso Ds.HeaderTable.Rows(i)("PaisDeResidPara") IsNot DBNull.Value,
                                             New CFDLib.Entities.Retenciones.Complemento.PENoBeneficiarioEntity() With
                                             {
                                                 .ConceptoPago = If(Ds.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ConceptoPago"), String.Empty),
                                                 .DescripcionConcepto = If(Ds.HeaderTable.Rows(i)("DescripcionConc") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescripcionConc"), String.Empty),
                                                 .PaisDeResidParaEfecFisc = If(Ds.HeaderTable.Rows(i)("PaisDeResidPara") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PaisDeResidPara"), String.Empty)
                                             },
                                             Nothing)
                        .Beneficiario = If(.NoBeneficiario Is Nothing,
                                           New CFDLib.Entities.Retenciones.Complemento.PEBeneficiarioEntity() With
                                           {
                                               .ConceptoPago = If(Ds.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ConceptoPago"), String.Empty),
                                               .DescripcionConcepto = If(Ds.HeaderTable.Rows(i)("DescripcionConc") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescripcionConc"), String.Empty),
                                               .CURP = If(Ds.HeaderTable.Rows(i)("CURP") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("CURP"), String.Empty),
                                               .NomDenRazSocB = If(Ds.HeaderTable.Rows(i)("NomDenRazSocB") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("NomDenRazSocB"), String.Empty),
                                               .RFC = If(Ds.HeaderTable.Rows(i)("RFC") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("RFC"), String.Empty)
                                           },
                                           Nothing)
                    End With
                    ' The row is kept when it has a non-beneficiary part, or a beneficiary with a
                    ' non-empty name. For example, flag "NO" with PaisDeResidPara set keeps the
                    ' row through NoBeneficiario. Flag "SI" with an empty NomDenRazSocB builds a
                    ' Beneficiario but drops the row.
                    If PagoExtranjeroEntity.NoBeneficiario IsNot Nothing OrElse (PagoExtranjeroEntity.Beneficiario IsNot Nothing AndAlso Not String.IsNullOrEmpty(PagoExtranjeroEntity.Beneficiario.NomDenRazSocB)) Then RetencionEntity.Complementos.Add(PagoExtranjeroEntity)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PremiosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim PremioEntity As New CFDLib.Entities.Retenciones.Complemento.PremiosEntity()
                    With PremioEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        .EntidadFederativa = If(Ds.HeaderTable.Rows(i)("EntidadFederati") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("EntidadFederati"), String.Empty)
                        ' The prize amounts come from the Montopagado, Montoexcento and
                        ' Montogravado columns, each defaulting to Decimal.MinValue when null.
                        .MontTotPago = If(Ds.HeaderTable.Rows(i)("Montopagado") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Montopagado"), Decimal.MinValue)
                        .MontTotPagoExent = If(Ds.HeaderTable.Rows(i)("Montoexcento") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Montoexcento"), Decimal.MinValue)
                        .MontTotPagoGrav = If(Ds.HeaderTable.Rows(i)("Montogravado") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Montogravado"), Decimal.MinValue)
                    End With
                    ' Only EntidadFederativa decides inclusion, so a kept prize complement may
                    ' carry Decimal.MinValue in all of its amounts.
                    If Not String.IsNullOrEmpty(PremioEntity.EntidadFederativa) Then RetencionEntity.Complementos.Add(PremioEntity)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_FideicomisoNoEmpresarialBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim FideicomisoNoEmpresarial As New CFDLib.Entities.Retenciones.Complemento.FideicomisonoempresarialEntity()
                    With FideicomisoNoEmpresarial
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        ' Each trust part is gated on its own amount column: DeduccOSalidas on
                        ' MontTotEgresPer, IngresosOEntradas on MontTotEntradas, and
                        ' RetEfectFideicomiso on MontRetRelPagFi. When the expense part is built,
                        ' its IntegracEgresos object is always created, holding String.Empty if
                        ' the concept column is null.
                        .DeduccOSalidas = If(Ds.HeaderTable.Rows(i)("MontTotEgresPer") IsNot DBNull.Value,
                                            New CFDLib.Entities.Retenciones.Complemento.DeduccOSalidasEntity() With
                                            {
                                                .IntegracEgresos = New CFDLib.Entities.Retenciones.Complemento.IntegracEgresosEntity() With
                                                {
                                                    .Concepto = If(Ds.HeaderTable.Rows(i)("ConceptoEgresos") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ConceptoEgresos"), String.Empty)
                                                },
                                                .MontTotEgresPeriodo = If(Ds.HeaderTable.Rows(i)("MontTotEgresPer") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotEgresPer"), Decimal.MinValue),
                                                .PartPropDelFideicom = If(Ds.HeaderTable.Rows(i)("PartPropDelFide") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PartPropDelFide"), Decimal.MinValue),
                                                .PropDelMontTot = If(Ds.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue)
                                            },
                                            Nothing)
                        ' The income part mirrors the expense part and always creates
                        ' IntegracIngresos. PropDelMontTot is read into both parts from the same
                        ' column, so they carry the same proportion.
                        .IngresosOEntradas = If(Ds.HeaderTable.Rows(i)("MontTotEntradas") IsNot DBNull.Value,
                                            New CFDLib.Entities.Retenciones.Complemento.IngresosOEntradasEntity() With
                                            {
                                                .IntegracIngresos = New CFDLib.Entities.Retenciones.Complemento.IntegracIngresosEntity() With
                                                {
                                                    .Concepto = If(Ds.HeaderTable.Rows(i)("ConceptoIngresos") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ConceptoIngresos"), String.Empty)
                                                },
                                                .MontTotEntradasPeriodo = If(Ds.HeaderTable.Rows(i)("MontTotEntradas") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotEntradas"), Decimal.MinValue),
                                                .PartPropAcumDelFideicom = If(Ds.HeaderTable.Rows(i)("PartPropAcumDel") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PartPropAcumDel"), Decimal.MinValue),
                                                .PropDelMontTot = If(Ds.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue)
                                            },
                                            Nothing)
                        .RetEfectFideicomiso = If(Ds.HeaderTable.Rows(i)("MontRetRelPagFi") IsNot DBNull.Value,
                                            New CFDLib.Entities.Retenciones.Complemento.RetEfectFideicomisoEntity() With
                                            {
                                                .DescRetRelPagFideic = If(Ds.HeaderTable.Rows(i)("DescRetRelPagFi") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescRetRelPagFi"), String.Empty),
                                                .MontRetRelPagFideic = If(Ds.HeaderTable.Rows(i)("MontRetRelPagFi") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontRetRelPagFi"), Decimal.MinValue)
                                            },
                                            Nothing)
                    End With
                    ' A trust row is kept if any one of its three parts exists. A row with all
                    ' three gating amounts null is dropped.
                    If FideicomisoNoEmpresarial.DeduccOSalidas IsNot Nothing OrElse FideicomisoNoEmpresarial.IngresosOEntradas IsNot Nothing OrElse FideicomisoNoEmpresarial.RetEfectFideicomiso IsNot Nothing Then RetencionEntity.Complementos.Add(FideicomisoNoEmpresarial)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PlanesDeRetiroBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim PlanesDeRetiroEntity As New CFDLib.Entities.Retenciones.Complemento.PlanesderetiroEntity()
                    With PlanesDeRetiroEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        ' Here a null flag becomes String.Empty rather than "NO", unlike the
                        ' interest and foreign-payment blocks. Downstream code can therefore see
                        ' "SI", "NO" or an empty string.
                        .HuboRetirosAnioInmAnt = If(Ds.HeaderTable.Rows(i)("HuRetAnioInmAnt") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("HuRetAnioInmAnt"), "SI", "NO"), String.Empty)
                        .HuboRetirosAnioInmAntPer = If(Ds.HeaderTable.Rows(i)("HuRetAnioAntPer") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("HuRetAnioAntPer"), "SI", "NO"), String.Empty)
                        .MontIntRealesDevengAniooInmAnt = If(Ds.HeaderTable.Rows(i)("MontIntRealesDe") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontIntRealesDe"), Decimal.MinValue)
                        .MontTotAportAnioInmAnterior = If(Ds.HeaderTable.Rows(i)("MontTotAportAni") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotAportAni"), Decimal.MinValue)
                        .MontTotExedenteAnioInmAnt = If(Ds.HeaderTable.Rows(i)("MontTotExedente") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotExedente"), Decimal.MinValue)
                        .MontTotExentRetiradoAnioInmAnt = If(Ds.HeaderTable.Rows(i)("MontTotExentRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotExentRet"), Decimal.MinValue)
                        .MontTotRetiradoAnioInmAnt = If(Ds.HeaderTable.Rows(i)("MontTotRetirado") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotRetirado"), Decimal.MinValue)
                        .MontTotRetiradoAnioInmAntPer = If(Ds.HeaderTable.Rows(i)("MontTotRetAnInA") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotRetAnInA"), Decimal.MinValue)
                        .SistemaFinanc = If(Ds.HeaderTable.Rows(i)("SistemaFinanc") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("SistemaFinanc"), "SI", "NO"), String.Empty)
                    End With
                    ' Kept only when MontIntRealesDe is present, whatever the other amounts hold.
                    If PlanesDeRetiroEntity.MontIntRealesDevengAniooInmAnt <> Decimal.MinValue Then RetencionEntity.Complementos.Add(PlanesDeRetiroEntity)
                Next
            End If
            Ds = Nothing
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_InteresesHipotecariosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim InteresesEntity As New CFDLib.Entities.Retenciones.Complemento.IntereseshipotecariosEntity()
                    With InteresesEntity
                        ' The version comes from this book's Versoin column, falling back to "1.0"
                        ' when null.
                        .Version = If(Ds.HeaderTable.Rows(i)("Versoin") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Versoin"), "1.0")
                        ' CreditoDeInstFinanc uses the same SI/NO/empty mapping as the
                        ' retirement-plan flags.
                        .CreditoDeInstFinanc = If(Ds.HeaderTable.Rows(i)("CreditoDeInstFi") IsNot DBNull.Value, If(Ds.HeaderTable.Rows(i)("CreditoDeInstFi"), "SI", "NO"), String.Empty)
                        .MontTotIntNominalesDev = If(Ds.HeaderTable.Rows(i)("MontTotIntNomin") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotIntNomin"), Decimal.MinValue)
                        .MontTotIntNominalesDevYPag = If(Ds.HeaderTable.Rows(i)("MoTotIntNDevYP") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MoTotIntNDevYP"), Decimal.MinValue)
                        .MontTotIntRealPagDeduc = If(Ds.HeaderTable.Rows(i)("MontTotIntRealP") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotIntRealP"), Decimal.MinValue)
                        .NumContrato = If(Ds.HeaderTable.Rows(i)("NumContrato") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("NumContrato"), String.Empty)
                        .PropDeducDelCredit = If(Ds.HeaderTable.Rows(i)("PropDeducDelCre") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PropDeducDelCre"), Decimal.MinValue)
                        .SaldoInsoluto = If(Ds.HeaderTable.Rows(i)("SaldoInsoluto") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("SaldoInsoluto"), Decimal.MinValue)
                    End With
                    ' SaldoInsoluto alone decides whether a mortgage-interest row is kept.
                    If InteresesEntity.SaldoInsoluto <> Decimal.MinValue Then RetencionEntity.Complementos.Add(InteresesEntity)
                Next
            End If
            Ds = Nothing
            ' This book is filtered on NoVersion equal to the folio, not on NoRetencin. For
            ' example, folio 57 produces "NoVersion = 57".
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_OperacionesConDerivadosBAL.BookName, String.Format("{0} = {1}", "NoVersion", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim OperacionesConDerivados As New CFDLib.Entities.Retenciones.Complemento.OperacionesconderivadosEntity()
                    With OperacionesConDerivados
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        .MontGanAcum = If(Ds.HeaderTable.Rows(i)("MontGanAcum") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontGanAcum"), Decimal.MinValue)
                        .MontPerdDed = If(Ds.HeaderTable.Rows(i)("MontPerdDed") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontPerdDed"), Decimal.MinValue)
                    End With
                    ' Rows with a null MontGanAcum are dropped even when MontPerdDed has a value.
                    If OperacionesConDerivados.MontGanAcum <> Decimal.MinValue Then RetencionEntity.Complementos.Add(OperacionesConDerivados)
                Next
            End If
            Ds = Nothing
            ' The sector-financial book is filtered on a NoRetencion column, e.g. "NoRetencion =
            ' 57" for folio 57.
            Ds = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_SectorFinacieroBAL.BookName, String.Format("{0} = {1}", "NoRetencion", folio))
            If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                If RetencionEntity.Complementos Is Nothing Then RetencionEntity.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                For i As Integer = 0 To Ds.HeaderTable.Rows.Count - 1 Step 1
                    Dim SectorFinancieroEntity As New CFDLib.Entities.Retenciones.Complemento.SectorFinancieroEntity()
                    With SectorFinancieroEntity
                        .Version = If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "1.0")
                        .DescripFideicom = If(Ds.HeaderTable.Rows(i)("DescripFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescripFideicom"), String.Empty)
                        .IdFideicom = If(Ds.HeaderTable.Rows(i)("IdFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("IdFideicom"), String.Empty)
                        .NomFideicom = If(Ds.HeaderTable.Rows(i)("NomFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("NomFideicom"), String.Empty)
                    End With
                    ' Kept only when IdFideicom is non-empty. This is the last book queried, so
                    ' its complements end the list.
                    If Not String.IsNullOrEmpty(SectorFinancieroEntity.IdFideicom) Then RetencionEntity.Complementos.Add(SectorFinancieroEntity)
                Next
            End If
        End If
        ' The same object built at the top is returned in every case. When the header lookup found
        ' nothing, all tax-line and complement queries were skipped, so no other book is read for
        ' a missing folio.
        Return RetencionEntity
    End Function
#End Region

End Class
End Namespace
