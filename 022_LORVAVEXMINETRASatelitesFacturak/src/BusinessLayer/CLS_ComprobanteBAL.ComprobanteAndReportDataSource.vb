' Builds the data sets used to print or preview a stamped invoice. GetComprobanteDataSource starts
' from a one-row CFD table built from the comprobante object. It strips addenda and complement
' nodes from the stamped XML, reads the rest into tables and patches payroll version 1.2 fields,
' then puts the original XML back. The second GetReportDataSource overload loads the book header
' and detail for the series' book and merges them with that set. It adds a customs-detail table
' from GetBookDetailInfoAduanera, swaps payment-method codes for descriptions, writes the result
' to facturaPDF.xml in the temporary directory and returns it. XmlReportFile reports that same
' path, so it only names a written file after that overload has run.
Imports System.IO
Imports System.Xml
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' Obtiene el conjunto de datos que contiene la información necesaria
        ''' para realizar una representación impresa o en el visor de reportes
        ''' tanto de la factura electrónica como de la carta de porte
        ''' </summary>
        ''' <param name="ComprobanteInfo">Información del comprobante a representar</param>
        ''' <returns>Conjunto de datos</returns>
        Public Function GetComprobanteDataSource(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As DataSet
            ' Declared outside the Try so the Finally block can see it; it stays Nothing if an
            ' error happens before the copy below, and then nothing is restored.
            Dim originalCFDXML As String = Nothing
            Try
                ' This one-row table is the first table in the returned set, so any XML table
                ' later read with the name CFD is renamed by the merge loop.
                Dim comprobante As New DataTable("CFD")
                comprobante.Columns.Add("OperationId", GetType(Integer))
                comprobante.Columns.Add("CertificateSerialNumber", GetType(String))
                comprobante.Columns.Add("DigitalSeal", GetType(String))
                comprobante.Columns.Add("FolioApprovalNumber", GetType(Integer))
                comprobante.Columns.Add("FolioNumber", GetType(String))
                comprobante.Columns.Add("FolioApprovalYear", GetType(Integer))
                comprobante.Columns.Add("FolioSeries", GetType(String))
                comprobante.Columns.Add("InvoiceDate", GetType(Date))
                comprobante.Columns.Add("IsCancelled", GetType(Boolean))
                comprobante.Columns.Add("OriginalString", GetType(String))
                comprobante.Columns.Add("UUID", GetType(String))
                comprobante.Columns.Add("FechaTimbrado", GetType(String))
                comprobante.Columns.Add("EmisorClave", GetType(String))
                comprobante.Columns.Add("RegimenFiscal", GetType(String))
                comprobante.Columns.Add("TotalConLetra", GetType(String))
                ' Columns added without a type default to String.
                comprobante.Columns.Add("Version")
                comprobante.Columns.Add("EmisorRFC")
                comprobante.Columns.Add("ReceptorRFC")
                comprobante.Columns.Add("RegimenFiscalReceptor")
                comprobante.Columns.Add("Exportacion")

                ' RegimenFiscal, RegimenFiscalReceptor and TotalConLetra are filled below;
                ' RegimenFiscalReceptor stays DBNull unless the client lookup supplies it.
                Dim cfdRow As DataRow = comprobante.NewRow
                cfdRow("OperationId") = ComprobanteInfo.OperationId
                cfdRow("CertificateSerialNumber") = ComprobanteInfo.CertificateSerialNumber
                cfdRow("DigitalSeal") = ComprobanteInfo.DigitalSeal
                cfdRow("FolioApprovalNumber") = ComprobanteInfo.FolioApprovalNumber
                cfdRow("FolioNumber") = ComprobanteInfo.FolioNumber
                cfdRow("FolioApprovalYear") = ComprobanteInfo.FolioApprovalYear
                cfdRow("FolioSeries") = ComprobanteInfo.FolioSeries
                cfdRow("InvoiceDate") = ComprobanteInfo.InvoiceDate
                cfdRow("IsCancelled") = ComprobanteInfo.IsCancelled
                cfdRow("OriginalString") = ComprobanteInfo.OriginalString
                cfdRow("UUID") = ComprobanteInfo.UUID
                cfdRow("FechaTimbrado") = ComprobanteInfo.FechaTimbrado
                cfdRow("EmisorClave") = ComprobanteInfo.EmisorClave
                cfdRow("Version") = ComprobanteInfo.Version
                cfdRow("EmisorRFC") = ComprobanteInfo.EmisorRFC
                cfdRow("ReceptorRFC") = ComprobanteInfo.ReceptorRfc
                cfdRow("Exportacion") = ComprobanteInfo.Exportacion
                ' The first test is true only for versions "2.0" and "3.0", so those and an empty
                ' version get "." as a placeholder; any other version, for example "3.3", goes to
                ' the lookups in the Else branch.
                If Not (ComprobanteInfo.Version <> "2.0" AndAlso ComprobanteInfo.Version <> "3.0") OrElse String.IsNullOrEmpty(ComprobanteInfo.Version) Then
                    cfdRow("RegimenFiscal") = "."
                Else
                    'Aquí recuperaré el regimen fiscal
                    'Claro y desde ComprobanteInfo.FiscalPerson.Taxscheme no lo dejaron los hijos de su p...
                    Dim dalGeneral As New CLS_GeneralConfigBAL

                    ' Uses this object's connection string so the general configuration is read
                    ' from the same database as the comprobante.
                    dalGeneral.ConnectionString = ConnectionString

                    Dim generalConfig As CLS_GeneralConfigInfo = dalGeneral.LoadGeneralConfiguracion
                    ' If the configured value is DBNull the column keeps its default DBNull.
                    If Not IsDBNull(generalConfig.RegimenFiscal) Then
                        cfdRow("RegimenFiscal") = generalConfig.RegimenFiscal
                    End If

                    'Recupero el regimen de atributo oficial 1.1
                    If ComprobanteInfo.IDCliente > 0 Then

                        ' The client lookup runs only for a positive IDCliente; otherwise
                        ' RegimenFiscalReceptor is left DBNull.
                        Dim BK_CLIENTE As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client

                        Dim clienteiNFO As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = BK_CLIENTE.GetClient(ComprobanteInfo.IDCliente)
                        If Not IsDBNull(clienteiNFO.RegimenFiscalReceptor) Then
                            cfdRow("RegimenFiscalReceptor") = clienteiNFO.RegimenFiscalReceptor
                        End If
                    End If

                End If

                ' Total is converted to Double before NumeroALetra turns it into the amount in
                ' words shown on the printout.
                cfdRow("TotalConLetra") = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(Convert.ToDouble(ComprobanteInfo.Total))

                comprobante.Rows.Add(cfdRow)

                ' The data set is named Document; the tables read from the XML are copied into it
                ' after the CFD table.
                Dim ds As New DataSet("Document")

                ds.Tables.Add(comprobante)


                ' Addenda helper used to detect and strip the addenda node before the XML is read
                ' into tables.
                Dim addendaMaestra As CLS_AddendaBAL = New CLS_AddendaBAL()

                ' The removal calls below receive the whole ComprobanteInfo and can rewrite
                ' CFDXML. This copy is put back when the call ends, by a return or an error, so the
                ' caller's object still holds the full stamped XML.
                originalCFDXML = ComprobanteInfo.CFDXML

                ' CFDXML must not be Nothing here, because Trim would throw and the outer Catch
                ' would rethrow it with the method name prefixed.
                If Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML.Trim()) Then

                    ' The addenda node is removed only when one is present; the call works on
                    ' ComprobanteInfo itself and may rewrite CFDXML.
                    If addendaMaestra.CFDXMLAlreadyHasAddenda(ComprobanteInfo.CFDXML) Then

                        'Se requirió eliminar el complemento de addenda para poder generar tablas en el dataset a raíz de una configuración de XSLT fallida desde la tabla e_StringFormat
                        'y en este caso del complemento Facilities.
                        addendaMaestra.RemoveAddendaNode(ComprobanteInfo)

                    End If
                End If

                ' Second pass over the same object, removing complement nodes from CFDXML before
                ' the XML is parsed.
                Dim objIoXMLComplemento As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_IoXMLBAL

                'Se requirió eliminar el complemento de IEDU para poder generar las tablas en el dataset a raíz de una conversión de string a XElement. (Al menos 'NV_Complemento' para dicho complemento)
                If Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML.Trim()) Then
                    'Se requirió eliminar el complemento de IEDU para poder generar las tablas en el dataset a raíz de una conversión de string a XElement. (Al menos 'NV_Complemento' para dicho complemento)
                    objIoXMLComplemento.RemoveComplementosNode(ComprobanteInfo)

                End If


                ' Se obtiene la información del archivo XML y se agrega cada abla del mismo 
                ' al dataset que contiene los datos del archivo XML
                Dim dsXML As New DataSet("Comprobante")
                ' The reader is built after both removal calls, so it parses the stripped XML
                ' rather than the original.
                Dim xmlReader As StringReader = New StringReader(ComprobanteInfo.CFDXML)

                If Not xmlReader Is Nothing Then
                    ' An empty document leaves dsXML with no tables, so the merge loop below adds
                    ' nothing and only the CFD table and the placeholder tables reach the caller.
                    If ComprobanteInfo.CFDXML.Trim() = String.Empty Then
                        ' La información del archivo XML no esta definida
                    Else
                        ' Se lee la información del archivo XML

                        dsXML.ReadXml(xmlReader)
                    End If
                End If

                ' Merges every inferred table into ds under a unique name.
                If Not dsXML Is Nothing Then

                    If dsXML.Tables.Count > 0 Then
                        Dim counter As Integer = 1
                        ' dsXML can hold tables with the same name, for example from different XML
                        ' namespaces. The counter is shared by all clashes: if Emisor is the first
                        ' clash it becomes Emisor1, and a later Receptor clash becomes Receptor2.
                        ' Those are the names the payroll block below looks up.
                        For Each dt As DataTable In dsXML.Tables
                            If Not dt Is Nothing Then
                                If ds.Tables.Contains(dt.TableName) Then
                                    ' Renaming changes the name inside dsXML too; if the new name
                                    ' also exists in ds, the table is skipped by the next line.
                                    dt.TableName = dt.TableName + CType(counter, String)
                                    counter += 1
                                End If
                                ' Copy is used because a DataTable can belong to only one DataSet;
                                ' it also keeps ds intact when dsXML is disposed at the end.
                                If Not ds.Tables.Contains(dt.TableName) Then ds.Tables.Add(dt.Copy)
                            End If
                        Next
                    End If
                End If


                ' Modificación para corregir el campo el botón de reimpresión para el comprobante de nómina de la version 1.2
                ' a raíz de que el nombre de dos campos ya no está en el nodo principal, sino desplazados a los
                ' nodos hijos donde inicialmente se buscaba el dato (Receptor e Impuestos)
                If ds.Tables.Contains("Nomina") Then
                    ' Indexing the Version column throws if the Nomina table has none, and the
                    ' outer Catch then rethrows with the method prefix.
                    If ds.Tables("Nomina").Rows.Count > 0 Then
                        'Verificamos que si es el CFDI de nomina con la versión 1.2
                        If ds.Tables("Nomina").Rows(0)("Version") = "1.2" Then


                            ' These defaults are what end up in the Nomina row when Receptor2,
                            ' Emisor1 or a given column is missing.
                            Dim tmpSalarioBaseCotApor As Decimal = 0D
                            Dim tmpNumeroEmpleado As String = ""
                            Dim tmpNumSeguridadSocial As Object = ""
                            Dim tmpCurp As Object = ""
                            Dim tmpDepartamento As Object = ""
                            Dim tmpTipoRegimen As Object = ""
                            Dim tmpPuesto As Object = ""
                            Dim tmpRiesgoPuesto As Object = ""
                            Dim tmpRegistroPatronal As Object = ""
                            Dim tmpTipoContrato As Object = ""
                            Dim tmpTipoJornada As Object = ""
                            Dim tmpPeriodicidadPago As Object = ""
                            Dim tmpFechaInicioRelLaboral As Object = ""
                            Dim tmpSalarioDiarioIntegrador As Object = ""
                            Dim tmpAntiguedad As Object = ""

                            'Modificación del día 8 de octubre del 2015
                            'Se requirió obtener el SalarioBaseCotApor, NumEmpleado y otros campos desde el Receptor2 de 1.2

                            'Modificación del día 9 de septiembre del 2016
                            'Se requirió leer el NumEmpleado desde el comprobante de la versión 1.2 y siguientes desde el nodo Receptor2
                            If ds.Tables.Contains("Receptor2") Then


                                ' Only the first row of Receptor2 is read, so that table must have
                                ' at least one row when present.
                                tmpSalarioBaseCotApor = If(ds.Tables("Receptor2").Columns.Contains("SalarioBaseCotApor"), ds.Tables("Receptor2").Rows(0)("SalarioBaseCotApor"), 0D)

                                ' ToString turns a DBNull value into an empty string, so an
                                ' attribute missing from this row gives "" rather than DBNull.
                                tmpNumeroEmpleado = If(ds.Tables("Receptor2").Columns.Contains("NumEmpleado"), ds.Tables("Receptor2").Rows(0)("NumEmpleado").ToString, "")

                                'Rellena un valor por defecto si la columna no está definida
                                'Modificación del día 15 de diciembre del 2014
                                'Se requirió que se leyera el valor de la propiedad NumSeguridadSocial desde el Receptor2

                                tmpNumSeguridadSocial = If(ds.Tables("Receptor2").Columns.Contains("NumSeguridadSocial"), ds.Tables("Receptor2").Rows(0)("NumSeguridadSocial").ToString, "")

                                tmpCurp = If(ds.Tables("Receptor2").Columns.Contains("Curp"), ds.Tables("Receptor2").Rows(0)("Curp").ToString, "")

                                tmpDepartamento = If(ds.Tables("Receptor2").Columns.Contains("Departamento"), ds.Tables("Receptor2").Rows(0)("Departamento").ToString, "")

                                tmpTipoRegimen = If(ds.Tables("Receptor2").Columns.Contains("TipoRegimen"), ds.Tables("Receptor2").Rows(0)("TipoRegimen").ToString, "")

                                tmpPuesto = If(ds.Tables("Receptor2").Columns.Contains("Puesto"), ds.Tables("Receptor2").Rows(0)("Puesto").ToString, "")

                                tmpRiesgoPuesto = If(ds.Tables("Receptor2").Columns.Contains("RiesgoPuesto"), ds.Tables("Receptor2").Rows(0)("RiesgoPuesto").ToString, "")

                                tmpTipoContrato = If(ds.Tables("Receptor2").Columns.Contains("TipoContrato"), ds.Tables("Receptor2").Rows(0)("TipoContrato").ToString, "")

                                tmpTipoJornada = If(ds.Tables("Receptor2").Columns.Contains("TipoJornada"), ds.Tables("Receptor2").Rows(0)("TipoJornada").ToString, "")

                                tmpPeriodicidadPago = If(ds.Tables("Receptor2").Columns.Contains("PeriodicidadPago"), ds.Tables("Receptor2").Rows(0)("PeriodicidadPago").ToString, "")

                                tmpFechaInicioRelLaboral = If(ds.Tables("Receptor2").Columns.Contains("FechaInicioRelLaboral"), ds.Tables("Receptor2").Rows(0)("FechaInicioRelLaboral").ToString, "")

                                ' The column read is SalarioDiarioIntegrado; it is copied back to
                                ' the Nomina column of the same name below.
                                tmpSalarioDiarioIntegrador = If(ds.Tables("Receptor2").Columns.Contains("SalarioDiarioIntegrado"), ds.Tables("Receptor2").Rows(0)("SalarioDiarioIntegrado").ToString, "")

                                tmpAntiguedad = If(ds.Tables("Receptor2").Columns.Contains("Antigüedad"), ds.Tables("Receptor2").Rows(0)("Antigüedad").ToString, "")

                            End If

                            If ds.Tables.Contains("Emisor1") Then
                                ' RegistroPatronal comes from the renamed Emisor table, not from
                                ' Receptor2.
                                tmpRegistroPatronal = If(ds.Tables("Emisor1").Columns.Contains("RegistroPatronal"), ds.Tables("Emisor1").Rows(0)("RegistroPatronal").ToString, "")

                            End If


                            ' These tables are added with no columns so that lookups by these
                            ' names succeed. A table the XML already produced is kept as it is.
                            If Not ds.Tables.Contains("Domicilio") Then ds.Tables.Add("Domicilio")
                            If Not ds.Tables.Contains("DomicilioFiscal") Then ds.Tables.Add("DomicilioFiscal")
                            If Not ds.Tables.Contains("Expedidoen") Then ds.Tables.Add("Expedidoen")
                            If Not ds.Tables.Contains("Impuestos") Then ds.Tables.Add("Impuestos")
                            If Not ds.Tables.Contains("Traslado") Then ds.Tables.Add("Traslado")

                            ' Always true at this point, since this block is only reached when
                            ' Nomina exists.
                            If ds.Tables.Contains("Nomina") Then

                                ' Columns.Add throws DuplicateNameException if the Nomina table
                                ' already has any of these names, so this relies on the version
                                ' 1.2 Nomina node carrying none of them.
                                ds.Tables("Nomina").Columns.Add("SalarioBaseCotApor", GetType(Decimal))
                                ds.Tables("Nomina").Columns.Add("NumEmpleado", GetType(String))
                                ds.Tables("Nomina").Columns.Add("NumSeguridadSocial", GetType(String))
                                ds.Tables("Nomina").Columns.Add("Curp", GetType(String))
                                ds.Tables("Nomina").Columns.Add("Departamento", GetType(String))
                                ds.Tables("Nomina").Columns.Add("TipoRegimen", GetType(String))
                                ds.Tables("Nomina").Columns.Add("Puesto", GetType(String))
                                ds.Tables("Nomina").Columns.Add("RiesgoPuesto", GetType(String))
                                ds.Tables("Nomina").Columns.Add("RegistroPatronal", GetType(String))
                                ds.Tables("Nomina").Columns.Add("TipoContrato", GetType(String))
                                ds.Tables("Nomina").Columns.Add("TipoJornada", GetType(String))
                                ds.Tables("Nomina").Columns.Add("PeriodicidadPago", GetType(String))
                                ds.Tables("Nomina").Columns.Add("FechaInicioRelLaboral", GetType(String))
                                ds.Tables("Nomina").Columns.Add("SalarioDiarioIntegrado", GetType(String))
                                ds.Tables("Nomina").Columns.Add("Antigüedad", GetType(String))

                                ' Only the first Nomina row receives the values; any further rows
                                ' keep DBNull in the new columns.
                                If ds.Tables("Nomina").Rows.Count > 0 Then

                                    ds.Tables("Nomina").Rows(0)("NumEmpleado") = tmpNumeroEmpleado
                                    ds.Tables("Nomina").Rows(0)("SalarioBaseCotApor") = tmpSalarioBaseCotApor
                                    ds.Tables("Nomina").Rows(0)("NumSeguridadSocial") = tmpNumSeguridadSocial
                                    ds.Tables("Nomina").Rows(0)("Curp") = tmpCurp
                                    ds.Tables("Nomina").Rows(0)("Departamento") = tmpDepartamento
                                    ds.Tables("Nomina").Rows(0)("TipoRegimen") = tmpTipoRegimen
                                    ds.Tables("Nomina").Rows(0)("Puesto") = tmpPuesto
                                    ds.Tables("Nomina").Rows(0)("RiesgoPuesto") = tmpRiesgoPuesto
                                    ds.Tables("Nomina").Rows(0)("RegistroPatronal") = tmpRegistroPatronal

                                    ds.Tables("Nomina").Rows(0)("TipoContrato") = tmpTipoContrato
                                    ds.Tables("Nomina").Rows(0)("TipoJornada") = tmpTipoJornada
                                    ds.Tables("Nomina").Rows(0)("PeriodicidadPago") = tmpPeriodicidadPago
                                    ds.Tables("Nomina").Rows(0)("FechaInicioRelLaboral") = tmpFechaInicioRelLaboral
                                    ds.Tables("Nomina").Rows(0)("SalarioDiarioIntegrado") = tmpSalarioDiarioIntegrador
                                    ds.Tables("Nomina").Rows(0)("Antigüedad") = tmpAntiguedad


                                End If

                            End If
                        End If
                    End If
                End If

                ' Traslado may be the empty placeholder table added above, with zero rows, in
                ' which case nothing happens.
                If ds.Tables.Contains("Traslado") Then
                    ' Only an exact count of two triggers the removal: with two rows the second is
                    ' dropped and one remains, while one row or three or more are left untouched.
                    If ds.Tables("Traslado").Rows.Count = 2 Then '29 de Junio de 2015: se agregó este bloque de código debido a que 
                        'cuando se removía el nodo para que no lea las addendas se dejaban 2 filas en la tabla "traslado" y solo la primera
                        'fila tenía los datos con información.

                        Dim dtrTraslado As DataRow = ds.Tables("Traslado").Rows(1)
                        ds.Tables("Traslado").Rows.Remove(dtrTraslado)

                    End If
                End If
                ' Ensures a Traslados table always exists, even with no columns, for anything that
                ' looks it up by name.
                If Not ds.Tables.Contains("Traslados") Then
                    ds.Tables.Add("Traslados")
                End If

                ' ds holds only copies of these tables, so disposing dsXML does not affect the
                ' returned set.
                dsXML.Dispose()
                Return ds
            Catch ex As Exception
                ' The message gets the method name as a prefix, is written to the console and is
                ' rethrown as a plain Exception, so callers get only the message text.
                Dim errorMessage As String = String.Format("CLS_ComprobanteBAL.GetComprobanteDataSource: {0}", ex.Message)
                Console.WriteLine(errorMessage)
                Throw New Exception(errorMessage)
            Finally
                ' Runs on both return and error, restoring the unstripped XML to the caller's
                ' object whenever the copy was taken.
                If originalCFDXML IsNot Nothing Then ComprobanteInfo.CFDXML = originalCFDXML
            End Try
        End Function

        ''' <summary>
        ''' Copies the detail schema without idDet and numbers each source row in cont_det. It
        ''' expands comma-separated Pedimento, FhaPedimento and Aduana lists into one row per entry;
        ''' for example "A,B", "d1,d2" and "X,Y" give two rows, (A,d1,X) and (B,d2,Y). The source
        ''' table must have these four columns.
        ''' </summary>
        Public Function GetBookDetailInfoAduanera(ByVal dtBookDetail As DataTable) As DataTable
            Try
                Dim dtBookDetailNew As New DataTable("dtBookDetailAduanera")

                For Each column As DataColumn In dtBookDetail.Columns

                    ' ImportRow matches columns by name, so the idDet value of each row is dropped
                    ' from the copy.
                    If column.ColumnName <> "idDet" Then dtBookDetailNew.Columns.Add(column.ColumnName, column.DataType)

                Next

                Dim contador = 0

                For Each detRow As DataRow In dtBookDetail.Rows
                    contador = contador + 1
                    ' Numbering starts at 1 in row order and counts every source row, including
                    ' ones skipped below; it is written to the caller's table, not only to the
                    ' copy.
                    detRow("cont_det") = contador

                    ' A row with no Pedimento is copied as it is.
                    If Not String.IsNullOrEmpty(detRow("Pedimento").ToString.Trim) Then

                        ' Split on commas; each entry is trimmed when written to the new row.
                        Dim arrPedimento As Array = Split(detRow("Pedimento").ToString.Trim, ",")
                        Dim arrfhaPedimento As Array = Split(detRow("FhaPedimento").ToString.Trim, ",")
                        Dim arrAduana As Array = Split(detRow("Aduana").ToString.Trim, ",")

                        ' If the three lists differ in length, for example two pedimentos but one
                        ' date, the row is skipped and does not appear in the result at all.
                        If arrPedimento.Length <> arrfhaPedimento.Length Or arrPedimento.Length <> arrAduana.Length Or arrfhaPedimento.Length <> arrAduana.Length Then
                            Continue For
                        End If

                        ' A single entry is copied unchanged, without the per-entry trimming
                        ' applied to multi-entry rows.
                        If arrPedimento.Length > 1 Then

                            Dim contadorTemp As Integer = 0

                            For contadorTemp = 0 To (arrPedimento.Length - 1)


                                ' Each entry is written to the imported copy, so the source row
                                ' keeps its original lists.
                                dtBookDetailNew.ImportRow(detRow)
                                ' ImportRow appends at the end, so the last row is the copy just
                                ' imported.
                                Dim newRow As DataRow = dtBookDetailNew.Rows(dtBookDetailNew.Rows.Count - 1)
                                newRow("Pedimento") = arrPedimento(contadorTemp).ToString.Trim
                                newRow("FhaPedimento") = arrfhaPedimento(contadorTemp).ToString.Trim
                                newRow("Aduana") = arrAduana(contadorTemp).ToString.Trim

                            Next
                        Else
                            dtBookDetailNew.ImportRow(detRow)

                        End If
                    Else
                        dtBookDetailNew.ImportRow(detRow)
                    End If
                Next

                Return dtBookDetailNew
            Catch ex As Exception
                Dim errorMsg = String.Format("CLS_ComprobanteBAL.GetBookDetailInfoAduanera: {0}", ex.Message)
                Console.WriteLine(errorMsg)
                Throw New Exception(errorMsg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the IMFORME data set with the company table, the comprobante table, and the book
        ''' header and detail for the operation. It returns them with the comprobante type in a
        ''' CLS_InformeInfo. The book is the one linked to the series named in the comprobante's
        ''' FolioSeries.
        ''' </summary>
        Public Function GetReportDataSource(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_InformeInfo

            Dim dsPrincipal As DataSet
            Dim dtCompania As DataTable
            Dim dt As DataTable
            Dim ObjCompaniaBAL As eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim ObjSerieBAL As CLS_SerieBAL
            Dim ObjTipoComprobanteBAL As CLS_TipoComprobanteBAL

            Try
                dsPrincipal = New DataSet("IMFORME")
                ObjCompaniaBAL = New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                ' Assigns the class-level DAO field, so a later use of m_ComprobanteDAO elsewhere
                ' in the class sees this instance.
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                ObjSerieBAL = New CLS_SerieBAL
                ObjTipoComprobanteBAL = New CLS_TipoComprobanteBAL
                dtCompania = ObjCompaniaBAL.GetCompaniaInfoAsTable
                dtCompania.TableName = "COMPANIA"
                dt = m_ComprobanteDAO.GetComprobanteAsTable(ComprobanteInfo)
                dt.TableName = "COMPROBANTE"

                ' Reads the first comprobante row; an empty result or a missing OperationId,
                ' FolioSeries or OperationType column throws here.
                Dim cve_enc As Integer = CType(dt.Rows(0)("OperationId"), Integer)
                Dim folio_sre As String = CType(dt.Rows(0)("FolioSeries"), String)
                Dim cve_tdoc As Integer = CType(dt.Rows(0)("OperationType"), Integer)
                Dim InfoBook As eBOOK.EntityObjects.CLS_BookInfo
                Dim BookId As Integer
                Dim ObjBOOK As eBOOK.BusinessLayer.CLS_Book
                Dim InfoSerie As CLS_SerieInfo
                Dim InfoTipoComprobante As CLS_TipoComprobanteInfo

                InfoSerie = ObjSerieBAL.GetSeriesBySerie(folio_sre)
                BookId = InfoSerie.BookId
                InfoTipoComprobante = ObjTipoComprobanteBAL.GetTipoComprobante(cve_tdoc)

                ' Recupera el objeto que  controla el formato del comprobante
                ObjBOOK = New eBOOK.BusinessLayer.CLS_Book
                InfoBook = ObjBOOK.GetBook(BookId)

                Dim _Book_Document As New CLS_Book_Document(InfoBook)
                ' Called before dtEnc and dtDet are read, which are copied only afterwards.
                _Book_Document.SetNumDocto(cve_enc)

                ' Copies are renamed and added so the book document's own tables are not moved
                ' into dsPrincipal; a DataTable can belong to only one DataSet.
                Dim dtEncabezado As DataTable = _Book_Document.dtEnc.Copy()
                dtEncabezado.TableName = "OperacionHeader"
                Dim dtDetalle As DataTable = _Book_Document.dtDet.Copy()
                dtDetalle.TableName = "OperacionDetail"

                dsPrincipal.Tables.AddRange(New DataTable() {dtCompania, dt, dtEncabezado, dtDetalle})
                Dim _infoInfo As New CLS_InformeInfo
                _infoInfo.TipoComprobante = InfoTipoComprobante
                _infoInfo.DataSource = dsPrincipal
                Return _infoInfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Merges the stamped-XML data set with the book header and detail for the series' book and
        ''' adds the expanded customs detail. It then applies the payment-method and version
        ''' adjustments, writes the whole set to facturaPDF.xml and returns it. A missing series
        ''' throws, while a series with BookId of zero or less returns Nothing.
        ''' </summary>
        Public Function GetReportDataSource(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo) As DataSet
            Try
                If Not MOD_General.gSystemConfig Is Nothing Then
                    ' The default temporary directory is ApplicationDirectory plus eFactTMP\; it
                    ' is stored in the shared configuration, so XmlReportFile later sees the same
                    ' value.
                    If gSystemConfig.TempDirectory = String.Empty Then gSystemConfig.TempDirectory = String.Concat(gSystemConfig.ApplicationDirectory, "eFactTMP\")
                End If

                Dim dataSource As DataSet = Nothing

                If Not SerieInfo Is Nothing Then
                    If SerieInfo.BookId > 0 Then

                        Dim Dalbook As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

                        Dim infoBook As eBOOK.EntityObjects.CLS_BookInfo = Dalbook.GetBook(SerieInfo.BookId)

                        ' Both table names are required; a blank name for either stops the build
                        ' with an exception.
                        If infoBook.HeaderTableName.Trim = "" OrElse infoBook.DetailTableName.Trim = "" Then Throw New Exception("No pude obtener el nombre de las tablas de encabezado y detalle de esta operación.")

                        Dim _book_Document As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(infoBook, ConnectionString)


                        With _book_Document
                            ' The first call uses only the operation id, so dtEnc is available for
                            ' the cve_enc lookup in the next call.
                            .SetNumDocto(ComprobanteInfo.OperationId)

                            Try
                                ' Reloads using filters built from cve_enc of the first header
                                ' row; for cve_enc 57 both filters read "cve_enc = 57". Any error
                                ' here, such as an empty dtEnc, is ignored and the first call's
                                ' tables are used.
                                .SetNumDocto(ComprobanteInfo.OperationId, String.Format("cve_enc = {0}", .dtEnc.Rows(0)("cve_enc")), String.Format("cve_enc = {0}", .dtEnc.Rows(0)("cve_enc")))
                            Catch ex As Exception

                            End Try

                            If Not .dtEnc Is Nothing AndAlso Not .dtDet Is Nothing Then
                                ' The stamped-XML tables form the base set; the book tables added
                                ' next must not share a name with any of them, or Tables.Add
                                ' throws.
                                Dim ds As DataSet = GetComprobanteDataSource(ComprobanteInfo)

                                Dim dtHeader As DataTable = .dtEnc.Copy
                                dtHeader.TableName = "Book_Header"
                                ds.Tables.Add(dtHeader)

                                Dim dtDetalleOriginal As DataTable = .dtDet.Copy


                                dtDetalleOriginal.TableName = "Book_Detail"
                                ds.Tables.Add(dtDetalleOriginal)

                                Dim dtDetalleAduanera As DataTable
                                ' This passes the table already added as Book_Detail, so the
                                ' cont_det numbering shows there as well.
                                dtDetalleAduanera = GetBookDetailInfoAduanera(dtDetalleOriginal)

                                dtDetalleAduanera.TableName = "Book_Detail_InfoAduana"
                                ds.Tables.Add(dtDetalleAduanera)

                                ' Needs Book_Header to be in the set already, since it reads and
                                ' rewrites its MetodoDePago value.
                                ds = ChangeMetodoPago(ds)

                                ' Runs on the complete set, after the payment-method replacement.
                                ds = MakeCompatible32And33(ds)

                                Dim tempdir As String = gSystemConfig.TempDirectory

                                ' The directory is created if missing and then checked again, so a
                                ' failed creation ends in the exception below.
                                If Not Directory.Exists(tempdir) Then Directory.CreateDirectory(tempdir)

                                If Directory.Exists(tempdir) Then

                                    ' Applied before writing, so both the file and the returned
                                    ' set carry its changes.
                                    SetNullToDefaultValues(ds)
                                    ' Same path as XmlReportFile; any file left by an earlier call
                                    ' is overwritten.
                                    ds.WriteXml(String.Format("{0}\facturaPDF.xml", tempdir))
                                    dataSource = ds
                                Else
                                    Throw New Exception(String.Format("No encontré el directorio temporal de {0}.", gSystemConfig.ModuleName))
                                End If
                            Else
                                Throw New Exception("No pude obtener las tablas de encabezado y detalle de la operación")
                            End If
                        End With

                    End If
                Else
                    Throw New Exception("No es posible crear el origen de datos debido a que no especificó una serie válida.")
                End If
                Return dataSource
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The XML file GetReportDataSource writes the report data to (facturaPDF.xml in the
        ''' temporary directory), read by the DevExpress reports through XmlDataPath.
        ''' </summary>
        Public ReadOnly Property XmlReportFile As String
            Get
                ' Built the same way as the path written in GetReportDataSource, so the two match.
                ' When TempDirectory has its default ending in a backslash the path holds two
                ' separators, which Windows file APIs accept.
                Return String.Format("{0}\facturaPDF.xml", gSystemConfig.TempDirectory)
            End Get
        End Property

        ''' <summary>
        ''' Loads the book data set filtered by num_doc, for example "num_doc = 15" for operation
        ''' 15. It returns the header table renamed Book_Header, or Nothing when there are no header
        ''' rows or any error occurs, so callers cannot tell these cases apart.
        ''' </summary>
        Public Function GetOperationDataTable(ByVal BookId As Integer, ByVal OperationId As Integer) As DataTable
            Try

                Dim _bookdataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(BookId, String.Format("num_doc = {0}", OperationId))


                If _bookdataset IsNot Nothing AndAlso _bookdataset.HeaderTable IsNot Nothing AndAlso _bookdataset.HeaderTable.Rows.Count > 0 Then
                    _bookdataset.HeaderTable.TableName = "Book_Header"

                    Return _bookdataset.HeaderTable
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ' Actualmente el campo "MetodoPago" no es envíado desde SAT-W, sino se envía un ID de un catálogo en "Maestras".
        ' Como solución, se estará recuperando la descripción del ID, para mostrar en Book_Header.MetodoPago la descripción
        ' y no el código en el reporte PDF.
        ' Una solución definitiva sería que SAT-W mande directamente la descripción de forma automática o que la interfaz gráfica se mastique la descripción.

        Private Function ChangeMetodoPago(ByVal DS As DataSet) As DataSet
            ' Treats the first Book_Header row's MetodoDePago as a comma-separated list of
            ' catalogue codes and replaces it with their descriptions joined by ", ". It leaves
            ' the value as it is when nothing is found.
            Try

                Dim TableNameMetodoPago As String = ""

                Dim MaestrasDAL = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}

                ' The catalogue table name comes from the maestra definition; if it is Nothing the
                ' header is left untouched.
                TableNameMetodoPago = MaestrasDAL.GetHeaderTableName("eMetodoDePago")

                If Not IsNothing(TableNameMetodoPago) Then
                    If Not DS.Tables("Book_Header") Is Nothing AndAlso DS.Tables("Book_Header").Rows.Count > 0 Then

                        ' Only the first header row is used; a missing MetodoDePago column throws
                        ' and the Catch returns the set unchanged.
                        Dim aSplited = DS.Tables("Book_Header").AsEnumerable()(0)("MetodoDePago").ToString().Split(",")

                        Dim sqlWhere As String = ""

                        For Each value In aSplited
                            ' Each code is wrapped in single quotes with embedded quotes doubled,
                            ' so "01,99" becomes '01','99' for the IN list.
                            sqlWhere = $"{sqlWhere}{If(sqlWhere = "", "", ",")}'{value.Replace("'", "''")}'"
                        Next

                        ' Only catalogue rows with a positive num_doc are matched.
                        Dim SQLCommand = $"select Descripcion from {TableNameMetodoPago} where (num_doc>0) and (clave in ({sqlWhere}))"

                        Dim Dt As DataTable = SqlHelper.ExecuteDatatable(SQLCommand, ConnectionString)

                        If Not IsDBNull(Dt) Then
                            Dim SMetodoPago As String = ""

                            For Each mrow As DataRow In Dt.Rows
                                ' Descriptions are joined in the order the query returns them,
                                ' which need not be the order of the codes.
                                SMetodoPago = $"{SMetodoPago}{If(SMetodoPago = "", "", ", ")}{mrow("Descripcion")}"
                            Next

                            ' If no code matched, SMetodoPago stays empty and the original codes
                            ' remain in the header.
                            If SMetodoPago <> "" Then DS.Tables("Book_Header").AsEnumerable()(0)("MetodoDePago") = SMetodoPago
                        End If
                    End If

                End If

                Return DS

            Catch ex As Exception
                ' Any failure, including a query error, leaves the data set as it came in rather
                ' than stopping the report.
                Return DS 'No se pudo cambiar por el MetodoPago "Descripción", pero devolverá tal y como está.
            End Try
        End Function

    End Class

End Namespace
