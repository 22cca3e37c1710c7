' Builds one retention document entity, version "2.0", for a given folio by reading records from
' several named books through CLS_BookDataset and copying their columns into the CFDLib retention
' entity graph. A header book, named by the class field m_BookName, supplies the top-level data,
' receptor, period and totals. The withheld-tax book and a sequence of complement books are then
' queried with the same folio, and each matching row becomes an item in the totals or complement
' list. Every column read falls back to a default when the value is DBNull, and many numeric
' defaults are Decimal.MinValue, which later tests treat as "no value" when deciding whether a
' complement row is kept. All secondary queries run only when the header row exists.
Imports System.Xml
Imports CFDLib
Imports CFDLib.CFD_3_2
Imports CFDLib.Cfd
Imports CFDLib.Entities
Imports CFDLib.Catalogos
Imports CFDLib.Comprobante
Imports CFDLib.Entities.Retenciones
Imports CFDLib.SAT
Imports Evrera.Core
Imports MinetraLogic
Imports MinetraLogic.Catalogos
Imports LORVAVEX.MINETRA.CoreFoundation.Security.Cryptography
Imports CFDLib.DotNetCore
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace BusinessLayer
    Partial Public Class CLS_RetencionesBAL
        ''' <summary>
        ''' Returns a new entity even when the folio is not found. In that case only FechaExp and
        ''' Version are set, and Emisor, Receptor, Periodo, Totales and Complementos stay Nothing,
        ''' so a Nothing Receptor tells a caller that no header row matched. The single variable
        ''' tdsH is reused for every book query and replaced before each block, so its contents are
        ''' only meaningful inside the block that loaded it.
        ''' </summary>
        Public Function GetRetencion20(ByVal folio As Integer) As Entities.Retenciones.RetencionesEntity
            Dim retencionEntity As New Entities.Retenciones.RetencionesEntity
            retencionEntity.Retenciones = New BaseRetencionEntity

            ' FechaExp is stamped with the local time of the call rather than read from the stored
            ' record, so two calls for the same folio yield different expedition dates.
            retencionEntity.Retenciones.FechaExp = Date.Now
            retencionEntity.Retenciones.Version = "2.0"

            ' The filter is built by plain formatting, so folio 125 gives "Num_doc = 125". The
            ' header book is expected to hold one row per document, and only row 0 is read below
            ' even if more rows match.
            Dim tdsH As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(Me.m_BookName, String.Format("Num_doc = {0}", folio))
            'mostramos el reglon 0, para este nos debe regresar el primer registro ya que solamente
            'debe existir un solo documento.
            If tdsH.HeaderTable IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then

                ' Id and every other header field are assigned only inside this branch, which is
                ' the one place the method treats the folio as found.
                retencionEntity.Retenciones.Id = folio

                ' The book record is looked up by the same name used for the header query, and its
                ' Id is stored as BookId on the document.
                Dim bkBAL As New CLS_Book
                Dim bkInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bkBAL.GetBook(Me.m_BookName)
                retencionEntity.Retenciones.BookId = bkInfo.Id

                ' Every header column uses the same pattern: a DBNull cell is replaced by a
                ' default (String.Empty for text), and a non-null cell is passed on as Object and
                ' converted to the property's type on assignment.
                retencionEntity.Retenciones.CveRetenc = If(tdsH.HeaderTable.Rows(0).Item("CveRet") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("CveRet"), String.Empty)
                retencionEntity.Retenciones.DescRetenc = If(tdsH.HeaderTable.Rows(0).Item("Descr") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Descr"), String.Empty)
                retencionEntity.Retenciones.Serie = If(tdsH.HeaderTable.Rows(0).Item("serie") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("serie"), String.Empty)


                ' A missing Folio becomes 0, so a FolioInt of 0 means no stored folio rather than
                ' a real number.
                retencionEntity.Retenciones.FolioInt = If(tdsH.HeaderTable.Rows(0).Item("Folio") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Folio"), 0)

                ' These lines use IIf, which evaluates both the cell read and the default before
                ' choosing, and returns Object that is converted on assignment. Missing flags
                ' default to False and missing text to String.Empty.
                retencionEntity.Retenciones.IsCancelled = IIf(tdsH.HeaderTable.Rows(0).Item("isCancelled") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("isCancelled"), False)
                retencionEntity.Retenciones.IsGenerated = IIf(tdsH.HeaderTable.Rows(0).Item("isGenerated") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("isGenerated"), False)
                retencionEntity.Retenciones.UUID = IIf(tdsH.HeaderTable.Rows(0).Item("uuid") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("uuid"), String.Empty)
                retencionEntity.Retenciones.Cert = IIf(tdsH.HeaderTable.Rows(0).Item("Cert") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Cert"), String.Empty)
                retencionEntity.Retenciones.NumCert = IIf(tdsH.HeaderTable.Rows(0).Item("NumCert") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("NumCert"), String.Empty)
                retencionEntity.Retenciones.Sello = IIf(tdsH.HeaderTable.Rows(0).Item("Sello") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Sello"), String.Empty)
                retencionEntity.Retenciones.XML = IIf(tdsH.HeaderTable.Rows(0).Item("xml") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("xml"), String.Empty)
                retencionEntity.Retenciones.CertificadoSAT = IIf(tdsH.HeaderTable.Rows(0).Item("CertSAT") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("CertSAT"), String.Empty)
                retencionEntity.Retenciones.SelloSAT = IIf(tdsH.HeaderTable.Rows(0).Item("SelloSAT") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("SelloSAT"), String.Empty)
                retencionEntity.Retenciones.CveDescripción = IIf(tdsH.HeaderTable.Rows(0).Item("CveDescript") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("CveDescript"), String.Empty)


                ' Emisor is created empty; this method fills none of its members.
                retencionEntity.Emisor = New EmisorEntity


                retencionEntity.Receptor = New ReceptorEntity
                ' A DBNull nationality becomes String.Empty, which does not match "NACIONAL" in
                ' the test below and therefore selects the foreign receptor branch.
                retencionEntity.Receptor.Nacionalidad = If(tdsH.HeaderTable.Rows(0).Item("NacionalidadRec") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("NacionalidadRec"), String.Empty)
                retencionEntity.Receptor.eMail = If(tdsH.HeaderTable.Rows(0).Item("email") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("email"), String.Empty)

                ' The stored text is upper-cased and trimmed before the comparison, so " nacional
                ' " and "Nacional" both select the national receptor. Any other value, including
                ' an empty one, falls to the Else branch.
                If String.Equals(retencionEntity.Receptor.Nacionalidad.ToUpper.Trim, "NACIONAL") Then
                    retencionEntity.Receptor.Nacional = New RNacionalEntity
                    retencionEntity.Receptor.Nacional.CURPR = If(tdsH.HeaderTable.Rows(0).Item("CurpReceptor") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("CurpReceptor"), String.Empty)
                    retencionEntity.Receptor.Nacional.NomDenRazSocR = If(tdsH.HeaderTable.Rows(0).Item("RaznSocialRecep") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("RaznSocialRecep"), String.Empty)
                    retencionEntity.Receptor.Nacional.RFCRecep = If(tdsH.HeaderTable.Rows(0).Item("RFCReceptor") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("RFCReceptor"), String.Empty)
                    retencionEntity.Receptor.Nacional.DomicilioFiscalR = If(tdsH.HeaderTable.Rows(0).Item("DomicilioFiscalR") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("DomicilioFiscalR"), String.Empty)
                Else
                    ' Nacional is set explicitly to Nothing here, and that is what drives the next
                    ' test to build the foreign receptor.
                    retencionEntity.Receptor.Nacional = Nothing
                End If

                ' Because Nacional was assigned in both branches above, exactly one of Nacional
                ' and Extranjero ends up non-null. RaznSocialRecep feeds the name of whichever one
                ' is built.
                If retencionEntity.Receptor.Nacional IsNot Nothing Then
                    retencionEntity.Receptor.Extranjero = Nothing
                Else
                    retencionEntity.Receptor.Extranjero = New RExtranjeroEntity
                    retencionEntity.Receptor.Extranjero.NomDenRazSocR = If(tdsH.HeaderTable.Rows(0).Item("RaznSocialRecep") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("RaznSocialRecep"), String.Empty)
                    retencionEntity.Receptor.Extranjero.NumRegIdTrib = If(tdsH.HeaderTable.Rows(0).Item("Registrodeident") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Registrodeident"), String.Empty)
                End If

                ' In the period, a missing year defaults to 1, and missing start and end months
                ' default to an empty string.
                retencionEntity.Periodo = New PeriodoEntity
                With retencionEntity.Periodo
                    .Ejerc = If(tdsH.HeaderTable.Rows(0).Item("Ejercicio") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Ejercicio"), 1)
                    .MesIniSAT = If(tdsH.HeaderTable.Rows(0).Item("MesinicialSAT") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("MesinicialSAT"), "")
                    .MesFinSAT = If(tdsH.HeaderTable.Rows(0).Item("MesFinalSAT") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("MesFinalSAT"), "")
                End With

                ' Totals default to 0 when a cell is DBNull, unlike the complement amounts further
                ' down, which default to Decimal.MinValue.
                retencionEntity.Totales = New TotalesEntity
                With retencionEntity.Totales
                    .MontoTotExent = If(tdsH.HeaderTable.Rows(0).Item("Montoexento") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Montoexento"), 0)
                    .MontoTotGrav = If(tdsH.HeaderTable.Rows(0).Item("Montogravado") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Montogravado"), 0)
                    .MontoTotOperacion = If(tdsH.HeaderTable.Rows(0).Item("Montototal") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Montototal"), 0)
                    ' MontTotRet here is the header-level withheld total. It is read directly from
                    ' the header row and is not computed from the ImpuestosRetenidos entries
                    ' loaded below.
                    .MontTotRet = If(tdsH.HeaderTable.Rows(0).Item("Montototalreten") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("Montototalreten"), 0)
                    .UtilidadBimestral = If(tdsH.HeaderTable.Rows(0).Item("UtilidadBimestral") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("UtilidadBimestral"), 0)
                    .ISRCorrespondiente = If(tdsH.HeaderTable.Rows(0).Item("ISRCorrespondiente") IsNot DBNull.Value, tdsH.HeaderTable.Rows(0).Item("ISRCorrespondiente"), 0)
                End With


                ''Lllenamos los impuestos retenidos.
                tdsH = Nothing
                ' The header dataset is replaced by the withheld-tax book filtered on idRet, for
                ' example "idRet = 125" for folio 125. Every matching row becomes one ImpRetenidos
                ' entry, kept in row order.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_Retencion_ImpRetenidosBAL.BookName, String.Format("{0} = {1}", "idRet", folio))
                ' The list is created only when rows exist. When the folio has no withheld taxes,
                ' ImpuestosRetenidos keeps whatever value a new TotalesEntity gives it.
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    retencionEntity.Totales.ImpuestosRetenidos = New Generic.List(Of ImpRetenidos)
                    For x As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim impRetenido As New ImpRetenidos
                        With impRetenido
                            ' A missing base becomes Decimal.MinValue, while a missing withheld
                            ' amount becomes 0, so the two defaults differ within the same entry.
                            ' No withheld-tax row is filtered out.
                            .BaseRet = If(tdsH.HeaderTable.Rows(x).Item("BaseImp") IsNot DBNull.Value, tdsH.HeaderTable.Rows(x).Item("BaseImp"), Decimal.MinValue)
                            .Impuesto = If(tdsH.HeaderTable.Rows(x).Item("Impuesto") IsNot DBNull.Value, tdsH.HeaderTable.Rows(x).Item("Impuesto"), String.Empty)
                            .MontoRet = If(tdsH.HeaderTable.Rows(x).Item("montoRet") IsNot DBNull.Value, tdsH.HeaderTable.Rows(x).Item("montoRet"), 0)
                            .TipoPagoRetSAT = If(tdsH.HeaderTable.Rows(x).Item("TipoPagoRetSAT") IsNot DBNull.Value, tdsH.HeaderTable.Rows(x).Item("TipoPagoRetSAT"), String.Empty)
                        End With
                        retencionEntity.Totales.ImpuestosRetenidos.Add(impRetenido)
                    Next
                End If


                tdsH = Nothing
                ' Complement books are queried on the NoRetencin column. When this first
                ' complement block finds rows, it always creates a new Complementos list. Every
                ' later block creates the list only if it is still Nothing, so all blocks share
                ' one list that accumulates complements in book order.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_EnajenaciondeAccionesBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    ' If this book has rows but all of them are dropped by the test below,
                    ' Complementos is left as an empty list rather than Nothing.
                    retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoEnajenacionAcc As New Complemento.EnajenacionDeAccionesEntity
                        With complementoEnajenacionAcc
                            .ContratoIntermediacion = If(tdsH.HeaderTable.Rows(i).Item("ContratoInterme") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ContratoInterme"), String.Empty)
                            .Ganancia = If(tdsH.HeaderTable.Rows(i).Item("Ganancia") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Ganancia"), Decimal.MinValue)
                            .Perdida = If(tdsH.HeaderTable.Rows(i).Item("Perdida") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Perdida"), Decimal.MinValue)
                            ' A DBNull Version defaults to "1.0", and the same default is used in
                            ' every complement block.
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                        End With
                        ' A row is kept only when ContratoIntermediacion is non-empty. For
                        ' example, a row with ContratoInterme DBNull becomes String.Empty and is
                        ' skipped.
                        If Not String.IsNullOrEmpty(complementoEnajenacionAcc.ContratoIntermediacion) Then
                            retencionEntity.Complementos.Add(complementoEnajenacionAcc)
                        End If
                    Next
                End If


                tdsH = Nothing
                ' Dividend rows use the same NoRetencin filter, and each row may produce a
                ' DividOUtil part, a Remanente part, or both.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_DividendosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoDividendos As New Complemento.DividendosEntity
                        With complementoDividendos
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            ' DividOUtil is built only when TipoSocDistrDiv has a value and is
                            ' Nothing otherwise. Inside it, each DBNull amount becomes
                            ' Decimal.MinValue and each DBNull text becomes String.Empty.
                            .DividOUtil = If(tdsH.HeaderTable.Rows(i).Item("TipoSocDistrDiv") IsNot DBNull.Value, New Complemento.DividOUtilEntity With { _
                                                                                                                  .CveTipDivOUtil = If(tdsH.HeaderTable.Rows(i).Item("MontISRAcredRet") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontISRAcredRet"), String.Empty), _
                                                                                                                  .MontDivAcumExt = If(tdsH.HeaderTable.Rows(i).Item("MontDivAcumExt") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontDivAcumExt"), Decimal.MinValue), _
                                                                                                                  .MontDivAcumNal = If(tdsH.HeaderTable.Rows(i).Item("MontDivAcumNal") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontDivAcumNal"), Decimal.MinValue), _
                                                                                                                  .MontISRAcredNal = If(tdsH.HeaderTable.Rows(i).Item("MontISRAcredNal") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontISRAcredNal"), Decimal.MinValue), _
                                                                                                                  .MontISRAcredRetExtranjero = If(tdsH.HeaderTable.Rows(i).Item("ImporteExtranje") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ImporteExtranje"), Decimal.MinValue), _
                                                                                                                  .MontISRAcredRetMexico = If(tdsH.HeaderTable.Rows(i).Item("MontISRAcrRetEx") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontISRAcrRetEx"), Decimal.MinValue), _
                                                                                                                  .MontRetExtDivExt = If(tdsH.HeaderTable.Rows(i).Item("MontRetExtDivEx") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontRetExtDivEx"), Decimal.MinValue), _
                                                                                                                  .TipoSocDistrDiv = If(tdsH.HeaderTable.Rows(i).Item("TipoSocDistrDiv") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("TipoSocDistrDiv"), String.Empty) _
                                                                                                                  }, Nothing)
                            ' Remanente is built when ProporcionRem has a value or when DividOUtil
                            ' was not built. In the second case, if ProporcionRem is also DBNull,
                            ' the entity exists with ProporcionRem equal to Decimal.MinValue.
                            ' Because this line reads .DividOUtil, it depends on the assignment
                            ' above running first.
                            .Remanente = If(tdsH.HeaderTable.Rows(i).Item("ProporcionRem") IsNot DBNull.Value OrElse .DividOUtil Is Nothing, New Complemento.RemanenteEntity With { _
                                                                                                      .ProporcionRem = If(tdsH.HeaderTable.Rows(i).Item("ProporcionRem") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ProporcionRem"), Decimal.MinValue) _
                                                                                                      }, Nothing)
                        End With

                        ' The OrElse short-circuit matters here. When DividOUtil exists, Remanente
                        ' may be Nothing and is never touched. When DividOUtil is Nothing,
                        ' Remanente was always built above, so reading ProporcionRem is reached
                        ' only then. Example: with TipoSocDistrDiv and ProporcionRem both DBNull,
                        ' DividOUtil is Nothing and ProporcionRem is Decimal.MinValue, so the row
                        ' is dropped.
                        If complementoDividendos.DividOUtil IsNot Nothing OrElse complementoDividendos.Remanente.ProporcionRem <> Decimal.MinValue Then
                            retencionEntity.Complementos.Add(complementoDividendos)
                        End If
                    Next

                End If

                tdsH = Nothing
                ' Interest rows are loaded with the same NoRetencin filter on folio.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_InteresesBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then

                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoIntereses As New Complemento.InteresesEntity
                        With complementoIntereses
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            .MontIntNominal = If(tdsH.HeaderTable.Rows(i).Item("InteresNominal") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("InteresNominal"), Decimal.MinValue)
                            .MontIntReal = If(tdsH.HeaderTable.Rows(i).Item("Interesreal") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Interesreal"), Decimal.MinValue)
                            ' The inner If receives the cell as Object and converts it to Boolean.
                            ' True gives "SI", false gives "NO", and DBNull gives "NO" without any
                            ' conversion. RetiroAORESRetI and Sistemafinancie follow the same
                            ' mapping. A cell whose content cannot convert to Boolean raises a
                            ' cast exception here.
                            .OperFinancDerivad = If(tdsH.HeaderTable.Rows(i).Item("Operacinderivad") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("Operacinderivad"), "SI", "NO"), "NO")
                            .Perdida = If(tdsH.HeaderTable.Rows(i).Item("Perdida") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Perdida"), Decimal.MinValue)
                            .RetiroAORESRetInt = If(tdsH.HeaderTable.Rows(i).Item("RetiroAORESRetI") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("RetiroAORESRetI"), "SI", "NO"), "NO")
                            .SistFinanciero = If(tdsH.HeaderTable.Rows(i).Item("Sistemafinancie") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("Sistemafinancie"), "SI", "NO"), "NO")
                        End With

                        ' An interest row is kept only when InteresNominal was present. A DBNull
                        ' nominal interest leaves Decimal.MinValue, and the row is skipped.
                        If complementoIntereses.MontIntNominal <> Decimal.MinValue Then
                            retencionEntity.Complementos.Add(complementoIntereses)
                        End If
                    Next


                End If

                tdsH = Nothing
                ' Lease-in-trust rows are loaded by NoRetencin, one complement per kept row.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ArrendamientoenFideicomisoBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then

                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoArrendamientoEnFideicomiso As New Complemento.ArrendamientoenfideicomisoEntity

                        With complementoArrendamientoEnFideicomiso
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            .DeduccCorresp = If(tdsH.HeaderTable.Rows(i).Item("DeduccCorresp") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("DeduccCorresp"), Decimal.MinValue)
                            .DescrMontOtrosConceptDistr = If(tdsH.HeaderTable.Rows(i).Item("DescrMontOtrosC") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("DescrMontOtrosC"), String.Empty)
                            .MontOtrosConceptDistr = If(tdsH.HeaderTable.Rows(i).Item("MontOtrosConcep") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontOtrosConcep"), Decimal.MinValue)
                            .MontResFiscDistFibras = If(tdsH.HeaderTable.Rows(i).Item("MontResFiscDist") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontResFiscDist"), Decimal.MinValue)
                            .MontTotRet = If(tdsH.HeaderTable.Rows(i).Item("MontTotRet") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotRet"), Decimal.MinValue)
                            .PagProvEfecPorFiduc = If(tdsH.HeaderTable.Rows(i).Item("PagProvEfecPorF") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PagProvEfecPorF"), Decimal.MinValue)
                            .RendimFideicom = If(tdsH.HeaderTable.Rows(i).Item("RendimFideicom") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("RendimFideicom"), Decimal.MinValue)

                        End With


                        ' The keep test looks only at PagProvEfecPorFiduc. Other amounts in a kept
                        ' row may still be Decimal.MinValue.
                        If complementoArrendamientoEnFideicomiso.PagProvEfecPorFiduc <> Decimal.MinValue Then
                            retencionEntity.Complementos.Add(complementoArrendamientoEnFideicomiso)
                        End If

                    Next


                End If

                tdsH = Nothing
                ' Payments-abroad rows are loaded by NoRetencin. Each row ends up with either a
                ' beneficiary part or a non-beneficiary part.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PagosaExtranjerosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoPagosExtranjeros As New Complemento.PagosaextranjerosEntity
                        With complementoPagosExtranjeros
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            .EsBenefEfectDelCobro = If(tdsH.HeaderTable.Rows(i).Item("EsBenefEfectDelCobro") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("EsBenefEfectDelCobro"), "SI", "NO"), "NO")

                            ' EsBenefEfectDelCobro was just set to "SI" or "NO". NoBeneficiario is
                            ' built when the flag is not "SI" and PaisDeResidPara has a value.
                            .NoBeneficiario = If(.EsBenefEfectDelCobro <> "SI" AndAlso tdsH.HeaderTable.Rows(i).Item("PaisDeResidPara") IsNot DBNull.Value, New Complemento.PENoBeneficiarioEntity With { _
                                                                                                                                                  .ConceptoPago = If(tdsH.HeaderTable.Rows(i).Item("ConceptoPago") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ConceptoPago"), String.Empty), _
                                                                                                                                                  .DescripcionConcepto = If(tdsH.HeaderTable.Rows(i).Item("DescripcionConc") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("DescripcionConc"), String.Empty), _
                                                                                                                                                  .PaisDeResidParaEfecFisc = If(tdsH.HeaderTable.Rows(i).Item("PaisDeResidPara") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PaisDeResidPara"), String.Empty) _
                                                                                                                                                  }, Nothing)
                            ' Beneficiario is built exactly when NoBeneficiario was not, so one of
                            ' the two is always set. Both read ConceptoPago and DescripcionConc
                            ' from the same row.
                            .Beneficiario = If(.NoBeneficiario Is Nothing, New Complemento.PEBeneficiarioEntity With { _
                                                                                                                               .ConceptoPago = If(tdsH.HeaderTable.Rows(i).Item("ConceptoPago") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ConceptoPago"), String.Empty), _
                                                                                                                               .DescripcionConcepto = If(tdsH.HeaderTable.Rows(i).Item("DescripcionConc") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("DescripcionConc"), String.Empty), _
                                                                                                                                  .CURP = If(tdsH.HeaderTable.Rows(i).Item("CURP") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("CURP"), String.Empty), _
                                                                                                                               .NomDenRazSocB = If(tdsH.HeaderTable.Rows(i).Item("NomDenRazSocB") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("NomDenRazSocB"), String.Empty), _
                                                                                                                               .RFC = If(tdsH.HeaderTable.Rows(i).Item("RFC") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("RFC"), String.Empty) _
                                                                                                                               }, Nothing)
                        End With

                        ' Example: with the flag "SI", a Beneficiario is built. If its
                        ' NomDenRazSocB is DBNull, the name is String.Empty and the row is
                        ' skipped. A NoBeneficiario row is kept without further checks.
                        If complementoPagosExtranjeros.NoBeneficiario IsNot Nothing OrElse (complementoPagosExtranjeros.Beneficiario IsNot Nothing AndAlso Not String.IsNullOrEmpty(complementoPagosExtranjeros.Beneficiario.NomDenRazSocB)) Then
                            retencionEntity.Complementos.Add(complementoPagosExtranjeros)
                        End If
                    Next


                End If

                tdsH = Nothing
                ' Prize rows are loaded by NoRetencin.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PremiosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If
                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoPremios As New Complemento.PremiosEntity
                        With complementoPremios
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            .EntidadFederativa = If(tdsH.HeaderTable.Rows(i).Item("EntidadFederati") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("EntidadFederati"), String.Empty)
                            ' Prize amounts come from Montopagado, Montoexcento and Montogravado,
                            ' and each defaults to Decimal.MinValue when DBNull.
                            .MontTotPago = If(tdsH.HeaderTable.Rows(i).Item("Montopagado") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Montopagado"), Decimal.MinValue)
                            .MontTotPagoExent = If(tdsH.HeaderTable.Rows(i).Item("Montoexcento") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Montoexcento"), Decimal.MinValue)
                            .MontTotPagoGrav = If(tdsH.HeaderTable.Rows(i).Item("Montogravado") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Montogravado"), Decimal.MinValue)
                        End With

                        ' Only EntidadFederativa decides whether a prize row is kept; an empty or
                        ' DBNull value drops it regardless of the amounts.
                        If Not String.IsNullOrEmpty(complementoPremios.EntidadFederativa) Then
                            retencionEntity.Complementos.Add(complementoPremios)
                        End If
                    Next
                End If

                tdsH = Nothing
                ' Non-business trust rows are loaded by NoRetencin. Each of the three parts below
                ' is built independently, keyed on its own presence column.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_FideicomisoNoEmpresarialBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoFideicomiso As New Complemento.FideicomisonoempresarialEntity
                        With complementoFideicomiso
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")


                            ' DeduccOSalidas exists only when MontTotEgresPer has a value. Once
                            ' built, it always holds an IntegracEgresos whose Concepto may be
                            ' String.Empty. PropDelMontTot is read from the same column for this
                            ' part and for IngresosOEntradas.
                            .DeduccOSalidas = If(tdsH.HeaderTable.Rows(i).Item("MontTotEgresPer") IsNot DBNull.Value, New Complemento.DeduccOSalidasEntity With { _
                                                                                                                                                                 .IntegracEgresos = New Complemento.IntegracEgresosEntity With { _
                                                                                                                                                                  .Concepto = If(tdsH.HeaderTable.Rows(i).Item("ConceptoEgresos") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ConceptoEgresos"), String.Empty) _
                                                                                                                                                                 }, _
                                                                                                                                                                 .MontTotEgresPeriodo = If(tdsH.HeaderTable.Rows(i).Item("MontTotEgresPer") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotEgresPer"), Decimal.MinValue), _
                                                                                                                                                                 .PartPropDelFideicom = If(tdsH.HeaderTable.Rows(i).Item("PartPropDelFide") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PartPropDelFide"), Decimal.MinValue), _
                                                                                                                                                                 .PropDelMontTot = If(tdsH.HeaderTable.Rows(i).Item("PropDelMontTot") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PropDelMontTot"), Decimal.MinValue) _
                                                                                                                                                                 }, Nothing)

                            ' IngresosOEntradas follows the same rule, keyed on MontTotEntradas,
                            ' so its MontTotEntradasPeriodo is never Decimal.MinValue when the
                            ' part exists.
                            .IngresosOEntradas = If(tdsH.HeaderTable.Rows(i).Item("MontTotEntradas") IsNot DBNull.Value, New Complemento.IngresosOEntradasEntity With { _
                                                                                                                     .IntegracIngresos = New Complemento.IntegracIngresosEntity With { _
                                                                                                                      .Concepto = If(tdsH.HeaderTable.Rows(i).Item("ConceptoIngresos") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("ConceptoIngresos"), String.Empty) _
                                                                                                                      }, _
                                                                                                        .MontTotEntradasPeriodo = If(tdsH.HeaderTable.Rows(i).Item("MontTotEntradas") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotEntradas"), Decimal.MinValue), _
                                                                                                        .PartPropAcumDelFideicom = If(tdsH.HeaderTable.Rows(i).Item("PartPropAcumDel") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PartPropAcumDel"), Decimal.MinValue), _
                                                                                                        .PropDelMontTot = If(tdsH.HeaderTable.Rows(i).Item("PropDelMontTot") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PropDelMontTot"), Decimal.MinValue) _
                                                                                                        }, Nothing)

                            ' RetEfectFideicomiso is keyed on MontRetRelPagFi, so its amount is
                            ' always a real value when the part exists; its description may still
                            ' be String.Empty.
                            .RetEfectFideicomiso = If(tdsH.HeaderTable.Rows(i).Item("MontRetRelPagFi") IsNot DBNull.Value, New Complemento.RetEfectFideicomisoEntity With { _
                                                                                                                                         .DescRetRelPagFideic = If(tdsH.HeaderTable.Rows(i).Item("DescRetRelPagFi") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("DescRetRelPagFi"), String.Empty), _
                                                                                                                                         .MontRetRelPagFideic = If(tdsH.HeaderTable.Rows(i).Item("MontRetRelPagFi") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontRetRelPagFi"), Decimal.MinValue) _
                                                                                                                                         }, Nothing)
                        End With

                        ' A trust row is kept when at least one of the three parts was built; a
                        ' row with all three key columns DBNull is dropped.
                        If complementoFideicomiso.DeduccOSalidas IsNot Nothing OrElse complementoFideicomiso.IngresosOEntradas IsNot Nothing OrElse complementoFideicomiso.RetEfectFideicomiso IsNot Nothing Then
                            retencionEntity.Complementos.Add(complementoFideicomiso)
                        End If
                    Next
                End If

                tdsH = Nothing
                ' Retirement-plan rows are loaded by NoRetencin.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PlanesDeRetiroBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then

                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoPlanesDeRetiro As New Complemento.PlanesderetiroEntity
                        With complementoPlanesDeRetiro
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            ' Unlike the interest block, missing flags here become String.Empty
                            ' rather than "NO". Present values map through Boolean conversion to
                            ' "SI" or "NO".
                            .HuboRetirosAnioInmAnt = If(tdsH.HeaderTable.Rows(i).Item("HuRetAnioInmAnt") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("HuRetAnioInmAnt"), "SI", "NO"), String.Empty)
                            .HuboRetirosAnioInmAntPer = If(tdsH.HeaderTable.Rows(i).Item("HuRetAnioAntPer") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("HuRetAnioAntPer"), "SI", "NO"), String.Empty)
                            .MontIntRealesDevengAniooInmAnt = If(tdsH.HeaderTable.Rows(i).Item("MontIntRealesDe") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontIntRealesDe"), Decimal.MinValue)
                            .MontTotAportAnioInmAnterior = If(tdsH.HeaderTable.Rows(i).Item("MontTotAportAni") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotAportAni"), Decimal.MinValue)
                            .MontTotExedenteAnioInmAnt = If(tdsH.HeaderTable.Rows(i).Item("MontTotExedente") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotExedente"), Decimal.MinValue)
                            .MontTotExentRetiradoAnioInmAnt = If(tdsH.HeaderTable.Rows(i).Item("MontTotExentRet") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotExentRet"), Decimal.MinValue)
                            .MontTotRetiradoAnioInmAnt = If(tdsH.HeaderTable.Rows(i).Item("MontTotRetirado") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotRetirado"), Decimal.MinValue)
                            .MontTotRetiradoAnioInmAntPer = If(tdsH.HeaderTable.Rows(i).Item("MontTotRetAnInA") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotRetAnInA"), Decimal.MinValue)
                            .SistemaFinanc = If(tdsH.HeaderTable.Rows(i).Item("SistemaFinanc") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("SistemaFinanc"), "SI", "NO"), String.Empty)
                        End With

                        ' A retirement-plan row is kept only when MontIntRealesDe was present,
                        ' whatever the other amounts hold.
                        If complementoPlanesDeRetiro.MontIntRealesDevengAniooInmAnt <> Decimal.MinValue Then
                            retencionEntity.Complementos.Add(complementoPlanesDeRetiro)
                        End If
                    Next
                End If

                tdsH = Nothing
                ' Mortgage-interest rows are loaded by NoRetencin, and the version is read from
                ' the column named Versoin.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_InteresesHipotecariosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If

                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoInteresesHipotecarios As New Complemento.IntereseshipotecariosEntity
                        With complementoInteresesHipotecarios
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Versoin") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Versoin"), "1.0")
                            ' CreditoDeInstFi maps to "SI" or "NO" through Boolean conversion, or
                            ' to String.Empty when DBNull.
                            .CreditoDeInstFinanc = If(tdsH.HeaderTable.Rows(i).Item("CreditoDeInstFi") IsNot DBNull.Value, If(tdsH.HeaderTable.Rows(i).Item("CreditoDeInstFi"), "SI", "NO"), String.Empty)
                            .MontTotIntNominalesDev = If(tdsH.HeaderTable.Rows(i).Item("MontTotIntNomin") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotIntNomin"), Decimal.MinValue)
                            .MontTotIntNominalesDevYPag = If(tdsH.HeaderTable.Rows(i).Item("MoTotIntNDevYP") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MoTotIntNDevYP"), Decimal.MinValue)
                            .MontTotIntRealPagDeduc = If(tdsH.HeaderTable.Rows(i).Item("MontTotIntRealP") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontTotIntRealP"), Decimal.MinValue)
                            .NumContrato = If(tdsH.HeaderTable.Rows(i).Item("NumContrato") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("NumContrato"), String.Empty)
                            .PropDeducDelCredit = If(tdsH.HeaderTable.Rows(i).Item("PropDeducDelCre") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("PropDeducDelCre"), Decimal.MinValue)
                            .SaldoInsoluto = If(tdsH.HeaderTable.Rows(i).Item("SaldoInsoluto") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("SaldoInsoluto"), Decimal.MinValue)
                        End With

                        ' A mortgage row is kept only when SaldoInsoluto was present. For example,
                        ' a row with SaldoInsoluto DBNull is dropped even if the interest amounts
                        ' are filled.
                        If complementoInteresesHipotecarios.SaldoInsoluto <> Decimal.MinValue Then
                            retencionEntity.Complementos.Add(complementoInteresesHipotecarios)
                        End If
                    Next


                End If

                tdsH = Nothing
                ' Derivatives rows are filtered on the NoVersion column compared with the folio,
                ' for example "NoVersion = 125", rather than on the NoRetencin filter used by most
                ' other complement books.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_OperacionesConDerivadosBAL.BookName, String.Format("{0} = {1}", "NoVersion", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then

                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If


                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoOperacionesDerivados As New Complemento.OperacionesconderivadosEntity
                        With complementoOperacionesDerivados
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            .MontGanAcum = If(tdsH.HeaderTable.Rows(i).Item("MontGanAcum") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontGanAcum"), Decimal.MinValue)
                            .MontPerdDed = If(tdsH.HeaderTable.Rows(i).Item("MontPerdDed") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("MontPerdDed"), Decimal.MinValue)
                        End With

                        ' A derivatives row is kept only when MontGanAcum was present; MontPerdDed
                        ' may still be Decimal.MinValue.
                        If complementoOperacionesDerivados.MontGanAcum <> Decimal.MinValue Then
                            retencionEntity.Complementos.Add(complementoOperacionesDerivados)
                        End If
                    Next
                End If


                tdsH = Nothing
                ' Financial-sector rows are filtered on the NoRetencion column with the folio.
                tdsH = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_SectorFinacieroBAL.BookName, String.Format("{0} = {1}", "NoRetencion", folio))
                If tdsH IsNot Nothing AndAlso tdsH.HeaderTable.Rows.Count > 0 Then
                    If retencionEntity.Complementos Is Nothing Then
                        retencionEntity.Complementos = New Generic.List(Of Complemento.IComplementoEntity)
                    End If
                    For i As Integer = 0 To tdsH.HeaderTable.Rows.Count - 1
                        Dim complementoSectorFinanciero As New Complemento.SectorFinancieroEntity
                        With complementoSectorFinanciero
                            .Version = If(tdsH.HeaderTable.Rows(i).Item("Version") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("Version"), "1.0")
                            .DescripFideicom = If(tdsH.HeaderTable.Rows(i).Item("DescripFideicom") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("DescripFideicom"), String.Empty)
                            .IdFideicom = If(tdsH.HeaderTable.Rows(i).Item("IdFideicom") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("IdFideicom"), String.Empty)
                            .NomFideicom = If(tdsH.HeaderTable.Rows(i).Item("NomFideicom") IsNot DBNull.Value, tdsH.HeaderTable.Rows(i).Item("NomFideicom"), String.Empty)

                        End With

                        ' A financial-sector row is kept only when IdFideicom is non-empty; the
                        ' name and description may be empty.
                        If Not String.IsNullOrEmpty(complementoSectorFinanciero.IdFideicom) Then
                            retencionEntity.Complementos.Add(complementoSectorFinanciero)
                        End If
                    Next
                End If


            End If

            ' The entity is returned whether or not the header was found. Complementos is Nothing
            ' when no complement book returned rows, and an empty list when rows were found but
            ' none passed their keep tests.
            Return retencionEntity

        End Function

    End Class
End Namespace
