' Turns one CFDI XML file on disk into a filled row with the schema of a caller-supplied
' DataTable, and records the import in the Bitacora log. GetXmlFileInfo first calls IsValid, which
' reads the file text, strips the Addenda and Complemento nodes, loads the rest into ActualDataSet
' and loads company data. GetXmlFileInfo then reads the document version and fills the row from a
' typed 2.2, 3.2 or 3.3 Comprobante, taking the issue date and stamp data from ActualDataSet, so
' IsValid must run first. When DataSet.ReadXml fails, both methods retry with
' Tables_CollectionChanging attached, which renames relations using the shared counter cont. A
' failure becomes IsValid = 2 with its message on the row, and the log entry is saved from the
' Finally block.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.ComponentModel
Imports System.Xml.Linq
Imports System.Xml
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace Business
    Partial Public Class CLS_IoXMLBAL
        ''' <summary>
        ''' Filled by IsValid from the file text with the Addenda and Complemento nodes removed.
        ''' GetXmlFileInfo reads the Comprobante date and the TimbreFiscalDigital row from it, so it
        ''' holds the last file validated by this instance.
        ''' </summary>
        Public ActualDataSet As DataSet = Nothing
        Public dtRegimen As New DataTable
        ''' <summary>
        ''' Set by GetXmlFileInfo from the Complemento of a 3.2 or 3.3 invoice and overwritten on
        ''' each such call. It keeps its earlier value when the file is 2.2, is a retention
        ''' document, or fails to load before the assignment.
        ''' </summary>
        Public ComplementoComercioExteriorInfoFile As List(Of CLS_ComercioExteriorInfo)

        Private m_ConnectionString As String
        ''' <summary>
        ''' Passed to CLS_BitacoraBAL by GetXmlFileInfo and to CLS_CompaniaBAL by IsValid. The
        ''' constructor seeds it from the global configuration.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        Private m_IsWebImporting As Boolean
        ''' <summary>
        ''' Selects how GetXmlFileInfo logs. True records user Desconocido with event Importación
        ''' Web and rethrows a failure after saving. False records the logged-in user and returns
        ''' the failed row instead.
        ''' </summary>
        Public Property IsWebImporting() As Boolean
            Get
                Return m_IsWebImporting
            End Get
            Set(ByVal value As Boolean)
                m_IsWebImporting = value
            End Set
        End Property
        Private _FacturakInfo As New eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
        ''' <summary>
        ''' Replaced on every IsValid call by the company record loaded through CLS_CompaniaBAL.
        ''' </summary>
        Public Property FacturakInfo() As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            Get
                Return _FacturakInfo
            End Get
            Set(ByVal value As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo)
                _FacturakInfo = value
            End Set
        End Property

        Private _CompanyList As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)
        Public Property CompanyList() As List(Of CLS_CompConInfo)
            Get
                Return _CompanyList
            End Get
            Set(ByVal value As List(Of CLS_CompConInfo))
                _CompanyList = value
            End Set
        End Property

        ''' <summary>
        ''' When the global system connection string is null, empty or only whitespace,
        ''' ConnectionString stays Nothing until a caller sets it.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Builds one row for FilePath and uses dt only for its schema: dt.NewRow creates a
        ''' detached row, so the caller must add it to a table itself. Failures inside the Try leave
        ''' IsValid = 2 and ResultMessage on the row. BitacoraInfo is ByRef: a Nothing argument is
        ''' replaced by a new entry, and the caller receives that entry back filled.
        ''' </summary>
        Public Overridable Function GetXmlFileInfo(ByVal TipoFecha As String, ByVal FilePath As String, ByVal ErrorPath As String, ByVal dt As DataTable, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow
            Dim newRow As DataRow = Nothing
            Dim BitacoraBAL As New CLS_BitacoraBAL With {.ConnectionString = Me.m_ConnectionString}
            newRow = dt.NewRow()
            Dim _ComprobanteInfo As New CLS_ComprobanteInfo
            ' The text is cleaned the same way IsValid cleans it: two mis-encoded sequences become
            ' ü and Ü before the Addenda and Complemento nodes are stripped. This gives the local
            ' DataSet the same content as ActualDataSet.
            _ComprobanteInfo.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            Dim AddendaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
            AddendaBAL.RemoveAddendaNode(_ComprobanteInfo)
            ' A second instance is used only to strip the Complemento nodes. Its constructor reads
            ' the global connection string, but nothing else from that instance is kept.
            Dim BAL As New CLS_IoXMLBAL
            BAL.RemoveComplementosNode(_ComprobanteInfo)
            Dim stream As New StringReader(_ComprobanteInfo.CFDXML)
            Dim ds As New DataSet
            Dim fechaActual As Date
            '|== ERROR ==///
            Try
                ''//== Validate File ==//..
                If Me.IsValid(FilePath) = False Then
                    Return Nothing
                End If
                ' Read the same way IsValid does: a second attempt uses the rename handler.
                Try
                    ' The stream was opened over the cleaned text before the Try. A failed read
                    ' replaces both the stream and the DataSet before the retry.
                    ds.ReadXml(stream)
                Catch ex As Exception
                    ' The counter restarts so the suffixes appended by Tables_CollectionChanging
                    ' begin at 1 for this file.
                    cont = 0
                    stream = New StringReader(_ComprobanteInfo.CFDXML)
                    ds = New DataSet
                    ' With the handler attached, relations of an existing table whose name repeats
                    ' are renamed as the read proceeds. A second failure goes to the outer Catch.
                    AddHandler ds.Tables.CollectionChanging, New CollectionChangeEventHandler(AddressOf Tables_CollectionChanging)
                    ds.ReadXml(stream)
                End Try
                ' A document without a Comprobante table, such as a retention document, goes
                ' through the 3.3 block, which checks its root element.
                Dim VersionComprobante As String = "3.3"
                ' Only row 0 of the Comprobante table is read. A Version value other than 2.2, 3.2
                ' or 3.3 matches no block below. The row then comes back with no data and IsValid
                ' null, and the log gets placeholder values.
                If ds.Tables.Contains("Comprobante") Then VersionComprobante = ds.Tables("Comprobante").Rows(0).Item("Version").ToString
                If VersionComprobante = "2.2" Then
                    newRow.BeginEdit()
                    newRow("FullFileName") = FilePath
                    ' Takes the text after the last backslash. A path that uses only forward
                    ' slashes keeps its full text here.
                    newRow("FileName") = FilePath.Split("\").Last()
                    ' The root name is checked on the file as stored on disk, not on the cleaned
                    ' text.
                    Dim Doc As XDocument = XDocument.Load(FilePath)
                    If Not Doc Is Nothing Then
                        ' A retention document only gets its Folio on the row. The other columns,
                        ' including IsValid and Version, stay null.
                        If String.Equals(Doc.Root.Name.LocalName.ToUpper(), "RETENCIONES") Then
                            Dim __Retenciones As cfdRetencionV1.Retenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                            newRow.Item("Folio") = __Retenciones.FolioInt

                        Else
                            Dim fiscal_Invoice As New cfdv2_2.Comprobante
                            Try
                                fiscal_Invoice = cfdv2_2.Comprobante.LoadFromFile(FilePath)
                            Catch ex As Exception
                                ' Any deserialization error is replaced by one fixed message,
                                ' which the outer Catch copies to ResultMessage.
                                Throw New Exception("La estructura del archivo XML no es correcta")
                            End Try
                            If fiscal_Invoice.serie Is Nothing Then
                                fiscal_Invoice.serie = String.Empty
                            End If
                            ' Each GetComprobanteOrigen overload loads the file again into its
                            ' typed Comprobante before computing the origin.
                            newRow.Item("Origen") = GetComprobanteOrigen2_2(FilePath)
                            newRow.Item("TipoComprobante") = fiscal_Invoice.tipoDeComprobante
                            newRow.Item("Serie") = fiscal_Invoice.serie
                            newRow.Item("Folio") = IIf(IsNothing(fiscal_Invoice.folio), "", fiscal_Invoice.folio)
                            ' The date comes from ActualDataSet as filled by IsValid, not from the
                            ' typed object. A 2.2 document has no stamp, so its stamp date is set
                            ' to the same value.
                            newRow.Item("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0).Item("fecha")
                            newRow.Item("FechaTimbrado") = newRow.Item("FechaFacturacion")
                            newRow.Item("RFCEmisor") = fiscal_Invoice.Emisor.rfc
                            newRow.Item("RFCReceptor") = fiscal_Invoice.Receptor.rfc
                            newRow.Item("Subtotal") = fiscal_Invoice.subTotal
                            newRow.Item("Total") = fiscal_Invoice.total
                            ' Only the first transfer tax counts as Iva in this version. For
                            ' example, traslados of 16.00 and 3.00 give Iva 16.00.
                            If fiscal_Invoice.Impuestos.Traslados.Count > 0 Then
                                newRow.Item("Iva") = fiscal_Invoice.Impuestos.Traslados.Item(0).importe
                            Else
                                newRow.Item("Iva") = 0
                            End If
                            ' A 2.2 row always takes its year and month from the issue date,
                            ' whatever TipoFecha says.
                            fechaActual = newRow.Item("FechaFacturacion")

                            ' Stores the original file text, without the character replacements
                            ' and without the Addenda and Complemento removal.
                            newRow.Item("Xml") = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing)
                            newRow.Item("RazonSocialEmisor") = fiscal_Invoice.Emisor.nombre
                            newRow.Item("RazonSocialReceptor") = fiscal_Invoice.Receptor.nombre
                            newRow.Item("Anio") = fechaActual.Year
                            newRow.Item("Mes") = GetMonthName(fechaActual)
                            newRow.Item("Moneda") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.Moneda)), fiscal_Invoice.Moneda, "")
                            newRow.Item("TipoCambio") = fiscal_Invoice.TipoCambio
                            newRow.Item("FormaDePago") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.formaDePago)), fiscal_Invoice.formaDePago, "")
                            newRow.Item("MetodoDePago") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.metodoDePago)), fiscal_Invoice.metodoDePago, "")


                            newRow.Item("IsValid") = 1
                            ' Version is stored as a number, while VersionComprobante above is
                            ' compared as text.
                            newRow.Item("Version") = 2.2
                        End If
                    End If
                End If
                If VersionComprobante = "3.2" Then
                    newRow.BeginEdit()
                    newRow("FullFileName") = FilePath
                    newRow("FileName") = FilePath.Split("\").Last()
                    Dim Doc As XDocument = XDocument.Load(FilePath)
                    If Not Doc Is Nothing Then
                        If String.Equals(Doc.Root.Name.LocalName.ToUpper(), "RETENCIONES") Then
                            Dim __Retenciones As cfdRetencionV1.Retenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                            newRow.Item("Folio") = __Retenciones.FolioInt
                        Else
                            Dim fiscal_Invoice As New cfdv3_2.Comprobante
                            Try
                                fiscal_Invoice = cfdv3_2.Comprobante.LoadFromFile(FilePath)
                                ' Only the Complemento content is copied into an empty 3.3
                                ' Comprobante, because GetComercioExterior takes that type. An
                                ' error here is also reported as a structure error.
                                Dim FisIn3_3 As New cfdv3_3.Comprobante
                                FisIn3_3.Complemento.Any = fiscal_Invoice.Complemento.Any
                                Dim ComExt As New CLS_gMaestraDAL
                                Me.ComplementoComercioExteriorInfoFile = ComExt.GetComercioExterior(FisIn3_3)
                            Catch ex As Exception
                                Throw New Exception("La estructura del archivo XML no es correcta")
                            End Try
                            If fiscal_Invoice.serie Is Nothing Then
                                fiscal_Invoice.serie = String.Empty
                            End If
                            newRow.Item("Origen") = GetComprobanteOrigen(FilePath)
                            newRow.Item("TipoComprobante") = fiscal_Invoice.tipoDeComprobante
                            newRow.Item("Serie") = fiscal_Invoice.serie
                            newRow.Item("Folio") = IIf(IsNothing(fiscal_Invoice.folio), "", fiscal_Invoice.folio)
                            ' A 3.2 or 3.3 invoice without a TimbreFiscalDigital table in
                            ' ActualDataSet fails with its own message. Only row 0 of that table
                            ' is read.
                            If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                newRow.Item("FechaTimbrado") = ActualDataSet.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado")
                                newRow.Item("UUID") = ActualDataSet.Tables("TimbreFiscalDigital")(0).Item("UUID")
                            Else
                                Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                            End If
                            newRow.Item("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0).Item("fecha")
                            newRow.Item("RFCEmisor") = fiscal_Invoice.Emisor.rfc
                            newRow.Item("RFCReceptor") = fiscal_Invoice.Receptor.rfc
                            newRow.Item("Subtotal") = fiscal_Invoice.subTotal
                            newRow.Item("Total") = fiscal_Invoice.total
                            If fiscal_Invoice.Impuestos.Traslados.Count > 0 Then
                                newRow.Item("Iva") = fiscal_Invoice.Impuestos.Traslados.Item(0).importe
                            Else
                                newRow.Item("Iva") = 0
                            End If
                            ' Any failure setting Retencion, such as a missing column or a null
                            ' Impuestos, is ignored, and the column keeps its earlier value.
                            Try
                                newRow.Item("Retencion") = fiscal_Invoice.Impuestos.totalImpuestosRetenidos
                            Catch ex As Exception
                            End Try
                            ' TipoFecha picks the date used for Anio and Mes. The exact text Fecha
                            ' de Timbrado, or a null or empty value, selects the stamp date; any
                            ' other text selects the issue date. For example, an invoice dated 31
                            ' December and stamped 1 January gets January and the next year by
                            ' default, but December otherwise.
                            If String.Compare(TipoFecha, "Fecha de Timbrado") = 0 Then
                                fechaActual = newRow.Item("FechaTimbrado")
                            ElseIf String.IsNullOrEmpty(TipoFecha) Then
                                fechaActual = newRow.Item("FechaTimbrado")
                            Else
                                fechaActual = newRow.Item("FechaFacturacion")
                            End If
                            newRow.Item("Xml") = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing)
                            newRow.Item("RazonSocialEmisor") = fiscal_Invoice.Emisor.nombre
                            newRow.Item("RazonSocialReceptor") = fiscal_Invoice.Receptor.nombre
                            newRow.Item("Anio") = fechaActual.Year
                            newRow.Item("Mes") = GetMonthName(fechaActual)
                            newRow.Item("Moneda") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.Moneda)), fiscal_Invoice.Moneda, "")
                            newRow.Item("TipoCambio") = fiscal_Invoice.TipoCambio
                            newRow.Item("FormaDePago") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.formaDePago)), fiscal_Invoice.formaDePago, "")
                            newRow.Item("MetodoDePago") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.metodoDePago)), fiscal_Invoice.metodoDePago, "")


                            newRow.Item("IsValid") = 1
                            newRow.Item("Version") = 3.2
                        End If
                    End If
                End If
                ' Also the route for files whose DataSet has no Comprobante table, because
                ' VersionComprobante keeps its default.
                If VersionComprobante = "3.3" Then
                    newRow.BeginEdit()
                    newRow("FullFileName") = FilePath
                    newRow("FileName") = FilePath.Split("\").Last()
                    Dim Doc As XDocument = XDocument.Load(FilePath)
                    If Not Doc Is Nothing Then
                        If String.Equals(Doc.Root.Name.LocalName.ToUpper(), "RETENCIONES") Then
                            Dim __Retenciones As cfdRetencionV1.Retenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                            newRow.Item("Folio") = __Retenciones.FolioInt
                        Else
                            Dim fiscal_Invoice As New cfdv3_3.Comprobante
                            Try
                                fiscal_Invoice = cfdv3_3.Comprobante.LoadFromFile(FilePath)
                                Dim ComExt As New CLS_gMaestraDAL
                                Me.ComplementoComercioExteriorInfoFile = ComExt.GetComercioExterior(fiscal_Invoice)
                            Catch ex As Exception
                                Throw New Exception("La estructura del archivo XML no es correcta")
                            End Try
                            If fiscal_Invoice.Serie Is Nothing Then
                                fiscal_Invoice.Serie = String.Empty
                            End If
                            newRow.Item("Origen") = GetComprobanteOrigen3_3(FilePath)
                            newRow.Item("TipoComprobante") = fiscal_Invoice.TipoDeComprobante
                            newRow.Item("Serie") = fiscal_Invoice.Serie
                            newRow.Item("Folio") = IIf(IsNothing(fiscal_Invoice.Folio), "", fiscal_Invoice.Folio)
                            If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                newRow.Item("FechaTimbrado") = ActualDataSet.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado")
                                newRow.Item("UUID") = ActualDataSet.Tables("TimbreFiscalDigital")(0).Item("UUID")
                            Else
                                Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                            End If
                            newRow.Item("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0).Item("fecha")
                            newRow.Item("RFCEmisor") = fiscal_Invoice.Emisor.Rfc
                            newRow.Item("RFCReceptor") = fiscal_Invoice.Receptor.Rfc
                            newRow.Item("Subtotal") = fiscal_Invoice.SubTotal
                            newRow.Item("Total") = fiscal_Invoice.Total
                            ' Iva starts at 0 and adds each transfer tax whose Impuesto is 002.
                            ' For example, 002 amounts of 16.00 and 8.00 plus a 003 amount of 5.00
                            ' give Iva 24.00. A missing Impuestos or Traslados leaves 0.
                            newRow.Item("Iva") = 0
                            If Not fiscal_Invoice.Impuestos Is Nothing Then
                                If Not fiscal_Invoice.Impuestos.Traslados Is Nothing Then
                                    If fiscal_Invoice.Impuestos.Traslados.Count > 0 Then
                                        For Each ImpT As cfdv3_3.ComprobanteImpuestosTraslado In fiscal_Invoice.Impuestos.Traslados
                                            Select Case ImpT.Impuesto
                                                Case "002"
                                                    newRow.Item("Iva") += ImpT.Importe
                                            End Select
                                        Next
                                    End If
                                End If
                            End If
                            ' Unlike the 3.2 block, this checks for the column and for Impuestos
                            ' first, instead of ignoring errors.
                            If newRow.Table.Columns.Contains("Retencion") AndAlso Not fiscal_Invoice.Impuestos Is Nothing Then
                                newRow.Item("Retencion") = fiscal_Invoice.Impuestos.TotalImpuestosRetenidos
                            End If
                            Try
                                ' The file is loaded again and the identifying fields are written
                                ' a second time. Iva and Retencion set above are kept.
                                fiscal_Invoice = cfdv3_3.Comprobante.LoadFromFile(FilePath)
                            Catch ex As Exception
                                Throw New Exception("La estructura del archivo XML no es correcta")
                            End Try
                            If fiscal_Invoice.Serie Is Nothing Then
                                fiscal_Invoice.Serie = String.Empty
                            End If
                            newRow.Item("Origen") = GetComprobanteOrigen3_3(FilePath)
                            newRow.Item("TipoComprobante") = fiscal_Invoice.TipoDeComprobante
                            newRow.Item("Serie") = fiscal_Invoice.Serie
                            newRow.Item("Folio") = IIf(IsNothing(fiscal_Invoice.Folio), "", fiscal_Invoice.Folio)
                            If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                newRow.Item("FechaTimbrado") = ActualDataSet.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado")
                                newRow.Item("UUID") = ActualDataSet.Tables("TimbreFiscalDigital")(0).Item("UUID")
                            Else
                                Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                            End If
                            newRow.Item("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0).Item("fecha")
                            newRow.Item("RFCEmisor") = fiscal_Invoice.Emisor.Rfc
                            newRow.Item("RFCReceptor") = fiscal_Invoice.Receptor.Rfc
                            newRow.Item("Subtotal") = fiscal_Invoice.SubTotal
                            newRow.Item("Total") = fiscal_Invoice.Total
                            ' Same date rule as the 3.2 block: the stamp date unless TipoFecha is
                            ' some text other than Fecha de Timbrado.
                            If String.Compare(TipoFecha, "Fecha de Timbrado") = 0 Then
                                fechaActual = newRow.Item("FechaTimbrado")
                            ElseIf String.IsNullOrEmpty(TipoFecha) Then
                                fechaActual = newRow.Item("FechaTimbrado")
                            Else
                                fechaActual = newRow.Item("FechaFacturacion")
                            End If
                            newRow.Item("Xml") = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing)
                            newRow.Item("RazonSocialEmisor") = fiscal_Invoice.Emisor.Nombre
                            newRow.Item("RazonSocialReceptor") = fiscal_Invoice.Receptor.Nombre
                            newRow.Item("Anio") = fechaActual.Year
                            newRow.Item("Mes") = GetMonthName(fechaActual)
                            newRow.Item("Moneda") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.Moneda)), fiscal_Invoice.Moneda, "")
                            newRow.Item("TipoCambio") = fiscal_Invoice.TipoCambio
                            newRow.Item("FormaDePago") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.FormaPago)), fiscal_Invoice.FormaPago, "")
                            newRow.Item("MetodoDePago") = IIf(Not String.IsNullOrEmpty(CStr(fiscal_Invoice.MetodoPago)), fiscal_Invoice.MetodoPago, "")
                            newRow.Item("IsValid") = 1
                            newRow.Item("Version") = 3.3
                        End If
                    End If

                End If
            Catch ex As Exception
                ' Any exception from the validation or from a version block ends up here. Fields
                ' set before the failure stay on the row.
                newRow.Item("ResultMessage") = ex.Message
                ' 2 marks a failed row, against 1 for a row read successfully.
                newRow.Item("IsValid") = 2
                If BitacoraInfo Is Nothing Then
                    BitacoraInfo = New CLS_BitacoraInfo
                End If
                BitacoraInfo.Message = ex.Message
            Finally
                ' Commits the values proposed since BeginEdit in the version block that ran. When
                ' validation failed, no edit was started.
                newRow.EndEdit()
                If BitacoraInfo Is Nothing Then
                    BitacoraInfo = New CLS_BitacoraInfo
                End If
                ' Each log field falls back to fixed text when its row column is still null. For
                ' example, a file that failed IsValid is logged as Archivo Invalido with origin
                ' Desconocido.
                BitacoraInfo.FileName = IIf(Not IsDBNull(newRow.Item("FileName")), newRow.Item("FileName"), "Archivo Invalido")
                BitacoraInfo.FechaImportacion = Now.Date
                BitacoraInfo.XML = IIf(Not IsDBNull(newRow.Item("Xml")), newRow.Item("Xml"), "No se reconoce como archivo válido.")
                BitacoraInfo.FullFileName = IIf(Not IsDBNull(newRow.Item("FullFileName")), newRow.Item("FullFileName"), "Archivo Invalido")
                BitacoraInfo.Origen = IIf(Not IsDBNull(newRow.Item("Origen")), newRow.Item("Origen"), "Desconocido")
                BitacoraInfo.FechaDeEvento = Now.Date
                ' Web imports save the log before any rethrow, so a failure is recorded even
                ' though the exception then leaves the method and no row is returned.
                If Me.IsWebImporting Then
                    BitacoraInfo.Usuario = "Desconocido"
                    BitacoraInfo.Evento = "Importación Web"
                    ' The new log id is written to the row before any rethrow. On a failed web
                    ' import, the caller gets no row that carries that id.
                    newRow.Item("IdBitacora") = BitacoraBAL.Save(BitacoraInfo)
                    ' Rethrows only when the row is marked 2 and has a non-empty message. A row
                    ' whose version matched no block returns normally.
                    If Not IsDBNull(newRow.Item("IsValid")) AndAlso newRow.Item("IsValid") = 2 Then
                        If Not IsDBNull(newRow.Item("ResultMessage")) Then
                            If Not String.IsNullOrEmpty(newRow.Item("ResultMessage")) Then
                                Throw New Exception(newRow("ResultMessage"))
                            End If
                        End If
                    End If
                Else
                    ' Outside web imports a failure is not rethrown: the row returns with IsValid
                    ' = 2, and the login from the global session is logged as the user.
                    BitacoraInfo.Usuario = PROCNASA.GLOBAL.gUsuario.Login
                    BitacoraInfo.Evento = "Importación"
                    newRow.Item("IdBitacora") = BitacoraBAL.Save(BitacoraInfo)
                End If
            End Try
            Return newRow
        End Function
        ''' <summary>
        ''' Shared by every instance. Both retry paths reset it to 0, and each table change during a
        ''' retried read increments it.
        ''' </summary>
        Public Shared cont As Integer = 0
        ''' <summary>
        ''' Runs before each table is added to or removed from the collection during a retried
        ''' ReadXml. If a table with the incoming table's name already exists and has child
        ''' relations, only the first of them gets cont appended. For example, a relation named A_B
        ''' becomes A_B4 when cont reaches 4, so a relation created later under A_B does not
        ''' collide.
        ''' </summary>
        Public Shared Sub Tables_CollectionChanging(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The handler is attached through a CollectionChangeEventHandler, so sender is the
            ' DataTableCollection and e carries the table in Element.
            Dim tempTables As DataTableCollection = sender
            Dim myEventArgs As CollectionChangeEventArgs = e
            Dim myDataTable As DataTable = myEventArgs.Element
            cont = cont + 1
            If (tempTables.Contains(myDataTable.TableName)) Then
                Dim theTable As DataTable = tempTables(myDataTable.TableName)
                If (theTable.ChildRelations.Count > 0) Then
                    theTable.ChildRelations(0).RelationName = theTable.ChildRelations(0).RelationName + cont.ToString
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns True or throws. Each failure is rethrown as a plain Exception with the same
        ''' message, so the caller sees only the text. On success, ActualDataSet and FacturakInfo
        ''' are filled for GetXmlFileInfo.
        ''' </summary>
        Public Function IsValid(ByVal FullFileName As String) As Boolean
            '|== ERROR ==///
            Dim _ComprobanteInfo As CLS_ComprobanteInfo
            Try
                '//== Start ==//..
                _ComprobanteInfo = New CLS_ComprobanteInfo
                _ComprobanteInfo.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

                ' Empty or null text skips all parsing and fails with El archivo no contiene
                ' datos.
                If Not String.IsNullOrEmpty(_ComprobanteInfo.CFDXML) Then
                    Dim AddendaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
                    ' //== Addenda remove == //
                    AddendaBAL.RemoveAddendaNode(_ComprobanteInfo)

                    ' Strips the Complemento nodes before the read, so the DataSet built below
                    ' holds only what remains.
                    Me.RemoveComplementosNode(_ComprobanteInfo)

                    '//== Deserialize ==//..
                    Dim stream As New StringReader(_ComprobanteInfo.CFDXML)
                    Try
                        ' A new DataSet replaces the previous one, so tables from an earlier file
                        ' are not mixed in.
                        ActualDataSet = New DataSet
                        ActualDataSet.ReadXml(stream)
                    Catch ex As Exception
                        cont = 0
                        stream = New StringReader(_ComprobanteInfo.CFDXML)
                        ActualDataSet = New DataSet
                        ' Same retry as in GetXmlFileInfo, with the shared counter reset before
                        ' the handler renames relations.
                        AddHandler ActualDataSet.Tables.CollectionChanging, New CollectionChangeEventHandler(AddressOf Tables_CollectionChanging)
                        ActualDataSet.ReadXml(stream)
                    End Try

                    ' Tables are matched by name in any namespace: a payroll complement adds Emisor
                    ' and Receptor tables of its own, and Tables.Contains is False for a name held
                    ' in two namespaces.
                    Dim tableNames = ActualDataSet.Tables.Cast(Of DataTable)().Select(Function(t) t.TableName).ToList()
                    If Not (tableNames.Contains("Emisor") AndAlso tableNames.Contains("Receptor")) Then
                        Throw New Exception("Este documento no es valido.")
                    End If

                    '//== Get Company Info ==//..

                    Dim CompaniaBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
                    ' Loaded on every validation, even when the same instance checks many files.
                    FacturakInfo = CompaniaBAL.GetCompaniaInfo()

                Else
                    Throw New Exception("El archivo no contiene datos.")
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            '|== CIERRE DE ERRORP ==///
            Return True
        End Function

        ''' <summary>
        ''' Each overload reads the file into the typed Comprobante of its version and passes it to
        ''' the overload of the same name that takes that object. A load failure propagates to the
        ''' caller.
        ''' </summary>
        Public Function GetComprobanteOrigen(ByVal fullFileName As String) As String
            Return GetComprobanteOrigen(cfdv3_2.Comprobante.LoadFromFile(fullFileName))
        End Function
        Public Function GetComprobanteOrigen2_2(ByVal fullFileName As String) As String
            Return GetComprobanteOrigen2_2(cfdv2_2.Comprobante.LoadFromFile(fullFileName))
        End Function
        Public Function GetComprobanteOrigen3_3(ByVal fullFileName As String) As String
            Return GetComprobanteOrigen3_3(cfdv3_3.Comprobante.LoadFromFile(fullFileName))
        End Function

    End Class
End Namespace
