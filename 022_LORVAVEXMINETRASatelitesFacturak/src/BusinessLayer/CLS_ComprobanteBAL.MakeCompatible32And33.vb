' Reshapes an invoice DataSet in place so that CFDI documents of version 3.2, 3.3 and 4.0 present
' the same tables and columns to later code, and returns that same DataSet. Catalog keys held in
' the header are turned into "key description" text, and columns that one version lacks are added
' empty. For 3.3 and 4.0 it also builds issuer, issued-at and receiver address tables from the
' company record and the header row. It then recomputes detail amounts, header totals and a
' transferred-tax total from the Comprobante amounts times the exchange rate. The steps depend on
' order: the UsoCFDI text built early is copied into Receptor later, and the tax total gathered by
' two loops is written to the header last.
Imports System.Xml.Serialization
Imports MinetraDB.ImportCore
Imports MinetraLogic.v5._2._3._0
Imports CFDi = LORVAVEX.CFDlib.v4._0._0._12.SAT_CFD.V33
Imports System.Xml.Schema
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.EntityObjects
Imports LORVAVEX.MINETRA.CFDlib.v4._0._0._12
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Procnasa.v5._2._3._0
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.DataAccessLayer.eFacturas
Imports MinetraDB.MinetraBase
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Common
Imports LORVAVEX.Cryptography.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.BusinessLayer.eFacturas
Imports LorvavexPdfReader
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.DataAccessLayer.HSR
Imports LorvavexOCR


Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL


    ''' <summary>
    ''' Works directly on the DataSet it is given and returns that same object, so the caller's
    ''' tables change even if it ignores the return value. It expects a Comprobante table with a
    ''' Version value in row 0, and a Book_Header table with at least one row. Many steps read these
    ''' without checking them first; if either is missing, the first such read throws and the Catch
    ''' returns the DataSet as it stood at that moment. Running it twice on the same DataSet puts
    ''' the catalog key in front of the text a second time.
    ''' </summary>
    Private Function MakeCompatible32And33(ByVal DS As System.Data.DataSet) As System.Data.DataSet
        ' Any exception from the steps below ends the work at that point and goes to the Catch.
        ' Changes already made to the tables are kept.
        Try

            ' Stays empty when there is no CFD row, so the 3.2 branch further down then writes an
            ' empty string into Emisor.RegimenFiscal.
            Dim RegimenFiscal As String = ""
            ' Filled only inside the 3.3/4.0 header branch below. For a 3.2 document it keeps its
            ' empty value, and that empty value is what Receptor.UsoCFDI receives.
            Dim claveUsoCFDI As String = ""

            ' The CFD row's RegimenFiscal key is replaced by the key, a space and the text that
            ' m_ComprobanteDAO.ReplaceByDescripcion returns for the CFDIRegimenFiscal catalog. For
            ' example, key "A" with description "B" becomes "A B".
            If (Not DS.Tables("CFD") Is Nothing) AndAlso DS.Tables("CFD").Rows.Count > 0 Then
                ' The local copy is kept because the 3.2 Emisor step below copies this combined
                ' text into a column it adds.
                RegimenFiscal = CStr(DS.Tables("CFD").Rows(0)("RegimenFiscal") & " " & m_ComprobanteDAO.ReplaceByDescripcion("CFDIRegimenFiscal", "Clave", "Descripcion", DS.Tables("CFD").Rows(0)("RegimenFiscal").ToString))
                DS.Tables("CFD").Rows(0)("RegimenFiscal") = RegimenFiscal
            End If

            'Se modifica el campo UsoCFDI para concatenar la clave y la descripcion
            If (Not DS.Tables("Book_Header") Is Nothing) AndAlso DS.Tables("Book_Header").Rows.Count > 0 Then
                ' Reads Version from the Comprobante table without a null check. For versions
                ' other than 3.3 and 4.0, the header keys and detail descriptions stay as they
                ' are.
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" Then
                    ' Each header key gets its catalog text appended after a space, in the same
                    ' way as RegimenFiscal, using the CFDIFormaPago catalog here and the
                    ' CFDIMetodoPago catalog on the next line.
                    DS.Tables("Book_Header").Rows(0)("FormaDePago") = DS.Tables("Book_Header").Rows(0)("FormaDePago") & " " & m_ComprobanteDAO.ReplaceByDescripcion("CFDIFormaPago", "Clave", "Descripcion", DS.Tables("Book_Header").Rows(0)("FormaDePago").ToString)
                    DS.Tables("Book_Header").Rows(0)("MetodoDePago") = DS.Tables("Book_Header").Rows(0)("MetodoDePago") & " " & m_ComprobanteDAO.ReplaceByDescripcion("CFDIMetodoPago", "Clave", "Descripcion", DS.Tables("Book_Header").Rows(0)("MetodoDePago").ToString)

                    ' The combined UsoCFDI text is written back to Book_Header and also kept in
                    ' claveUsoCFDI, so the Receptor step can copy the same value.
                    claveUsoCFDI = CStr(DS.Tables("Book_Header").Rows(0)("UsoCFDI") & " " & m_ComprobanteDAO.ReplaceByDescripcion("CFDIUsoCfdi", "Clave", "Descripcion", DS.Tables("Book_Header").Rows(0)("UsoCFDI").ToString))
                    DS.Tables("Book_Header").Rows(0)("UsoCFDI") = claveUsoCFDI

                    ' Every detail row is changed, including rows flagged ExcluirDelCFD. A row
                    ' whose ClaveProdServ is "K" and Descripcion is "Pen" ends up as "K Pen".
                    If Not DS.Tables("Book_Detail") Is Nothing AndAlso DS.Tables("Book_Detail").Rows.Count > 0 Then
                        For i As Integer = 0 To DS.Tables("Book_Detail").Rows.Count - 1
                            DS.Tables("Book_Detail").Rows(i)("Descripcion") = DS.Tables("Book_Detail").Rows(i)("ClaveProdServ") & " " & DS.Tables("Book_Detail").Rows(i)("Descripcion")
                        Next
                    End If
                End If

            End If

            ' Adds the 3.2-era header columns to Comprobante when they are missing, so code that
            ' reads them works for 3.3 and 4.0 as well. Only descuento gets a value here.
            If (Not DS.Tables("Comprobante") Is Nothing) AndAlso DS.Tables("Comprobante").Rows.Count > 0 Then
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" Then  ' Se agrego la Version CFDI 3.3
                    ' Each Contains check stops Columns.Add from throwing when the column already
                    ' exists. The same pattern is used for every column that follows.
                    If Not DS.Tables("Comprobante").Columns.Contains("formaDePago") Then
                        DS.Tables("Comprobante").Columns.Add("formaDePago", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Comprobante").Columns.Contains("condicionesDePago") Then
                        DS.Tables("Comprobante").Columns.Add("condicionesDePago", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Comprobante").Columns.Contains("descuento") Then
                        DS.Tables("Comprobante").Columns.Add("descuento", Type.[GetType]("System.Decimal"))
                    End If
                    If Not DS.Tables("Comprobante").Columns.Contains("metodoDePago") Then
                        DS.Tables("Comprobante").Columns.Add("metodoDePago", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Comprobante").Columns.Contains("NumCtaPago") Then
                        DS.Tables("Comprobante").Columns.Add("NumCtaPago", Type.[GetType]("System.String"))
                    End If
                    ' Copies the header Descuento into the Comprobante row as it is, with no
                    ' exchange-rate conversion. It assumes a Book_Header row exists, even though
                    ' this block only checked Comprobante.
                    DS.Tables("Comprobante").Rows(0)("descuento") = DS.Tables("Book_Header").Rows(0)("Descuento")
                End If
            End If

            ' The version checks run only when an Emisor row exists. Versions 3.3/4.0 get an
            ' Emisor_Id key column. Version 3.2 gets a RegimenFiscal column set to the combined
            ' text built at the top.
            If (Not DS.Tables("Emisor") Is Nothing) AndAlso DS.Tables("Emisor").Rows.Count > 0 Then
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" Then ' Se agrego la Version CFDI 3.3
                    If Not DS.Tables("Emisor").Columns.Contains("Emisor_Id") Then
                        DS.Tables("Emisor").Columns.Add("Emisor_Id", Type.[GetType]("System.String"))
                    End If
                End If
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then
                    If Not DS.Tables("Emisor").Columns.Contains("RegimenFiscal") Then
                        DS.Tables("Emisor").Columns.Add("RegimenFiscal", Type.[GetType]("System.String"))
                    End If
                    ' For 3.2 this is the "key description" text from the CFD table, or an empty
                    ' string if that table had no row.
                    DS.Tables("Emisor").Rows(0)("RegimenFiscal") = RegimenFiscal
                End If
            End If

            ' Both version branches add UsoCFDI and assign claveUsoCFDI. Because of how
            ' claveUsoCFDI is filled, a 3.3/4.0 receiver gets the combined catalog text and a 3.2
            ' receiver gets an empty string.
            If Not DS.Tables("Receptor") Is Nothing AndAlso DS.Tables("Receptor").Rows.Count > 0 Then
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" Then  ' Se agrego la Version CFDI 3.3
                    If Not DS.Tables("Receptor").Columns.Contains("Receptor_Id") Then
                        DS.Tables("Receptor").Columns.Add("Receptor_Id", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Receptor").Columns.Contains("UsoCFDI") Then
                        DS.Tables("Receptor").Columns.Add("UsoCFDI", Type.[GetType]("System.String"))
                    End If
                    ' Only row 0 is assigned; any further Receptor rows keep a null in the new
                    ' column.
                    DS.Tables("Receptor").Rows(0)("UsoCFDI") = claveUsoCFDI
                End If
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then
                    If Not DS.Tables("Receptor").Columns.Contains("UsoCFDI") Then
                        DS.Tables("Receptor").Columns.Add("UsoCFDI", Type.[GetType]("System.String"))
                    End If
                    DS.Tables("Receptor").Rows(0)("UsoCFDI") = claveUsoCFDI
                End If
            End If


            ' Version 3.2 concepts get empty ClaveProdServ and ClaveUnidad columns, so they match
            ' the 3.3 concept layout.
            If (Not DS.Tables("Concepto") Is Nothing) AndAlso DS.Tables("Concepto").Rows.Count > 0 Then
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then ' Campos faltantes Version CFDI 3.2
                    If Not DS.Tables("Concepto").Columns.Contains("ClaveProdServ") Then
                        DS.Tables("Concepto").Columns.Add("ClaveProdServ", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Concepto").Columns.Contains("ClaveUnidad") Then
                        DS.Tables("Concepto").Columns.Add("ClaveUnidad", Type.[GetType]("System.String"))
                    End If
                End If
            End If

            ' Version 3.2 Impuestos rows get a Concepto_Id column. The Else branch runs when the
            ' table is absent or has no rows.
            If (Not DS.Tables("Impuestos") Is Nothing) AndAlso DS.Tables("Impuestos").Rows.Count > 0 Then
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then ' Campos faltantes Version CFDI 3.2
                    If Not DS.Tables("Impuestos").Columns.Contains("Concepto_Id") Then
                        DS.Tables("Impuestos").Columns.Add("Concepto_Id", Type.[GetType]("System.String"))
                    End If
                End If
            Else ' Se crea la tabla Impuestos (solo en CFDI 3.3)
                ' Adds a table named Impuestos with no columns or rows.
                DS.Tables.Add("Impuestos")
            End If

            ' Transfer-tax rows are shaped in both directions: 3.3/4.0 get the 3.2 tasa column,
            ' and 3.2 gets the 3.3 Base, TipoFactor and TasaOCuota columns. All of them start
            ' empty.
            If Not DS.Tables("Traslado") Is Nothing AndAlso DS.Tables("Traslado").Rows.Count > 0 Then
                If (DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0") AndAlso Not DS.Tables("Traslado").Columns.Contains("tasa") Then  ' Se agrego la Version CFDI 3.3
                    DS.Tables("Traslado").Columns.Add("tasa", Type.[GetType]("System.Decimal"))
                End If
                ' For 3.2, the Base column added here is all null. This is why the later IVA loop
                ' skips these rows and leaves their tax to the first loop.
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then ' Campos faltantes Version CFDI 3.2
                    If Not DS.Tables("Traslado").Columns.Contains("Base") Then
                        DS.Tables("Traslado").Columns.Add("Base", Type.[GetType]("System.Decimal"))
                    End If
                    If Not DS.Tables("Traslado").Columns.Contains("TipoFactor") Then
                        DS.Tables("Traslado").Columns.Add("TipoFactor", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Traslado").Columns.Contains("TasaOCuota") Then
                        DS.Tables("Traslado").Columns.Add("TasaOCuota", Type.[GetType]("System.Decimal"))
                    End If
                End If
            Else ' Se crea la tabla Traslado (solo en CFDI 3.3)
                ' Adds a table named Traslado with no columns or rows. The amount loops below
                ' index Traslado by detail position, so an empty Traslado combined with detail
                ' rows sends control to the Catch.
                DS.Tables.Add("Traslado")
            End If
            ' Retention rows get the same two-way column alignment as Traslado. There is no Else
            ' branch, so a missing Retencion table stays missing.
            If Not DS.Tables("Retencion") Is Nothing AndAlso DS.Tables("Retencion").Rows.Count > 0 Then
                If (DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0") AndAlso Not DS.Tables("Retencion").Columns.Contains("tasa") Then  ' Se agrego la Version CFDI 3.3
                    DS.Tables("Retencion").Columns.Add("tasa", Type.[GetType]("System.Decimal"))
                End If
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then ' Campos faltantes Version CFDI 3.2
                    If Not DS.Tables("Retencion").Columns.Contains("Base") Then
                        DS.Tables("Retencion").Columns.Add("Base", Type.[GetType]("System.Decimal"))
                    End If
                    If Not DS.Tables("Retencion").Columns.Contains("TipoFactor") Then
                        DS.Tables("Retencion").Columns.Add("TipoFactor", Type.[GetType]("System.String"))
                    End If
                    If Not DS.Tables("Retencion").Columns.Contains("TasaOCuota") Then
                        DS.Tables("Retencion").Columns.Add("TasaOCuota", Type.[GetType]("System.Decimal"))
                    End If
                End If
            End If

            ' Version 3.2 stamps get an empty RfcProvCertif column, so they match the later stamp
            ' layout.
            If (Not DS.Tables("TimbreFiscalDigital") Is Nothing) AndAlso DS.Tables("TimbreFiscalDigital").Rows.Count > 0 Then
                If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then
                    If Not DS.Tables("TimbreFiscalDigital").Columns.Contains("RfcProvCertif") Then
                        DS.Tables("TimbreFiscalDigital").Columns.Add("RfcProvCertif", Type.[GetType]("System.String"))
                    End If
                End If
            End If

            ' A single row variable reused to build the new first row of DomicilioFiscal,
            ' ExpedidoEn and Domicilio.
            Dim drTemporal As DataRow

            'Insertar los datos generales requeridos por el micro servicio (Emisor.DomicilioFiscal y Emisor.ExpedidoEn)
            If DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" Then
                'Información necesaria para el micro-servicio DomicilioFiscal
                If Not DS.Tables.Contains("DomicilioFiscal") Then
                    ' The address tables below are built only for 3.3 and 4.0. Each table and
                    ' column is created only when it is missing, so an existing structure is kept
                    ' and only filled in.
                    DS.Tables.Add("DomicilioFiscal")
                End If

                If Not DS.Tables("DomicilioFiscal").Columns.Contains("calle") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("calle", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("noExterior") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("noExterior", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("noInterior") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("noInterior", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("colonia") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("colonia", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("localidad") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("localidad", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("referencia") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("referencia", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("municipio") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("municipio", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("estado") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("estado", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("pais") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("pais", Type.GetType("System.String"))
                End If
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("codigoPostal") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("codigoPostal", Type.GetType("System.String"))
                End If
                ' Emisor_Id is added as a key column but never given a value in this method, so it
                ' stays null on the row built below.
                If Not DS.Tables("DomicilioFiscal").Columns.Contains("Emisor_Id") Then
                    DS.Tables("DomicilioFiscal").Columns.Add("Emisor_Id", Type.GetType("System.String"))
                End If

                'Obtener la dirección del emisor desde la Compañia
                Dim CompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
                ' The issuer address comes from the company record loaded with this object's
                ' ConnectionString, not from the invoice. If GetCompaniaInfo returns Nothing,
                ' DomicilioFiscal is left with its columns but no new data.
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()

                If Not CompaniaInfo Is Nothing Then
                    ' With no row yet, one is built and added. Otherwise only row 0 is
                    ' overwritten. Either way, every address field takes the company value,
                    ' including empty ones.
                    If DS.Tables("DomicilioFiscal").Rows.Count = 0 Then

                        drTemporal = DS.Tables("DomicilioFiscal").NewRow

                        drTemporal("calle") = CompaniaInfo.DomicilioFical.Calle
                        drTemporal("noExterior") = CompaniaInfo.DomicilioFical.noExterior
                        drTemporal("noInterior") = CompaniaInfo.DomicilioFical.noInterior
                        drTemporal("colonia") = CompaniaInfo.DomicilioFical.Colonia
                        drTemporal("localidad") = CompaniaInfo.DomicilioFical.Localidad
                        drTemporal("referencia") = CompaniaInfo.DomicilioFical.Referencia
                        drTemporal("municipio") = CompaniaInfo.DomicilioFical.Municipio
                        drTemporal("estado") = CompaniaInfo.DomicilioFical.Estado
                        drTemporal("pais") = CompaniaInfo.DomicilioFical.Pais
                        drTemporal("codigoPostal") = CompaniaInfo.DomicilioFical.CodigoPostal
                        DS.Tables("DomicilioFiscal").Rows.Add(drTemporal)
                    Else
                        ' Updates the existing first row in place. Extra rows, if any, are not
                        ' touched.
                        DS.Tables("DomicilioFiscal").Rows(0)("calle") = CompaniaInfo.DomicilioFical.Calle
                        DS.Tables("DomicilioFiscal").Rows(0)("calle") = CompaniaInfo.DomicilioFical.Calle
                        DS.Tables("DomicilioFiscal").Rows(0)("noExterior") = CompaniaInfo.DomicilioFical.noExterior
                        DS.Tables("DomicilioFiscal").Rows(0)("noInterior") = CompaniaInfo.DomicilioFical.noInterior
                        DS.Tables("DomicilioFiscal").Rows(0)("colonia") = CompaniaInfo.DomicilioFical.Colonia
                        DS.Tables("DomicilioFiscal").Rows(0)("localidad") = CompaniaInfo.DomicilioFical.Localidad
                        DS.Tables("DomicilioFiscal").Rows(0)("referencia") = CompaniaInfo.DomicilioFical.Referencia
                        DS.Tables("DomicilioFiscal").Rows(0)("municipio") = CompaniaInfo.DomicilioFical.Municipio
                        DS.Tables("DomicilioFiscal").Rows(0)("estado") = CompaniaInfo.DomicilioFical.Estado
                        DS.Tables("DomicilioFiscal").Rows(0)("pais") = CompaniaInfo.DomicilioFical.Pais
                        DS.Tables("DomicilioFiscal").Rows(0)("codigoPostal") = CompaniaInfo.DomicilioFical.CodigoPostal
                    End If
                End If

                'Información necesaria para el micro-servicio ExpedidoEn
                If Not DS.Tables.Contains("ExpedidoEn") Then
                    ' ExpedidoEn gets the same column set as DomicilioFiscal, but its values come
                    ' from the header's Exp-prefixed columns.
                    DS.Tables.Add("ExpedidoEn")
                End If

                If Not DS.Tables("ExpedidoEn").Columns.Contains("calle") Then
                    DS.Tables("ExpedidoEn").Columns.Add("calle", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("noExterior") Then
                    DS.Tables("ExpedidoEn").Columns.Add("noExterior", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("noInterior") Then
                    DS.Tables("ExpedidoEn").Columns.Add("noInterior", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("colonia") Then
                    DS.Tables("ExpedidoEn").Columns.Add("colonia", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("localidad") Then
                    DS.Tables("ExpedidoEn").Columns.Add("localidad", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("referencia") Then
                    DS.Tables("ExpedidoEn").Columns.Add("referencia", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("municipio") Then
                    DS.Tables("ExpedidoEn").Columns.Add("municipio", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("estado") Then
                    DS.Tables("ExpedidoEn").Columns.Add("estado", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("pais") Then
                    DS.Tables("ExpedidoEn").Columns.Add("pais", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("codigoPostal") Then
                    DS.Tables("ExpedidoEn").Columns.Add("codigoPostal", Type.GetType("System.String"))
                End If
                If Not DS.Tables("ExpedidoEn").Columns.Contains("Emisor_Id") Then
                    DS.Tables("ExpedidoEn").Columns.Add("Emisor_Id", Type.GetType("System.String"))
                End If

                ' Header fields that are DBNull are skipped. A new row keeps null in those cells,
                ' and an existing row keeps its previous values.
                If DS.Tables("ExpedidoEn").Rows.Count = 0 Then

                    drTemporal = DS.Tables("ExpedidoEn").NewRow

                    ' Each of these reads needs the matching Exp column to exist in Book_Header; a
                    ' missing column throws and goes to the Catch.
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpCalle")) Then drTemporal("calle") = DS.Tables("Book_Header").Rows(0)("ExpCalle")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpNoExterior")) Then drTemporal("noExterior") = DS.Tables("Book_Header").Rows(0)("ExpNoExterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpNoInterior")) Then drTemporal("noInterior") = DS.Tables("Book_Header").Rows(0)("ExpNoInterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpColonia")) Then drTemporal("colonia") = DS.Tables("Book_Header").Rows(0)("ExpColonia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpLocalidad")) Then drTemporal("localidad") = DS.Tables("Book_Header").Rows(0)("ExpLocalidad")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpReferencia")) Then drTemporal("referencia") = DS.Tables("Book_Header").Rows(0)("ExpReferencia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpMunicipio")) Then drTemporal("municipio") = DS.Tables("Book_Header").Rows(0)("ExpMunicipio")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpEstado")) Then drTemporal("estado") = DS.Tables("Book_Header").Rows(0)("ExpEstado")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpPais")) Then drTemporal("pais") = DS.Tables("Book_Header").Rows(0)("ExpPais")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpCodigoPostal")) Then drTemporal("codigoPostal") = DS.Tables("Book_Header").Rows(0)("ExpCodigoPostal")

                    DS.Tables("ExpedidoEn").Rows.Add(drTemporal)

                Else

                    ' Only non-null header values overwrite row 0, so an empty header cell never
                    ' erases an address already stored in the table.
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpCalle")) Then DS.Tables("ExpedidoEn").Rows(0)("calle") = DS.Tables("Book_Header").Rows(0)("ExpCalle")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpNoExterior")) Then DS.Tables("ExpedidoEn").Rows(0)("noExterior") = DS.Tables("Book_Header").Rows(0)("ExpNoExterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpNoInterior")) Then DS.Tables("ExpedidoEn").Rows(0)("noInterior") = DS.Tables("Book_Header").Rows(0)("ExpNoInterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpColonia")) Then DS.Tables("ExpedidoEn").Rows(0)("colonia") = DS.Tables("Book_Header").Rows(0)("ExpColonia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpLocalidad")) Then DS.Tables("ExpedidoEn").Rows(0)("localidad") = DS.Tables("Book_Header").Rows(0)("ExpLocalidad")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpReferencia")) Then DS.Tables("ExpedidoEn").Rows(0)("referencia") = DS.Tables("Book_Header").Rows(0)("ExpReferencia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpMunicipio")) Then DS.Tables("ExpedidoEn").Rows(0)("municipio") = DS.Tables("Book_Header").Rows(0)("ExpMunicipio")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpEstado")) Then DS.Tables("ExpedidoEn").Rows(0)("estado") = DS.Tables("Book_Header").Rows(0)("ExpEstado")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpPais")) Then DS.Tables("ExpedidoEn").Rows(0)("pais") = DS.Tables("Book_Header").Rows(0)("ExpPais")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ExpCodigoPostal")) Then DS.Tables("ExpedidoEn").Rows(0)("codigoPostal") = DS.Tables("Book_Header").Rows(0)("ExpCodigoPostal")

                End If

                'Información necesaria para el micro-servicio RegimenFiscal
                If Not DS.Tables.Contains("RegimenFiscal") Then
                    ' RegimenFiscal gets only its structure here: Regimen and Emisor_Id columns
                    ' with no rows added.
                    DS.Tables.Add("RegimenFiscal")
                End If

                If Not DS.Tables("RegimenFiscal").Columns.Contains("Regimen") Then
                    DS.Tables("RegimenFiscal").Columns.Add("Regimen", Type.GetType("System.String"))
                End If

                If Not DS.Tables("RegimenFiscal").Columns.Contains("Emisor_Id") Then
                    DS.Tables("RegimenFiscal").Columns.Add("Emisor_Id", Type.GetType("System.String"))
                End If

                'Información necesaria para el micro-servicio Receptor.Domicilio

                If Not DS.Tables.Contains("Domicilio") Then
                    ' The receiver address table is filled from the header's unprefixed address
                    ' columns (Calle, NoExterior and so on), in the same way as ExpedidoEn.
                    DS.Tables.Add("Domicilio")
                End If

                If Not DS.Tables("Domicilio").Columns.Contains("calle") Then
                    DS.Tables("Domicilio").Columns.Add("calle", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("noExterior") Then
                    DS.Tables("Domicilio").Columns.Add("noExterior", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("noInterior") Then
                    DS.Tables("Domicilio").Columns.Add("noInterior", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("colonia") Then
                    DS.Tables("Domicilio").Columns.Add("colonia", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("localidad") Then
                    DS.Tables("Domicilio").Columns.Add("localidad", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("referencia") Then
                    DS.Tables("Domicilio").Columns.Add("referencia", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("municipio") Then
                    DS.Tables("Domicilio").Columns.Add("municipio", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("estado") Then
                    DS.Tables("Domicilio").Columns.Add("estado", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("pais") Then
                    DS.Tables("Domicilio").Columns.Add("pais", Type.GetType("System.String"))
                End If
                If Not DS.Tables("Domicilio").Columns.Contains("codigoPostal") Then
                    DS.Tables("Domicilio").Columns.Add("codigoPostal", Type.GetType("System.String"))
                End If

                ' Receptor_Id is added as the link column but is not assigned here, so a newly
                ' built row keeps it null.
                If Not DS.Tables("Domicilio").Columns.Contains("Receptor_Id") Then
                    DS.Tables("Domicilio").Columns.Add("Receptor_Id", Type.GetType("System.String"))
                End If

                ' Either builds the first Domicilio row or updates row 0, skipping DBNull header
                ' values as the ExpedidoEn step does.
                If DS.Tables("Domicilio").Rows.Count = 0 Then

                    drTemporal = DS.Tables("Domicilio").NewRow

                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Calle")) Then drTemporal("calle") = DS.Tables("Book_Header").Rows(0)("Calle")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("NoExterior")) Then drTemporal("noExterior") = DS.Tables("Book_Header").Rows(0)("NoExterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("NoInterior")) Then drTemporal("noInterior") = DS.Tables("Book_Header").Rows(0)("NoInterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Colonia")) Then drTemporal("colonia") = DS.Tables("Book_Header").Rows(0)("Colonia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Localidad")) Then drTemporal("localidad") = DS.Tables("Book_Header").Rows(0)("Localidad")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Referencia")) Then drTemporal("referencia") = DS.Tables("Book_Header").Rows(0)("Referencia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Municipio")) Then drTemporal("municipio") = DS.Tables("Book_Header").Rows(0)("Municipio")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Estado")) Then drTemporal("estado") = DS.Tables("Book_Header").Rows(0)("Estado")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Pais")) Then drTemporal("pais") = DS.Tables("Book_Header").Rows(0)("Pais")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("CodigoPostal")) Then drTemporal("codigoPostal") = DS.Tables("Book_Header").Rows(0)("CodigoPostal")

                    DS.Tables("Domicilio").Rows.Add(drTemporal)

                Else

                    ' Only non-null header values replace the existing receiver address, so other
                    ' cells keep their values.
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Calle")) Then DS.Tables("Domicilio").Rows(0)("calle") = DS.Tables("Book_Header").Rows(0)("Calle")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("NoExterior")) Then DS.Tables("Domicilio").Rows(0)("noExterior") = DS.Tables("Book_Header").Rows(0)("NoExterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("NoInterior")) Then DS.Tables("Domicilio").Rows(0)("noInterior") = DS.Tables("Book_Header").Rows(0)("NoInterior")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Colonia")) Then DS.Tables("Domicilio").Rows(0)("colonia") = DS.Tables("Book_Header").Rows(0)("Colonia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Localidad")) Then DS.Tables("Domicilio").Rows(0)("localidad") = DS.Tables("Book_Header").Rows(0)("Localidad")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Referencia")) Then DS.Tables("Domicilio").Rows(0)("referencia") = DS.Tables("Book_Header").Rows(0)("Referencia")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Municipio")) Then DS.Tables("Domicilio").Rows(0)("municipio") = DS.Tables("Book_Header").Rows(0)("Municipio")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Estado")) Then DS.Tables("Domicilio").Rows(0)("estado") = DS.Tables("Book_Header").Rows(0)("Estado")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("Pais")) Then DS.Tables("Domicilio").Rows(0)("pais") = DS.Tables("Book_Header").Rows(0)("Pais")
                    If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("CodigoPostal")) Then DS.Tables("Domicilio").Rows(0)("codigoPostal") = DS.Tables("Book_Header").Rows(0)("CodigoPostal")

                End If

            End If

            ' For 3.2, adds the Traslados_Id and Impuestos_Id link columns, but only to Traslados
            ' or Retenciones tables that already exist and have rows.
            If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then

                ' An absent or empty Traslados table is left as it is; the Contains check inside
                ' is always true once this condition holds.
                If Not DS.Tables("Traslados") Is Nothing AndAlso DS.Tables("Traslados").Rows.Count > 0 Then

                    If Not DS.Tables.Contains("Traslados") Then
                        DS.Tables.Add("Traslados")
                    End If

                    If Not DS.Tables("Traslados").Columns.Contains("Traslados_Id") Then
                        DS.Tables("Traslados").Columns.Add("Traslados_Id", Type.[GetType]("System.String"))
                    End If

                    If Not DS.Tables("Traslados").Columns.Contains("Impuestos_Id") Then
                        DS.Tables("Traslados").Columns.Add("Impuestos_Id", Type.[GetType]("System.String"))
                    End If

                End If

                ' Same handling for Retenciones: an existing, non-empty table gets Retenciones_Id
                ' and Impuestos_Id if it lacks them.
                If Not DS.Tables("Retenciones") Is Nothing AndAlso DS.Tables("Retenciones").Rows.Count > 0 Then

                    If Not DS.Tables.Contains("Retenciones") Then
                        DS.Tables.Add("Retenciones")
                    End If

                    If Not DS.Tables("Retenciones").Columns.Contains("Retenciones_Id") Then
                        DS.Tables("Retenciones").Columns.Add("Retenciones_Id", Type.[GetType]("System.String"))
                    End If

                    If Not DS.Tables("Retenciones").Columns.Contains("Impuestos_Id") Then
                        DS.Tables("Retenciones").Columns.Add("Impuestos_Id", Type.[GetType]("System.String"))
                    End If

                End If

            End If

            ' Sums transferred tax converted with the Comprobante TipoCambio. The header's
            ' IvaCalculado is set to this total at the end.
            Dim vTotalIvaTras As Double = 0.0
            ' Paridad from the header is used only to match detail rows with tax rows. The amounts
            ' themselves are converted with Comprobante.TipoCambio. If Paridad is 0, the division
            ' gives infinity or NaN, so no detail row passes the match test.
            Dim vTipoCambio As Double = Convert.ToDouble(DS.Tables("Book_Header").Rows.Item(0)("Paridad"))

            ' Book_Detail, Traslado and Concepto rows are paired by position, so the three tables
            ' must be in the same order. If Traslado or Concepto has fewer rows than Book_Detail,
            ' indexing fails and the Catch returns the partly updated DataSet.
            For vIx As Integer = 0 To DS.Tables("Book_Detail").Rows.Count - 1
                ' A detail row counts as matching its tax row when the detail IVA, divided by
                ' Paridad and rounded to units, is within 1 of the tax Importe rounded to units.
                ' For example, 1600 / 20 = 80 and 80.4 rounds to 80, a difference of 0, so the row
                ' matches; 81.6 rounds to 82, still within 1.
                If (Math.Abs(Math.Round(Convert.ToDouble(Convert.ToDecimal(DS.Tables("Book_Detail").Rows(vIx)("IvaImporteDET"))) / vTipoCambio, 0) - Convert.ToDouble(Math.Round(Convert.ToDecimal(DS.Tables("Traslado").Rows(vIx)("Importe")), 0))) <= 1) Then
                    ' The version test passes for every version this method handles. What actually
                    ' filters rows is ExcluirDelCFD, which must equal 0.
                    If ((DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "3.2") AndAlso DS.Tables("Book_Detail").Rows(vIx)("ExcluirDelCFD") = 0) Then

                        ' Detail amounts are replaced with the concept amounts in local currency.
                        ' A concept Importe of 100 with TipoCambio 20 gives 2000, and
                        ' ValorUnitario is scaled the same way.
                        DS.Tables("Book_Detail").Rows(vIx)("Importe") = DS.Tables("Concepto").Rows(vIx)("Importe") * DS.Tables("Comprobante").Rows(0)("TipoCambio")
                        DS.Tables("Book_Detail").Rows(vIx)("ValorUnitario") = DS.Tables("Concepto").Rows(vIx)("ValorUnitario") * DS.Tables("Comprobante").Rows(0)("TipoCambio")

                        ' Only 3.2 adds matched tax amounts here. For 3.3/4.0 the total comes only
                        ' from the loop that follows, so no row is counted twice.
                        If DS.Tables("Comprobante").Rows(0)("Version") = "3.2" Then
                            vTotalIvaTras += DS.Tables("Traslado").Rows(vIx)("Importe") * DS.Tables("Comprobante").Rows(0)("TipoCambio")
                        End If

                    End If
                End If
            Next

            ' Adds, in local currency, every transfer row that has a Base and whose Impuesto
            ' equals "002", whether or not it matched a detail row above.
            For vIx As Integer = 0 To DS.Tables("Traslado").Rows.Count - 1
                ' VB's And evaluates both sides, so Impuesto is read even when Base is null. The
                ' column must therefore exist in every Traslado table that reaches this loop.
                If Not IsDBNull(DS.Tables("Traslado").Rows(vIx)("Base")) And DS.Tables("Traslado").Rows(vIx)("Impuesto") = "002" Then
                    vTotalIvaTras += DS.Tables("Traslado").Rows(vIx)("Importe") * DS.Tables("Comprobante").Rows(0)("TipoCambio")
                End If
            Next

            ' Header totals are overwritten only where the header already has a non-null value. A
            ' null header total stays null. Total 500 with TipoCambio 20 gives TotalAPagar 10000.
            If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("TotalAPagar")) AndAlso (DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "3.2") Then
                DS.Tables("Book_Header").Rows(0)("TotalAPagar") = DS.Tables("Comprobante").Rows(0)("Total") * DS.Tables("Comprobante").Rows(0)("TipoCambio")
            End If

            ' TOT_Importe becomes the document SubTotal in local currency, calculated the same way
            ' as TotalAPagar.
            If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("TOT_Importe")) AndAlso (DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "3.2") Then
                DS.Tables("Book_Header").Rows(0)("TOT_Importe") = DS.Tables("Comprobante").Rows(0)("SubTotal") * DS.Tables("Comprobante").Rows(0)("TipoCambio")
            End If

            ' ISHImporte keeps its own amount, rounded to 2 decimals with banker's rounding, so
            ' 2.125 becomes 2.12 while 2.375 becomes 2.38.
            If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("ISHImporte")) AndAlso (DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "3.2") Then
                DS.Tables("Book_Header").Rows(0)("ISHImporte") = Math.Round(DS.Tables("Book_Header").Rows(0)("ISHImporte"), 2, MidpointRounding.ToEven)
            End If

            ' The header's calculated IVA is replaced with the sum gathered by the two loops,
            ' including a sum of 0 when no rows qualified.
            If Not IsDBNull(DS.Tables("Book_Header").Rows(0)("IvaCalculado")) AndAlso (DS.Tables("Comprobante").Rows(0)("Version") = "3.3" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "4.0" OrElse DS.Tables("Comprobante").Rows(0)("Version") = "3.2") Then
                DS.Tables("Book_Header").Rows(0)("IvaCalculado") = vTotalIvaTras
            End If

            ' Returns the same instance that was passed in, now carrying all the changes above.
            Return DS
        Catch
            ' Every exception is caught here without being logged or rethrown. The caller receives
            ' the DataSet with the steps completed so far, and cannot tell it apart from a fully
            ' processed one.
            Return DS
        End Try
    End Function

End Class
End Namespace
