' Imports CFDI XML invoice files into rows of a DataTable supplied by the caller and records each
' import in a log. GetXmlFileInfo first calls IsValid, which strips addenda and complements from
' the text, parses it into the shared ActualDataSet and loads company data. GetXmlFileInfo then
' parses the same text again to read the version. It fills the row from typed 2.2, 3.2 or 3.3
' objects loaded from the file, taking stamp and date values from ActualDataSet. When a DataSet
' read fails, the retry renames relations through Tables_CollectionChanging and the shared counter
' cont, and whether or not the row fills, the method ends by saving a log entry and storing its id
' in the row.
Imports CFDLib
Imports System.IO
Imports CFDLib.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
Partial Public Class CLS_IoXMLBAL

#Region "Atributos y Propiedades"
    ''' <summary>
    ''' Filled by IsValid and read afterwards by GetXmlFileInfo for the Comprobante date and the
    ''' TimbreFiscalDigital values, so IsValid must run on the same instance before those reads;
    ''' each call replaces it.
    ''' </summary>
    Public ActualDataSet As DataSet = Nothing
    Public dtRegimen As New DataTable
    ''' <summary>
    ''' Stays Nothing when the global system connection string is blank, until a caller sets
    ''' ConnectionString; it is passed to the log and company business objects.
    ''' </summary>
    Dim m_ConnectionString As String
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses how the log entry is labelled and whether a failed file raises an exception after
    ''' logging, instead of coming back as a row marked IsValid 2.
    ''' </summary>
    Dim m_IsWebImporting As Boolean
    Public Property IsWebImporting() As Boolean
        Get
            Return m_IsWebImporting
        End Get
        Set(value As Boolean)
            m_IsWebImporting = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by the company data that IsValid reads on every successful validation.
    ''' </summary>
    Public Property FacturakInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
    Public Property CompanyList As New List(Of Entity.CLS_CompConInfo)

    ''' <summary>
    ''' Overwritten by each 3.2 or 3.3 file that loads without error, so it holds the foreign trade
    ''' complement of the last such file only.
    ''' </summary>
    Public ComplementoComercioExteriorInfoFile As List(Of Entity.CLS_ComercioExteriorInfo)
#End Region

    Sub New()
        ' Copies the global connection string only when it has non-blank text, so a blank setting
        ' leaves the property unset rather than empty.
        If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If

    End Sub

    ''' <summary>
    ''' Obtiene la infromacion del XML, si el archivo no es xml o la estructura no es compatible con esta version regresa vacio
    ''' </summary>
    ''' <param name="FilePath">Parametro FilePath: Ruta de el CFD a verificar su estructura</param>
    ''' <returns> Regresa un datarow vacio si el archivo no es reconocido como un documento valido</returns>
    Public Overridable Function GetXmlFileInfo(TipoFecha As String, FilePath As String, ErrorPath As String, dt As DataTable, ByRef BitacoraInfo As Entity.CLS_BitacoraInfo) As DataRow
        ' The row is created from dt but never added to it; the caller receives it and decides
        ' whether to add it.
        Dim vRow As DataRow
        vRow = dt.NewRow
        ' Writes the log entry in the Finally block, using this instance's connection string.
        Dim comprobanteBal As New CLS_BitacoraBAL With {.ConnectionString = m_ConnectionString}
        Dim fechaEmision As Date
        Dim currentComprobante As New CLS_ComprobanteInfo

        ' Turns the two-character sequences for ü and Ü back into the single letters before
        ' anything parses the text; the Xml column later reads the raw file without this repair.
        currentComprobante.CFDXML = ReadTextFile(FilePath, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
        Dim addendaBAL As New BusinessLayer.CLS_AddendaBAL
        ' Addenda and complements are stripped only from this in-memory text; the typed loads
        ' below read FilePath directly, so they still see the whole document, foreign trade
        ' complement included.
        addendaBAL.RemoveAddendaNode(currentComprobante)
        Dim CLS_IoXMLBAL As New CLS_IoXMLBAL
        CLS_IoXMLBAL.RemoveComplementosNode(currentComprobante)

        Dim sr As StringReader = New StringReader(currentComprobante.CFDXML)
        Dim xmlData As New DataSet()

        Try
            ' IsValid either returns True or throws, and a throw lands in the Catch below, so the
            ' row is marked invalid with the message from IsValid.
            If IsValid(FilePath) = True Then
                ' Read the same way IsValid does: a second attempt uses the rename handler.
                Try
                    xmlData.ReadXml(sr)
                Catch ex As Exception
                    ' The counter is reset so relation suffixes start at 1 for this read.
                    cont = 0
                    sr = New StringReader(currentComprobante.CFDXML)
                    xmlData = New DataSet()
                    AddHandler xmlData.Tables.CollectionChanging, AddressOf Tables_CollectionChanging
                    xmlData.ReadXml(sr)
                End Try

                ' A document without a Comprobante table, such as a withholding, goes through the
                ' 3.3 block, which checks its root element.
                Dim versionComprobante As String = "3.3"
                ' Only 2.2, 3.2 and 3.3 are handled; any other version matches no block, so the
                ' row comes back with no fields set and the log records "Archivo Invalido" and
                ' "Desconocido".
                If xmlData.Tables.Contains("Comprobante") Then versionComprobante = xmlData.Tables.Item("Comprobante").Rows(0)("Version").ToString

                If versionComprobante = "2.2" Then
                    With vRow
                        .BeginEdit()
                        vRow("FullFileName") = FilePath
                        ' Takes the text after the last backslash, so for C:\in\a.xml this gives
                        ' a.xml; a path that uses forward slashes is kept whole.
                        vRow("FileName") = FilePath.Split("\"c).Last

                        Dim xDoc = XDocument.Load(FilePath)
                        If xDoc IsNot Nothing Then
                            ' The root name is compared in upper case, so Retenciones in any
                            ' casing takes the withholding branch, which fills only the file names
                            ' and Folio.
                            If String.Equals(xDoc.Root.Name.LocalName.ToUpper, "RETENCIONES") Then
                                Dim currentRetenciones As cfdRetencionV1.Retenciones
                                currentRetenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                                vRow("Folio") = currentRetenciones.FolioInt

                            Else

                                Dim Comprobante As New cfdv2_2.Comprobante
                                Try
                                    Comprobante = cfdv2_2.Comprobante.LoadFromFile(FilePath)

                                Catch ex As Exception
                                    ' Any load failure is replaced by one generic structure
                                    ' message, which the outer Catch writes to ResultMessage.
                                    Throw New Exception("La estructura del archivo XML no es correcta")

                                End Try

                                If Comprobante.serie Is Nothing Then
                                    Comprobante.serie = String.Empty
                                End If

                                ' Chooses Origen for a 2.2 document from the file path.
                                vRow("Origen") = GetComprobanteOrigen2_2(FilePath)
                                vRow("TipoComprobante") = Comprobante.tipoDeComprobante
                                vRow("Serie") = Comprobante.serie
                                vRow("Folio") = IIf(IsNothing(Comprobante.folio), "", Comprobante.folio)
                                ' The issue date is read from ActualDataSet, filled by IsValid,
                                ' not from the typed object, and version 2.2 also uses it as the
                                ' stamp date.
                                vRow("FechaFacturacion") = ActualDataSet.Tables.Item("Comprobante").Rows(0)("fecha")
                                vRow("FechaTimbrado") = vRow("FechaFacturacion")
                                vRow("RFCEmisor") = Comprobante.Emisor.rfc
                                vRow("RFCReceptor") = Comprobante.Receptor.rfc

                                vRow("Subtotal") = Comprobante.subTotal
                                vRow("Total") = Comprobante.total

                                ' Only the first transferred tax is taken as Iva; for transfers of
                                ' 16 and 5 the column gets 16.
                                If Comprobante.Impuestos.Traslados.Count > 0 Then
                                    vRow("Iva") = Comprobante.Impuestos.Traslados.Item(0).importe
                                Else
                                    vRow("Iva") = 0
                                End If
                                Try
                                Catch ex As Exception

                                End Try
                                ' TipoFecha is not consulted for 2.2; Anio and Mes always come
                                ' from the issue date.
                                fechaEmision = vRow("FechaFacturacion")

                                vRow("Xml") = ReadTextFile(FilePath, Nothing)
                                vRow("RazonSocialEmisor") = Comprobante.Emisor.nombre
                                vRow("RazonSocialReceptor") = Comprobante.Receptor.nombre
                                vRow("Anio") = fechaEmision.Year
                                vRow("Mes") = GetMonthName(fechaEmision)
                                ' IIf evaluates both branches, which is harmless here because each
                                ' is a plain value.
                                vRow("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, "")
                                vRow("TipoCambio") = Comprobante.TipoCambio
                                vRow("FormaDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.formaDePago), Comprobante.formaDePago, "")
                                vRow("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.metodoDePago), Comprobante.metodoDePago, "")
                                vRow("IsValid") = 1
                                ' Stored as a number, unlike versionComprobante, which is compared
                                ' as text.
                                vRow("Version") = 2.2
                            End If
                        End If
                    End With
                End If

                If versionComprobante = "3.2" Then
                    With vRow
                        .BeginEdit()
                        vRow("FullFileName") = FilePath
                        vRow("FileName") = FilePath.Split("\"c).Last

                        Dim xDoc = XDocument.Load(FilePath)
                        If xDoc IsNot Nothing Then
                            If String.Equals(xDoc.Root.Name.LocalName.ToUpper, "RETENCIONES") Then
                                Dim currentRetenciones As cfdRetencionV1.Retenciones
                                currentRetenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                                vRow("Folio") = currentRetenciones.FolioInt

                            Else
                                Dim Comprobante As New cfdv3_2.Comprobante

                                Try
                                    Comprobante = cfdv3_2.Comprobante.LoadFromFile(FilePath)
                                    ' The typed 3.2 object's complement content is copied into a
                                    ' 3.3 object, so the same data-layer call used for 3.3 can
                                    ' extract the foreign trade complement.
                                    Dim CompAux = New cfdv3_3.Comprobante
                                    CompAux.Complemento.Any = Comprobante.Complemento.Any
                                    Dim CompDao As New Data.CLS_gMaestraDAL
                                    ComplementoComercioExteriorInfoFile = CompDao.GetComercioExterior(CompAux)

                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")

                                End Try
                                If Comprobante.serie Is Nothing Then
                                    Comprobante.serie = String.Empty
                                End If
                                vRow("Origen") = GetComprobanteOrigen(FilePath)
                                vRow("TipoComprobante") = Comprobante.tipoDeComprobante
                                vRow("Serie") = Comprobante.serie
                                vRow("Folio") = IIf(IsNothing(Comprobante.folio), "", Comprobante.folio)

                                ' A 3.2 document without a TimbreFiscalDigital table is rejected;
                                ' the exception marks the row IsValid 2 through the outer Catch.
                                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                    vRow("FechaTimbrado") = ActualDataSet.Tables.Item("TimbreFiscalDigital").Rows(0)("FechaTimbrado")

                                    vRow("UUID") = ActualDataSet.Tables.Item("TimbreFiscalDigital").Rows(0)("UUID")
                                Else
                                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                                End If
                                vRow("FechaFacturacion") = ActualDataSet.Tables.Item("Comprobante").Rows(0)("fecha")
                                vRow("RFCEmisor") = Comprobante.Emisor.rfc
                                vRow("RFCReceptor") = Comprobante.Receptor.rfc

                                vRow("Subtotal") = Comprobante.subTotal
                                vRow("Total") = Comprobante.total

                                If Comprobante.Impuestos.Traslados.Count > 0 Then
                                    vRow("Iva") = Comprobante.Impuestos.Traslados.Item(0).importe
                                Else
                                    vRow("Iva") = 0
                                End If
                                ' Any failure reading the withheld total is ignored, so a table
                                ' without a Retencion column still gets its row.
                                Try
                                    vRow("Retencion") = Comprobante.Impuestos.totalImpuestosRetenidos
                                Catch ex As Exception

                                End Try


                                ' The stamp date drives Anio and Mes when TipoFecha is "Fecha de
                                ' Timbrado" or is null or empty, and any other text selects the
                                ' issue date; for "Fecha de Emisión" a document stamped on 2
                                ' January but issued on 31 December is filed under December.
                                If String.Compare(TipoFecha, "Fecha de Timbrado") = 0 Then
                                    fechaEmision = vRow("FechaTimbrado")
                                Else
                                    If String.IsNullOrEmpty(TipoFecha) Then
                                        fechaEmision = vRow("FechaTimbrado")
                                    Else
                                        fechaEmision = vRow("FechaFacturacion")
                                    End If
                                End If

                                ' The Xml column holds the file as read from disk, with addenda
                                ' and complements and without the ü repair.
                                vRow("Xml") = ReadTextFile(FilePath, Nothing)
                                vRow("RazonSocialEmisor") = Comprobante.Emisor.nombre
                                vRow("RazonSocialReceptor") = Comprobante.Receptor.nombre
                                vRow("Anio") = fechaEmision.Year
                                vRow("Mes") = GetMonthName(fechaEmision)
                                vRow("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, "")
                                vRow("TipoCambio") = Comprobante.TipoCambio
                                vRow("FormaDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.formaDePago), Comprobante.formaDePago, "")
                                vRow("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.metodoDePago), Comprobante.metodoDePago, "")
                                vRow("IsValid") = 1
                                vRow("Version") = 3.2
                            End If

                        End If

                    End With
                End If


                If versionComprobante = "3.3" Then
                    With vRow
                        .BeginEdit()
                        vRow("FullFileName") = FilePath
                        vRow("FileName") = FilePath.Split("\"c).Last

                        Dim xDoc = XDocument.Load(FilePath)
                        If xDoc IsNot Nothing Then
                            If String.Equals(xDoc.Root.Name.LocalName.ToUpper, "RETENCIONES") Then
                                Dim currentRetenciones As cfdRetencionV1.Retenciones
                                currentRetenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                                vRow("Folio") = currentRetenciones.FolioInt

                            Else
                                Dim Comprobante As New cfdv3_3.Comprobante

                                Try
                                    ' The foreign trade data is read from the typed object loaded
                                    ' from the file, which still holds the complements stripped
                                    ' from the text.
                                    Comprobante = cfdv3_3.Comprobante.LoadFromFile(FilePath)
                                    Dim CompDao As New Data.CLS_gMaestraDAL
                                    ComplementoComercioExteriorInfoFile = CompDao.GetComercioExterior(Comprobante)

                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")

                                End Try
                                If Comprobante.Serie Is Nothing Then
                                    Comprobante.Serie = String.Empty
                                End If
                                ' Chooses Origen for a 3.3 document from the file path.
                                vRow("Origen") = GetComprobanteOrigen3_3(FilePath)
                                vRow("TipoComprobante") = Comprobante.TipoDeComprobante
                                vRow("Serie") = Comprobante.Serie
                                vRow("Folio") = IIf(IsNothing(Comprobante.Folio), "", Comprobante.Folio)

                                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                    vRow("FechaTimbrado") = ActualDataSet.Tables.Item("TimbreFiscalDigital").Rows(0)("FechaTimbrado")

                                    vRow("UUID") = ActualDataSet.Tables.Item("TimbreFiscalDigital").Rows(0)("UUID")
                                Else
                                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                                End If
                                vRow("FechaFacturacion") = ActualDataSet.Tables.Item("Comprobante").Rows(0)("fecha")
                                vRow("RFCEmisor") = Comprobante.Emisor.Rfc
                                vRow("RFCReceptor") = Comprobante.Receptor.Rfc

                                vRow("Subtotal") = Comprobante.SubTotal
                                vRow("Total") = Comprobante.Total

                                ' Iva starts at zero and adds the Importe of every transfer whose
                                ' Impuesto code is "002"; for transfers 002 of 16.00, 002 of 8.00
                                ' and 003 of 5.00 it ends at 24.00.
                                vRow("Iva") = 0
                                If Comprobante.Impuestos IsNot Nothing AndAlso Comprobante.Impuestos.Traslados IsNot Nothing AndAlso Comprobante.Impuestos.Traslados.Count > 0 Then
                                    For Each iva In Comprobante.Impuestos.Traslados
                                        Select Case iva.Impuesto
                                            Case "002"
                                                vRow("Iva") += iva.Importe
                                            Case Else

                                        End Select
                                    Next
                                End If
                                ' Retencion is written only when the table has the column and the
                                ' document has a taxes node, so tables without it still import.
                                If vRow.Table.Columns.Contains("Retencion") AndAlso Comprobante.Impuestos IsNot Nothing Then
                                    vRow("Retencion") = Comprobante.Impuestos.TotalImpuestosRetenidos
                                End If

                                ' The document is loaded from the file again, and the identifying
                                ' fields, stamp data, issue date and amounts are written once
                                ' more; Iva and Retencion keep the values computed above.
                                Try
                                    Comprobante = cfdv3_3.Comprobante.LoadFromFile(FilePath)
                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")

                                End Try
                                If Comprobante.Serie Is Nothing Then
                                    Comprobante.Serie = String.Empty
                                End If
                                vRow("Origen") = GetComprobanteOrigen3_3(FilePath)
                                vRow("TipoComprobante") = Comprobante.TipoDeComprobante
                                vRow("Serie") = Comprobante.Serie
                                vRow("Folio") = IIf(IsNothing(Comprobante.Folio), "", Comprobante.Folio)

                                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                    vRow("FechaTimbrado") = ActualDataSet.Tables.Item("TimbreFiscalDigital").Rows(0)("FechaTimbrado")

                                    vRow("UUID") = ActualDataSet.Tables.Item("TimbreFiscalDigital").Rows(0)("UUID")
                                Else
                                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                                End If
                                vRow("FechaFacturacion") = ActualDataSet.Tables.Item("Comprobante").Rows(0)("fecha")
                                vRow("RFCEmisor") = Comprobante.Emisor.Rfc
                                vRow("RFCReceptor") = Comprobante.Receptor.Rfc

                                vRow("Subtotal") = Comprobante.SubTotal
                                vRow("Total") = Comprobante.Total


                                ' Same date choice as in the 3.2 block: the stamp date unless
                                ' TipoFecha holds some text other than "Fecha de Timbrado".
                                If String.Compare(TipoFecha, "Fecha de Timbrado") = 0 Then
                                    fechaEmision = vRow("FechaTimbrado")
                                Else
                                    If String.IsNullOrEmpty(TipoFecha) Then
                                        fechaEmision = vRow("FechaTimbrado")
                                    Else
                                        fechaEmision = vRow("FechaFacturacion")
                                    End If
                                End If


                                vRow("Xml") = ReadTextFile(FilePath, Nothing)

                                vRow("RazonSocialEmisor") = Comprobante.Emisor.Nombre
                                vRow("RazonSocialReceptor") = Comprobante.Receptor.Nombre
                                vRow("Anio") = fechaEmision.Year
                                vRow("Mes") = GetMonthName(fechaEmision)
                                vRow("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, "")
                                vRow("TipoCambio") = Comprobante.TipoCambio
                                vRow("FormaDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.FormaPago), Comprobante.FormaPago, "")
                                vRow("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.MetodoPago), Comprobante.MetodoPago, "")
                                vRow("IsValid") = 1
                                vRow("Version") = 3.3
                            End If
                        End If
                    End With
                End If

            Else
                ' The Finally block still runs here, so a log entry is saved before Nothing is
                ' returned.
                Return Nothing
            End If
        Catch ex As Exception

            ' IsValid 2 marks a failed row, while 1 marks a filled one; the message reaches both
            ' the row and the log entry.
            vRow("ResultMessage") = ex.Message
            vRow("IsValid") = 2
            If BitacoraInfo Is Nothing Then BitacoraInfo = New Entity.CLS_BitacoraInfo
            BitacoraInfo.Message = ex.Message
        Finally
            ' Closes the BeginEdit from whichever version block ran, including after an exception.
            vRow.EndEdit()

            If BitacoraInfo Is Nothing Then BitacoraInfo = New Entity.CLS_BitacoraInfo
            ' Columns never reached keep DBNull, so a file that failed early is logged under these
            ' defaults, such as "Archivo Invalido" for FileName.
            BitacoraInfo.FileName = IIf(Not IsDBNull(vRow("FileName")), vRow("FileName"), "Archivo Invalido")
            ' Only the date part is kept, so both log dates carry midnight of the import day.
            BitacoraInfo.FechaImportacion = Now.Date
            BitacoraInfo.XML = IIf(Not IsDBNull(vRow("Xml")), vRow("Xml"), "No se reconoce como archivo válido.")
            BitacoraInfo.FullFileName = IIf(Not IsDBNull(vRow("FullFileName")), vRow("FullFileName"), "Archivo Invalido")
            BitacoraInfo.Origen = IIf(Not IsDBNull(vRow("Origen")), vRow("Origen"), "Desconocido")
            BitacoraInfo.FechaDeEvento = Now.Date
            If IsWebImporting Then
                BitacoraInfo.Usuario = "Desconocido"
                BitacoraInfo.Evento = "Importación Web"
                ' The log is saved before any rethrow, so a failed web import still has its entry
                ' and IdBitacora.
                vRow("IdBitacora") = comprobanteBal.Save(BitacoraInfo)

                ' A web import raises the stored message for failed rows, and an exception thrown
                ' in Finally replaces the return; the desktop path below returns the row marked 2
                ' instead.
                If Not IsDBNull(vRow("IsValid")) AndAlso vRow("IsValid") = 2 AndAlso Not IsDBNull(vRow("ResultMessage")) AndAlso Not String.IsNullOrEmpty(vRow("ResultMessage")) Then
                    Throw New Exception(vRow("ResultMessage"))
                End If
            Else
                ' Desktop imports log the login of the current global user.
                BitacoraInfo.Usuario = PROCNASA.GLOBAL.gUsuario.Login
                BitacoraInfo.Evento = "Importación"

                vRow("IdBitacora") = comprobanteBal.Save(BitacoraInfo)
            End If
        End Try

        Return vRow

    End Function

    ''' <summary>
    ''' Shared across every instance and thread; each retry after a failed read resets it, and the
    ''' handler adds one for each table added to the collection.
    ''' </summary>
    Public Shared cont As Integer = 0
    ''' <summary>
    ''' Runs before each table is added while a DataSet reads XML. When a table of the same name
    ''' already exists with child relations, the first relation gets the current counter appended.
    ''' For example, with cont at 3, Concepto_Impuestos becomes Concepto_Impuestos3, so a relation
    ''' created next for the new table does not reuse that name.
    ''' </summary>
    Public Shared Sub Tables_CollectionChanging(sender As Object, e As EventArgs)
        Dim ea As System.ComponentModel.CollectionChangeEventArgs = DirectCast(e, System.ComponentModel.CollectionChangeEventArgs)
        Dim coll As System.Data.DataTableCollection = DirectCast(sender, System.Data.DataTableCollection)
        Dim table As System.Data.DataTable = DirectCast(ea.Element, System.Data.DataTable)

        cont = cont + 1

        If coll.Contains(table.TableName) Then
            Dim existingTable As System.Data.DataTable = coll(table.TableName)
            If existingTable.ChildRelations.Count > 0 Then
                'Sólo se acepta una relación entre estas tablas
                existingTable.ChildRelations(0).RelationName &= cont.ToString()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True or throws; it never returns False. Empty file text, a failed parse, a document
    ''' without both Emisor and Receptor tables, or a failed company lookup all end in an exception
    ''' carrying the inner message.
    ''' </summary>
    Public Function IsValid(FullFileName As String) As Boolean
        Try
            Dim currentComprobante As New CLS_ComprobanteInfo

            ' The same repair and stripping as in GetXmlFileInfo, so both parsed DataSets come
            ' from identical text.
            currentComprobante.CFDXML = ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

            If Not String.IsNullOrEmpty(currentComprobante.CFDXML) Then
                Dim addendaBAL As New BusinessLayer.CLS_AddendaBAL
                addendaBAL.RemoveAddendaNode(currentComprobante)
                RemoveComplementosNode(currentComprobante)

                Dim sr As StringReader = New StringReader(currentComprobante.CFDXML)
                ' The first read runs without the handler; only when it throws is the text parsed
                ' again into a new DataSet with relation renaming.
                Try
                    ActualDataSet = New DataSet()
                    ActualDataSet.ReadXml(sr)
                Catch ex As Exception
                    cont = 0
                    sr = New StringReader(currentComprobante.CFDXML)
                    ActualDataSet = New DataSet()
                    AddHandler ActualDataSet.Tables.CollectionChanging, AddressOf Tables_CollectionChanging
                    ActualDataSet.ReadXml(sr)
                End Try

                ' Both tables must be present. Tables are matched by name in any namespace, since a
                ' payroll complement adds Emisor and Receptor tables of its own, and
                ' Tables.Contains is False for a name held in two namespaces.
                Dim tableNames = ActualDataSet.Tables.Cast(Of DataTable)().Select(Function(t) t.TableName).ToList()
                If Not (tableNames.Contains("Emisor") AndAlso tableNames.Contains("Receptor")) Then
                    Throw New Exception("Este documento no es valido.")
                End If

                Dim ccBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
                ' The company data is read again on each validation with the current
                ' ConnectionString, replacing FacturakInfo.
                FacturakInfo = ccBAL.GetCompaniaInfo
            Else
                Throw New Exception("El archivo no contiene datos.")
            End If
        Catch ex As Exception
            ' Only the message is kept in the new exception; the inner exception and its stack are
            ' not passed on.
            Throw New Exception(ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads the file as a typed 3.2 Comprobante and passes the object to the overload that takes
    ''' it.
    ''' </summary>
    Public Function GetComprobanteOrigen(fullFileName As String) As String
        Return GetComprobanteOrigen(EntityObjects.cfdv3_2.Comprobante.LoadFromFile(fullFileName))
    End Function
    ''' <summary>
    ''' Loads the file as a typed 2.2 Comprobante and passes the object to the overload that takes
    ''' it.
    ''' </summary>
    Public Function GetComprobanteOrigen2_2(fullFileName As String) As String
        Return GetComprobanteOrigen2_2(EntityObjects.cfdv2_2.Comprobante.LoadFromFile(fullFileName))
    End Function
End Class
End Namespace
