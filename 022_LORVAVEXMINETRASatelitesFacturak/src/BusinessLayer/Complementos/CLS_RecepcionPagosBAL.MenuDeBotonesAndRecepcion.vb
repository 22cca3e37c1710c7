' Registers six toolbar buttons for the payment-complement section of the current module under one
' configuration id, and exposes data-access calls for received payments and their related
' documents. For each button, AddBotonesVisualesToSubset searches by configuration, module,
' section and prompt, reuses the first match if there is one, fills in its command line and order,
' and saves it. GetResourceIcon_Path writes an embedded bitmap to a folder under the application
' start path so that its file can be attached to the saved button. Most members below the button
' region forward straight to _RecepcionPagosDAO. The CLS_Pago overload of UpdatePagoGen also finds
' each related document of the payment and updates it.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.[INTERFACE]

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

#Region "CFD Menú de Botones"
#Region "Prompts"
#End Region

    ''' <summary>
    ''' Returns True only when IntegradorId is positive and all six blocks run without an exception.
    ''' Otherwise it does nothing and returns the Boolean default, False. Each block repeats the
    ''' same steps: search, reuse a match, set fields, extract the icon, save, then upload the icon.
    ''' </summary>
    Public Function AddBotonesVisualesToSubset(IntegradorId As Integer) As Boolean
        Dim bRet As Boolean
        Dim ResourceIconPath As String = ""
        ' Holds the id that the latest Save returned, so the upload that follows attaches the icon
        ' to that same record.
        Dim SavedButtonId As Integer = 0

        ' A zero or negative configuration id skips all registration, so no button is ever saved
        ' without an owning configuration.
        If IntegradorId > 0 Then
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            '           BOTONES DE: "Botones de Comprobantes Locales"
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim _FacturaBookBtn As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim SchBtn As New CLS_ButtonInfo
            SchBtn = New CLS_ButtonInfo
            Dim Buttons = _FacturaBookBtn.FindBy(SchBtn)
            '////////////////////////////////////////////////////////////////////////////////////
            '   BOTON VISUALIZAR
            '////////////////////////////////////////////////////////////////////////////////////
            SchBtn = New CLS_ButtonInfo
            ' Only these four properties are set before the search, so they act as the lookup key
            ' for a button.
            With SchBtn
                .IdConfiguracion = IntegradorId
                ' The same module name is written again before Save, so the stored record matches
                ' this key on the next run.
                .ProgramName = ModuloEnCurso.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                .Prompt = Proc_VisualizarPago
            End With
            Buttons = _FacturaBookBtn.FindBy(SchBtn)

            ' When a match exists, the stored record replaces the fresh search object. Any of its
            ' fields that the block below does not set keep their stored values through the Save.
            If Not Buttons Is Nothing Then
                If Buttons.Count > 0 Then
                    SchBtn = Buttons.Item(0)
                End If
            End If
            If (Buttons Is Nothing OrElse Not (Buttons.Count < 0)) Then
                With SchBtn
                    ' The key fields are written again so that a reused record and a fresh object
                    ' end up with the same key before Save.
                    .IdConfiguracion = IntegradorId
                    .ProgramName = ModuloEnCurso.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                    .Prompt = Proc_VisualizarPago
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    .ExeFullPath = "eFacturas.exe"
                    ' All six buttons use the same &-prefixed tokens. Only the third word changes
                    ' from button to button (VERPAGO, VERXMLPAGOS, SUPRIMIRPAGO, EXPORTARXMLPAGOS,
                    ' EXPORTARPDFPAGOS, IMPORT2ZALREVIK).
                    .ExeParameters = "&USR &PASS VERPAGO &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.Button
                    ' Order, not the sequence of these blocks, sets the position: view 1, view XML
                    ' 2, download XML 3, download PDF 4, delete 5, send to Zalrevik 7.
                    .Order = 1
                    .ProcessType = CLS_ButtonInfo.eType.Optional
                    .Enabled = True
                End With
                ' The key must be one of the names in the Select Case of GetResourceIcon_Path. An
                ' unknown key yields an empty path, and the button is then saved without an icon.
                ResourceIconPath = GetResourceIcon_Path("BtnTimbRet")
                ' IconPath is changed only when the extracted file really exists. A reused record
                ' otherwise keeps whatever icon path it already had.
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    SchBtn.IconPath = ResourceIconPath
                End If
                ' The icon is uploaded under the id this Save returns.
                SavedButtonId = _FacturaBookBtn.Save(SchBtn)
                ' The same check guards the upload. The upload is recorded under the current
                ' user's initials from gUsuario.
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    _FacturaBookBtn.UploadIconImageFile(SavedButtonId, ResourceIconPath, gUsuario.Iniciales)
                End If
            End If
            '////////////////////////////////////////////////////////////////////////////////////
            '   BOTON VerXML
            '////////////////////////////////////////////////////////////////////////////////////
            SchBtn = New CLS_ButtonInfo
            With SchBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = ModuloEnCurso.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                .Prompt = Proc_VerXML
            End With
            ' Same lookup key as the view button, differing only in the prompt Proc_VerXML.
            Buttons = _FacturaBookBtn.FindBy(SchBtn)

            If Not Buttons Is Nothing Then
                If Buttons.Count > 0 Then
                    SchBtn = Buttons.Item(0)
                End If
            End If
            If (Buttons Is Nothing OrElse Not (Buttons.Count < 0)) Then
                With SchBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = ModuloEnCurso.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                    .Prompt = Proc_VerXML
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.Button
                    .Order = 2
                    .ProcessType = CLS_ButtonInfo.eType.Optional
                    .Enabled = True
                End With
                ' BtnVerXML maps to the XML_Data_2 resource.
                ResourceIconPath = GetResourceIcon_Path("BtnVerXML")
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    SchBtn.IconPath = ResourceIconPath
                End If
                SavedButtonId = _FacturaBookBtn.Save(SchBtn)
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    _FacturaBookBtn.UploadIconImageFile(SavedButtonId, ResourceIconPath, gUsuario.Iniciales)
                End If
            End If

            '////////////////////////////////////////////////////////////////////////////////////
            '   BOTON SUPRIMIR DOCUMENTO
            '////////////////////////////////////////////////////////////////////////////////////
            SchBtn = New CLS_ButtonInfo
            With SchBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = ModuloEnCurso.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                .Prompt = Proc_SuprimirPago
            End With
            ' The delete button is searched by Proc_SuprimirPago. It is reused or created in the
            ' same way as the buttons before it.
            Buttons = _FacturaBookBtn.FindBy(SchBtn)

            If Not Buttons Is Nothing Then
                If Buttons.Count > 0 Then
                    SchBtn = Buttons.Item(0)
                End If
            End If
            If (Buttons Is Nothing OrElse Not (Buttons.Count < 0)) Then
                With SchBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = ModuloEnCurso.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                    .Prompt = Proc_SuprimirPago
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción usted podrá suprimir un PAGO que no esté timbrado."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS SUPRIMIRPAGO &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.Button
                    .Order = 5
                    .ProcessType = CLS_ButtonInfo.eType.Optional
                    .Enabled = True
                End With
                ' BtnSuprimirPago maps to the Symbol_Delete resource.
                ResourceIconPath = GetResourceIcon_Path("BtnSuprimirPago")
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    SchBtn.IconPath = ResourceIconPath
                End If
                SavedButtonId = _FacturaBookBtn.Save(SchBtn)
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    _FacturaBookBtn.UploadIconImageFile(SavedButtonId, ResourceIconPath, gUsuario.Iniciales)
                End If
            End If

            '////////////////////////////////////////////////////////////////////////////////////
            '   BOTON DESCARGAR XML
            '////////////////////////////////////////////////////////////////////////////////////
            SchBtn = New CLS_ButtonInfo
            With SchBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = ModuloEnCurso.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                .Prompt = Proc_DescargarXML
            End With
            ' The XML download button is keyed by Proc_DescargarXML.
            Buttons = _FacturaBookBtn.FindBy(SchBtn)

            If Not Buttons Is Nothing Then
                If Buttons.Count > 0 Then
                    SchBtn = Buttons.Item(0)
                End If
            End If
            If (Buttons Is Nothing OrElse Not (Buttons.Count < 0)) Then
                With SchBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = ModuloEnCurso.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                    .Prompt = Proc_DescargarXML
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS EXPORTARXMLPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.Button
                    .Order = 3
                    .ProcessType = CLS_ButtonInfo.eType.Optional
                    .Enabled = True
                End With
                ' BtnExpXML maps to the ExportXML resource.
                ResourceIconPath = GetResourceIcon_Path("BtnExpXML")
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    SchBtn.IconPath = ResourceIconPath
                End If
                SavedButtonId = _FacturaBookBtn.Save(SchBtn)
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    _FacturaBookBtn.UploadIconImageFile(SavedButtonId, ResourceIconPath, gUsuario.Iniciales)
                End If
            End If
            '////////////////////////////////////////////////////////////////////////////////////
            '   BOTON DESCARGAR PDF
            '////////////////////////////////////////////////////////////////////////////////////
            SchBtn = New CLS_ButtonInfo
            With SchBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = ModuloEnCurso.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                .Prompt = Proc_DescargarPDF
            End With
            ' The PDF download button is keyed by Proc_DescargarPDF.
            Buttons = _FacturaBookBtn.FindBy(SchBtn)

            If Not Buttons Is Nothing Then
                If Buttons.Count > 0 Then
                    SchBtn = Buttons.Item(0)
                End If
            End If
            If (Buttons Is Nothing OrElse Not (Buttons.Count < 0)) Then
                With SchBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = ModuloEnCurso.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                    .Prompt = Proc_DescargarPDF
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS EXPORTARPDFPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.Button
                    .Order = 4
                    .ProcessType = CLS_ButtonInfo.eType.Optional
                    .Enabled = True
                End With
                ' BtnExpPDF maps to the PDF resource.
                ResourceIconPath = GetResourceIcon_Path("BtnExpPDF")
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    SchBtn.IconPath = ResourceIconPath
                End If
                SavedButtonId = _FacturaBookBtn.Save(SchBtn)
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    _FacturaBookBtn.UploadIconImageFile(SavedButtonId, ResourceIconPath, gUsuario.Iniciales)
                End If
            End If

            '////////////////////////////////////////////////////////////////////////////////////
            '   BOTON ENVIAR A ZALREVIK
            '////////////////////////////////////////////////////////////////////////////////////
            SchBtn = New CLS_ButtonInfo
            With SchBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = ModuloEnCurso.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                .Prompt = Proc_EnviarAZalrevik
            End With
            ' This search uses the Proc_EnviarAZalrevik constant as the prompt.
            Buttons = _FacturaBookBtn.FindBy(SchBtn)

            If Not Buttons Is Nothing Then
                If Buttons.Count > 0 Then
                    SchBtn = Buttons.Item(0)
                End If
            End If
            If (Buttons Is Nothing OrElse Not (Buttons.Count < 0)) Then
                With SchBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = ModuloEnCurso.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Rel_Ventas_Complementos.ToString
                    ' The prompt is saved as a literal here, while the search uses
                    ' Proc_EnviarAZalrevik. A later run finds this record again only when the two
                    ' strings are equal.
                    .Prompt = "Enviar a Zalrevik"
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción usted podrá importar pagos a Zalrevik."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS IMPORT2ZALREVIK &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_OptionTypeInfo.eMinetraElement.Button
                    .Order = 7
                    .ProcessType = CLS_ButtonInfo.eType.Optional
                    .Enabled = True
                End With
                ' BtnImport2Zalrevik maps to the Order resource.
                ResourceIconPath = GetResourceIcon_Path("BtnImport2Zalrevik")
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    SchBtn.IconPath = ResourceIconPath
                End If
                SavedButtonId = _FacturaBookBtn.Save(SchBtn)
                If Not String.IsNullOrEmpty(ResourceIconPath) AndAlso File.Exists(ResourceIconPath) Then
                    _FacturaBookBtn.UploadIconImageFile(SavedButtonId, ResourceIconPath, gUsuario.Iniciales)
                End If
            End If
            ' Set after all six blocks regardless of the ids that Save returned. Only an
            ' exception, which propagates out of the method, prevents a True result.
            bRet = True
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Writes the embedded bitmap for a known icon key to CXCTmp\&lt;key&gt;.PNG and returns that
    ''' full path. For any other key it returns an empty string.
    ''' </summary>
    Private Function GetResourceIcon_Path(ByVal btnIcon As String) As String
        Try
            ' The temp folder sits beside the executable. It is created on demand below, before
            ' the key is checked, so even an unknown key leaves the folder in place.
            Dim tmpFolder = Path.Combine(Application.StartupPath, "CXCTmp")
            ' The name is the key, e.g. BtnExpPDF.PNG, so each run overwrites the file of the
            ' run before instead of adding another.
            Dim filename = String.Format("{0}.PNG", btnIcon)
            Dim FullPath = Path.Combine(tmpFolder, filename)
            Dim ImageIconRes As Bitmap = Nothing
            If Not Directory.Exists(tmpFolder) Then Directory.CreateDirectory(tmpFolder)
            ' Each case picks one embedded resource. The Case Else returns before anything is
            ' written, so an unmatched key never touches the disk.
            Select Case btnIcon
                Case "BtnTimbRet" : ImageIconRes = My.Resources.Documents_Check
                Case "BtnVerXML" : ImageIconRes = My.Resources.XML_Data_2
                Case "BtnCancelRet" : ImageIconRes = My.Resources.Documents_Delete
                Case "BtnExpXML" : ImageIconRes = My.Resources.ExportXML
                Case "BtnExpPDF" : ImageIconRes = My.Resources.PDF
                Case "BtnVerRPT" : ImageIconRes = My.Resources.Documents_Search
                Case "BtnEnvio" : ImageIconRes = My.Resources.email_templates
                Case "BtnTimbrado" : ImageIconRes = My.Resources.Barcode_Progress
                Case "BtnSuprimirPago" : ImageIconRes = My.Resources.Symbol_Delete
                Case "RPT" : ImageIconRes = My.Resources.RPT
                Case "BtnImport2Zalrevik" : ImageIconRes = My.Resources.Order
                Case "BtnCancelarVSAT" : ImageIconRes = My.Resources.ActualizarDoc
                Case Else : Return ""
            End Select
            ' Writes the bitmap to the keyed file name, replacing any file left there by an
            ' earlier call with the same key.
            ImageIconRes.Save(FullPath)
            ImageIconRes.Dispose()
            Return FullPath

        Catch ex As Exception
            ' Errors such as a failed directory creation or file write reach the caller. In
            ' AddBotonesVisualesToSubset that stops registration part-way, and buttons saved in
            ' earlier blocks stay saved.
            Throw ex
        End Try
    End Function
#End Region

#Region "Global Complementos"
    ''' <summary>
    ''' Returns the DAO's row for the given payment id, without any change.
    ''' </summary>
    Public Function PagoActual(ByVal Id As Integer) As DataRow
        Return Me._RecepcionPagosDAO.PagoActual(Id)
    End Function

    ''' <summary>
    ''' Passes the RFC and the Generated filter straight to the DAO and returns its list of
    ''' payments.
    ''' </summary>
    Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)
        Return Me._RecepcionPagosDAO.GetComplementoByRFC(RFC, Generated)
    End Function

#End Region
#Region "Recepción"
    ''' <summary>
    ''' Calls the DAO's GetDocByUUID. GetDocumentsByUUID below calls a different DAO method,
    ''' although both take a UUID and return related documents.
    ''' </summary>
    Public Function GetDocuByUUID(UUID As String) As List(Of CLS_DoctoRelacionado)
        Return Me._RecepcionPagosDAO.GetDocByUUID(UUID)
    End Function

    ''' <summary>
    ''' Declared without a return type, so the result is typed Object and callers must cast it.
    ''' </summary>
    Public Function GetXMLByOperacionID(OpID As String)
        Return Me._RecepcionPagosDAO.GetXMLByOperationID(OpID)
    End Function

    ''' <summary>
    ''' Also returns Object. It forwards both the document number and the UUID to
    ''' GetCFDXMLFactByPago.
    ''' </summary>
    Public Function GetCFDXMLByPagos(Num_Doc As String, UUID As String)
        Return Me._RecepcionPagosDAO.GetCFDXMLFactByPago(Num_Doc, UUID)
    End Function

    Public Function GetDocumentsByUUID(UUID As String) As List(Of CLS_DoctoRelacionado)
        Return Me._RecepcionPagosDAO.GetDocumentsByUUID(UUID)
    End Function

    Public Function GetComprobantesByUUID(UUID As String) As DataTable
        Return Me._RecepcionPagosDAO.GetComprobantesByUUID(UUID)
    End Function

    ''' <summary>
    ''' UUIDs is a single string, and CFDDirection is forwarded unchanged. Any splitting or
    ''' filtering of the UUIDs is done by the DAO.
    ''' </summary>
    Public Function GetComprobantesByUUIDs(UUIDs As String, CFDDirection As CLS_ComprobanteInfo.eCFDDirection) As DataTable
        Return Me._RecepcionPagosDAO.GetComprobantesByUUIDs(UUIDs, CFDDirection)
    End Function

    ''' <summary>
    ''' Overload keyed only by PagoId. It updates the payment header and touches no related
    ''' documents.
    ''' </summary>
    Public Function UpdatePagoGen(PagoId As Integer, ComprobanteId As Integer, ComprobanteBookId As Integer, OperacionId As Integer) As Integer
        Return Me._RecepcionPagosDAO.UpdatePagoGen(PagoId, ComprobanteId, ComprobanteBookId, OperacionId)
    End Function

    ''' <summary>
    ''' Updates the payment header first. Its related documents are processed only when that update
    ''' reports more than zero, and the header count is the normal return value.
    ''' </summary>
    Public Function UpdatePagoGen(Pago As CLS_Pago, ComprobanteId As Integer, ComprobanteBookId As Integer, OperacionId As Integer) As Integer
        Dim Update = Me._RecepcionPagosDAO.UpdatePagoGen(Pago, ComprobanteId, ComprobanteBookId, OperacionId)
        If Update > 0 Then
            For Each doc In Pago.Documentos
                Dim docupdate As Integer = 0
                ' doc.IdDocumento is the lookup value. The DAO may return several stored
                ' related-document rows for the same document UUID.
                Dim oDocRelacionadoByUUID = Me._RecepcionPagosDAO.GetDocByUUID(doc.IdDocumento)
                For Each oDocRelacionado In oDocRelacionadoByUUID
                    ' A stored row matches only when it belongs to this payment and has the same
                    ' paid amount. For example, with Pago.Id 15 and ImpPagado 100, the rows (Id 3,
                    ' operation 12, 100) and (Id 8, operation 15, 100) give Id 8. The loop stops
                    ' at the first match.
                    If oDocRelacionado.OperacionId = Pago.Id AndAlso oDocRelacionado.ImpPagado = doc.ImpPagado Then
                        doc.Id = oDocRelacionado.Id
                        doc.OperacionId = oDocRelacionado.OperacionId
                        Exit For
                    End If
                Next
                ' A document with no matching row keeps its own Id and OperacionId. It is still
                ' updated if those values already point to this payment; otherwise it is skipped
                ' silently.
                If doc.Id > 0 AndAlso doc.OperacionId = Pago.Id Then
                    docupdate = Me.Update3(doc)
                    ' Stops at the first document whose update reports 0 and returns 0. The header
                    ' and any documents updated before it are not reverted here.
                    If docupdate = 0 Then Return 0
                End If
            Next
        End If
        ' Returns the header update count only once every matched document has updated.
        Return Update
    End Function

    ''' <summary>
    ''' Forwards to the DAO's UpdatePagoCuenta, which has a different name from this method.
    ''' </summary>
    Public Function UpdateCuentaPago(PagoId As Integer, CuentaPago As String) As Integer
        Return Me._RecepcionPagosDAO.UpdatePagoCuenta(PagoId, CuentaPago)
    End Function

    '-------------------Importar XML---------------------------'
    Public Function GetComplementoByNumOperacion2(NumOperacion As String) As List(Of CLS_Pago)
        ' Named for the XML import path. It returns every payment the DAO finds for the operation
        ' number string.
        Return Me._RecepcionPagosDAO.GetComplementoByNumOperacion2(NumOperacion)
    End Function
    '-------------------Importar XML---------------------------'

    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_RecepcionPagosInfo
        ' Takes both the book id and the operation id, and returns a single CLS_RecepcionPagosInfo
        ' rather than a list.
        Return Me._RecepcionPagosDAO.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' The numbered variants 2 to 6 each return one level of the complement for an operation id:
    ''' payments, related documents, taxes, withholdings, then transfers.
    ''' </summary>
    Public Function GetComplementoByOperationId2(OperationId As Integer) As List(Of CLS_Pago)
        Return Me._RecepcionPagosDAO.GetComplementoByOperationId2(OperationId)
    End Function

    Public Function GetComplementoByOperationId3(OperationId As Integer) As List(Of CLS_DoctoRelacionado)
        Return Me._RecepcionPagosDAO.GetComplementoByOperationId3(OperationId)
    End Function

    Public Function GetComplementoByOperationId4(OperationId As Integer) As List(Of CLS_Impuestos)
        Return Me._RecepcionPagosDAO.GetComplementoByOperationId4(OperationId)
    End Function

    Public Function GetComplementoByOperationId5(OperationId As Integer) As List(Of CLS_Retencion)
        Return Me._RecepcionPagosDAO.GetComplementoByOperationId5(OperationId)
    End Function

    Public Function GetComplementoByOperationId6(OperationId As Integer) As List(Of CLS_Traslado)
        Return Me._RecepcionPagosDAO.GetComplementoByOperationId6(OperationId)
    End Function

    ''' <summary>
    ''' Returns a single payment for the document number. The Multi variant below returns all
    ''' payments for it.
    ''' </summary>
    Public Function GetComplementoByNumDoc(NumDoc As Integer) As CLS_Pago
        Return Me._RecepcionPagosDAO.GetComplementoByNumDoc(NumDoc)
    End Function

    Public Function GetComplementoByNumDocMulti(Num_Doc As Integer) As List(Of CLS_Pago)
        ' Calls the DAO method under its own spelling, GetComplementoByNumDocmMulti.
        Return Me._RecepcionPagosDAO.GetComplementoByNumDocmMulti(Num_Doc)
    End Function
    ''' <summary>
    ''' Also declared without a return type, so its result is typed Object.
    ''' </summary>
    Public Function GetNum_DocBookIdByOperationID(OpId As String)
        Return Me._RecepcionPagosDAO.GetNum_DocBookIdByOperationID(OpId)
    End Function
    ''' <summary>
    ''' Resolves a control number within one book to a document number.
    ''' </summary>
    Public Function GetNumDocByNoControl(NoControl As String, BookId As Integer) As Integer
        Return Me._RecepcionPagosDAO.GetNumDocByNoControl(NoControl, BookId)
    End Function

    ''' <summary>
    ''' Insert and Update without a suffix act on the reception header. The suffixes 2 to 5 follow
    ''' the same levels as the GetComplementoByOperationId variants.
    ''' </summary>
    Public Function Insert(RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
        Return Me._RecepcionPagosDAO.Insert(RecepcionPagos)
    End Function

    Public Function Update(RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
        Return Me._RecepcionPagosDAO.Update(RecepcionPagos)
    End Function

    Public Function Insert2(Pago As CLS_Pago) As Integer
        Return Me._RecepcionPagosDAO.Insert2(Pago)
    End Function

    Public Function Update2(Pago As CLS_Pago) As Integer
        Return Me._RecepcionPagosDAO.Update2(Pago)
    End Function

    Public Function Insert3(Doc As CLS_DoctoRelacionado) As Integer
        Return Me._RecepcionPagosDAO.Insert3(Doc)
    End Function

    ''' <summary>
    ''' Also used by the CLS_Pago overload of UpdatePagoGen, which treats a result of 0 as a
    ''' failure.
    ''' </summary>
    Public Function Update3(Doc As CLS_DoctoRelacionado) As Integer
        Return Me._RecepcionPagosDAO.Update3(Doc)
    End Function

    Public Function Insert4(Impuestos As CLS_Impuestos) As Integer
        Return Me._RecepcionPagosDAO.Insert4(Impuestos)
    End Function

    Public Function Update4(Impuestos As CLS_Impuestos) As Integer
        Return Me._RecepcionPagosDAO.Update4(Impuestos)
    End Function

    ''' <summary>
    ''' Adds one withholding record through the DAO's Insert5 and returns that method's integer
    ''' result unchanged.
    ''' </summary>
    Public Function Insert5(Retencion As CLS_Retencion) As Integer
        Return Me._RecepcionPagosDAO.Insert5(Retencion)
    End Function
#End Region
End Class
End Namespace
