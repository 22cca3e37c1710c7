' Registers the payment-reception screen's buttons in the button store, and gives the business
' layer thin access to payment complements through _RecepcionPagosDAO. AddBotonesVisualesToSubset
' handles each button in turn. It searches by configuration id, program, section and prompt text,
' fills in the fields and saves. It then passes the saved id, together with an icon file made by
' GetResourceIcon_Path, to the icon upload. GetResourceIcon_Path turns a key into an embedded
' image written to a temporary folder beside the executable. The remaining methods forward to
' _RecepcionPagosDAO, except the CLS_Pago overload of UpdatePagoGen, which also matches and
' updates each related document after the payment row.
Imports System.IO
Imports SpreadsheetGear
Imports SpreadsheetGear.Collections
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Generic.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

    ''' <summary>
    ''' Prompt texts for the buttons. All but Proc_EnviarAZalrevik serve both as the FindBy lookup
    ''' key and as the Prompt saved on the button. A stored button is therefore matched again only
    ''' while its prompt equals the field's value at the time of the call.
    ''' </summary>
    Private Proc_VisualizarPago As String
    Private Proc_VerXML As String
    Private Proc_DescargarXML As String
    Private Proc_DescargarPDF As String
    Private Proc_SuprimirPago As String
    Private Proc_EnviarAZalrevik As String

    ''' <summary>
    ''' Registers the six payment-screen buttons (view, view XML, download XML, download PDF,
    ''' delete, send to archive) for the configuration IntegradorId. Nothing is written when
    ''' IntegradorId is 0 or negative. Every button follows the same steps: look it up, fill in its
    ''' fields, save, then upload its icon.
    ''' </summary>
    Public Function AddBotonesVisualesToSubset(ByVal IntegradorId As Integer) As Boolean
        ' BtnIconPath and ConfigId are shared by all six blocks. Each block assigns both before
        ' reading them, so no icon path or saved id carries over from one button to the next.
        Dim BtnIconPath As String = ""
        Dim ConfigId As Integer = 0

        If IntegradorId > 0 Then
            ' One CLS_Button instance serves all six lookups, uploads and saves. ConfigId carries
            ' the id returned by each Save into that button's own icon upload.
            Dim Button As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim ButtonList As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo)

            Dim ButtonInfoTmp As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            ButtonList = Button.FindBy(ButtonInfoTmp)

            ' A new search object is built with the four lookup keys: configuration id, program
            ' name, section name and prompt.
            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp.IdConfiguracion = IntegradorId

            With ButtonInfoTmp
                ' Program and section names are stored as enum member names through ToString.
                ' Renaming those enum members therefore changes the keys that later lookups search
                ' by, and existing records would no longer match.
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                .Prompt = Proc_VisualizarPago
            End With

            ButtonList = Button.FindBy(ButtonInfoTmp)
            ' When the lookup returns rows, the first one replaces the search object, so the
            ' fields below are written onto that stored record and any further matches are
            ' ignored. When it returns Nothing or an empty list, the search object itself, with
            ' its keys already set, is filled in and saved.
            If Not ButtonList Is Nothing AndAlso ButtonList.Count > 0 Then ButtonInfoTmp = ButtonList(0)

            If ButtonList Is Nothing OrElse ButtonList.Count >= 0 Then

                ' Set again because ButtonInfoTmp may now be the record taken from the list rather
                ' than the search object.
                ButtonInfoTmp.IdConfiguracion = IntegradorId

                With ButtonInfoTmp
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                    .Prompt = Proc_VisualizarPago
                    ' The program, section and prompt written here are the same values used in the
                    ' lookup above. A later run therefore finds this record under the same keys.
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.DataControl
                    .Description = "Mediante esta opción usted podrá visualizar el Pago."
                    .ExeFullPath = "eFacturas.exe"
                    ' Every one of the six buttons passes the same &USR &PASS ... &NUM_DOC
                    ' &FECHAALTA tokens to eFacturas.exe. Only the verb in the middle differs,
                    ' VERPAGO here.
                    .ExeParameters = "&USR &PASS VERPAGO &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eOptionType.Maestros
                    ' Across the six buttons, Order is 1 for view, 2 for view XML, 3 for download
                    ' XML, 4 for download PDF, 5 for delete and 7 for send. This method saves them
                    ' in the order 1, 2, 5, 3, 4, 7, so the stored Order, not the save sequence,
                    ' carries the display position.
                    .Order = 1
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                    .Enabled = True
                    ' GetResourceIcon_Path writes the icon to disk and returns its path, or an
                    ' empty string for a key it does not map. The path is set only when that file
                    ' really exists.
                    BtnIconPath = GetResourceIcon_Path("BtnTimbRet")
                    If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                        .IconPath = BtnIconPath
                    End If
                End With

                ' Save's return value is the id the icon upload is attached to. The same
                ' empty-or-missing check guards the upload, so a button without an icon is still
                ' saved, just with no image uploaded.
                ConfigId = Button.Save(ButtonInfoTmp)
                If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                    Button.UploadIconImageFile(ConfigId, BtnIconPath, gUsuario.Iniciales)
                End If
            Else

            End If

            ' A fresh search object per button keeps fields of the previous button's record out of
            ' this lookup.
            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp.IdConfiguracion = IntegradorId

            With ButtonInfoTmp
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                .Prompt = Proc_VerXML
            End With

            ButtonList = Button.FindBy(ButtonInfoTmp)
            If Not ButtonList Is Nothing AndAlso ButtonList.Count > 0 Then ButtonInfoTmp = ButtonList(0)

            If ButtonList Is Nothing OrElse ButtonList.Count >= 0 Then

                ButtonInfoTmp.IdConfiguracion = IntegradorId

                With ButtonInfoTmp
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                    .Prompt = Proc_VerXML
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.DataControl
                    .Description = "Mediante esta opción usted podrá visualizar el XML de Pago."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS VERXMLPAGOS &NUM_DOC &FECHAALTA"
                    ' OptionTypeId is Disenador for the view-XML, download-XML and download-PDF
                    ' buttons, and Maestros for view, delete and send.
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eOptionType.Disenador
                    .Order = 2
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                    .Enabled = True
                    BtnIconPath = GetResourceIcon_Path("BtnVerXML")
                    If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                        .IconPath = BtnIconPath
                    End If
                End With

                ConfigId = Button.Save(ButtonInfoTmp)
                If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                    Button.UploadIconImageFile(ConfigId, BtnIconPath, gUsuario.Iniciales)
                End If
            Else

            End If

            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp.IdConfiguracion = IntegradorId

            With ButtonInfoTmp
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                .Prompt = Proc_SuprimirPago
            End With

            ' Same lookup, fill, save and upload sequence as above, for the delete button with
            ' Order 5.
            ButtonList = Button.FindBy(ButtonInfoTmp)
            If Not ButtonList Is Nothing AndAlso ButtonList.Count > 0 Then ButtonInfoTmp = ButtonList(0)

            If ButtonList Is Nothing OrElse ButtonList.Count >= 0 Then

                ButtonInfoTmp.IdConfiguracion = IntegradorId

                With ButtonInfoTmp
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                    .Prompt = Proc_SuprimirPago
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.DataControl
                    .Description = "Mediante esta opción usted podrá suprimir un PAGO que no esté timbrado."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS SUPRIMIRPAGO &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eOptionType.Maestros
                    .Order = 5
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                    .Enabled = True

                    BtnIconPath = GetResourceIcon_Path("BtnSuprimirPago")

                    If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                        .IconPath = BtnIconPath
                    End If
                End With

                ConfigId = Button.Save(ButtonInfoTmp)
                If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                    Button.UploadIconImageFile(ConfigId, BtnIconPath, gUsuario.Iniciales)
                End If
            Else
            End If

            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp.IdConfiguracion = IntegradorId

            With ButtonInfoTmp
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                .Prompt = Proc_DescargarXML
            End With

            ' Download-XML button, saved after the delete button even though its Order is 3.
            ButtonList = Button.FindBy(ButtonInfoTmp)
            If Not ButtonList Is Nothing AndAlso ButtonList.Count > 0 Then ButtonInfoTmp = ButtonList(0)

            If ButtonList Is Nothing OrElse ButtonList.Count >= 0 Then

                ButtonInfoTmp.IdConfiguracion = IntegradorId

                With ButtonInfoTmp
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                    .Prompt = Proc_DescargarXML
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.DataControl
                    .Description = "Mediante esta opción usted podrá Descargar el XML del Pago."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS EXPORTARXMLPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eOptionType.Disenador
                    .Order = 3
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                    .Enabled = True
                    BtnIconPath = GetResourceIcon_Path("BtnExpXML")
                    If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                        .IconPath = BtnIconPath
                    End If
                End With

                ConfigId = Button.Save(ButtonInfoTmp)
                If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                    Button.UploadIconImageFile(ConfigId, BtnIconPath, gUsuario.Iniciales)
                End If
            Else
            End If

            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp.IdConfiguracion = IntegradorId

            With ButtonInfoTmp
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                .Prompt = Proc_DescargarPDF
            End With

            ' Download-PDF button with Order 4, using the BtnExpPDF icon key.
            ButtonList = Button.FindBy(ButtonInfoTmp)
            If Not ButtonList Is Nothing AndAlso ButtonList.Count > 0 Then ButtonInfoTmp = ButtonList(0)

            If ButtonList Is Nothing OrElse ButtonList.Count >= 0 Then

                ButtonInfoTmp.IdConfiguracion = IntegradorId

                With ButtonInfoTmp
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                    .Prompt = Proc_DescargarPDF
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.DataControl
                    .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS EXPORTARPDFPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eOptionType.Disenador
                    .Order = 4
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                    .Enabled = True
                    BtnIconPath = GetResourceIcon_Path("BtnExpPDF")
                    If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                        .IconPath = BtnIconPath
                    End If
                End With

                ConfigId = Button.Save(ButtonInfoTmp)
                If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                    Button.UploadIconImageFile(ConfigId, BtnIconPath, gUsuario.Iniciales)
                End If
            Else

            End If

            ButtonInfoTmp = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfoTmp.IdConfiguracion = IntegradorId

            With ButtonInfoTmp
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                .Prompt = Proc_EnviarAZalrevik
            End With

            ' Send button. Its lookup key is Proc_EnviarAZalrevik, while the prompt it saves is
            ' the literal text below.
            ButtonList = Button.FindBy(ButtonInfoTmp)
            If Not ButtonList Is Nothing AndAlso ButtonList.Count > 0 Then ButtonInfoTmp = ButtonList(0)

            If ButtonList Is Nothing OrElse ButtonList.Count >= 0 Then

                ButtonInfoTmp.IdConfiguracion = IntegradorId

                With ButtonInfoTmp
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.RecepcionPagos.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.RecepcionePagosC.ToString
                    ' The saved Prompt is this literal text, while the lookup above searches by
                    ' Proc_EnviarAZalrevik. The stored record is found again only when both hold
                    ' the same text.
                    .Prompt = "Enviar a Zalrevik"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.DataControl
                    .Description = "Mediante esta opción usted podrá importar pagos a Zalrevik."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS IMPORT2ZALREVIK &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eOptionType.Maestros
                    .Order = 7
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                    .Enabled = True
                    BtnIconPath = GetResourceIcon_Path("BtnImport2Zalrevik")
                    If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                        .IconPath = BtnIconPath
                    End If
                End With

                ConfigId = Button.Save(ButtonInfoTmp)
                If Not String.IsNullOrEmpty(BtnIconPath) AndAlso File.Exists(BtnIconPath) Then
                    Button.UploadIconImageFile(ConfigId, BtnIconPath, gUsuario.Iniciales)
                End If
            Else
            End If
        End If

        ' The result depends only on the argument. For example, IntegradorId 0 gives False with
        ' nothing written, and 15 gives True whatever Save or the upload returned. Exceptions from
        ' those calls propagate instead, leaving the buttons saved before the failure in place.
        Return IntegradorId > 0
    End Function

    ''' <summary>
    ''' Maps a key to an embedded image, writes it as "&lt;key&gt;.PNG" in a CXCTmp folder under the
    ''' executable's folder, and returns the full path. Unmapped keys return an empty string.
    ''' </summary>
    Private Function GetResourceIcon_Path(ByVal btnIcon As String) As String
        Try
            Dim BtnTempLocalImage As Image
            Dim Candidate As String = Path.Combine(Application.StartupPath, "CXCTmp")
            ' The file name is the key, as in BtnVerXML.PNG, so each call overwrites the file of
            ' the call before instead of adding another.
            Dim LocalImage As String = String.Format("{0}.PNG", btnIcon)
            Dim LocalImageFq As String = Path.Combine(Candidate, LocalImage)

            ' The folder is created on first use. Saving the image into a missing folder would
            ' otherwise fail.
            If Not Directory.Exists(Candidate) Then Directory.CreateDirectory(Candidate)

            BtnTempLocalImage = Nothing
            ' Twelve keys are mapped, of which AddBotonesVisualesToSubset requests six. The rest
            ' follow the same path if a caller passes them.
            Select Case btnIcon
                Case "BtnTimbRet"
                    BtnTempLocalImage = My.Resources.Documents_Check
                Case "BtnVerXML"
                    BtnTempLocalImage = My.Resources.XML_Data_2
                Case "BtnCancelRet"
                    BtnTempLocalImage = My.Resources.Documents_Delete
                Case "BtnExpXML"
                    BtnTempLocalImage = My.Resources.ExportXML
                Case "BtnExpPDF"
                    BtnTempLocalImage = My.Resources.PDF
                Case "BtnVerRPT"
                    BtnTempLocalImage = My.Resources.Documents_Search
                Case "BtnEnvio"
                    BtnTempLocalImage = My.Resources.email_templates
                Case "BtnTimbrado"
                    BtnTempLocalImage = My.Resources.Barcode_Progress
                Case "BtnSuprimirPago"
                    BtnTempLocalImage = My.Resources.Symbol_Delete
                Case "RPT"
                    BtnTempLocalImage = My.Resources.RPT
                Case "BtnImport2Zalrevik"
                    BtnTempLocalImage = My.Resources.Order
                Case "BtnCancelarVSAT"
                    BtnTempLocalImage = My.Resources.ActualizarDoc
                Case Else
            End Select
            ' Unmapped keys fall to Case Else and leave the image as Nothing. The empty string
            ' returned here is what callers test with String.IsNullOrEmpty to skip the icon.
            If BtnTempLocalImage Is Nothing Then
                Return ""
            Else
                BtnTempLocalImage.Save(LocalImageFq)
                ' The image is disposed once written, so only the file on disk remains for the
                ' caller.
                BtnTempLocalImage.Dispose()
                Return LocalImageFq
            End If

        Catch ex As Exception
            ' Any failure, for example creating the folder or writing the file, goes up to the
            ' caller. In AddBotonesVisualesToSubset that stops the remaining buttons from being
            ' processed.
            Throw ex
        End Try
    End Function

#Region " Complementos de Pago "

    ''' <summary>
    ''' This method and those below pass their arguments unchanged to _RecepcionPagosDAO and return
    ''' its result. The one exception is the CLS_Pago overload of UpdatePagoGen, which adds its own
    ''' steps.
    ''' </summary>
    Public Function PagoActual(ByVal Id As Integer) As DataRow
        Return _RecepcionPagosDAO.PagoActual(Id)
    End Function

    Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByRFC(RFC, Generated)
    End Function

    Public Function GetDocuByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
        Return _RecepcionPagosDAO.GetDocByUUID(UUID)
    End Function
    ''' <summary>
    ''' No As clause is given, so the declared return type is Object and callers must convert the
    ''' value themselves. The same holds for GetCFDXMLByPagos and GetNum_DocBookIdByOperationID.
    ''' </summary>
    Public Function GetXMLByOperacionID(ByVal OpID As String)
        Return _RecepcionPagosDAO.GetXMLByOperationID(OpID)
    End Function
    Public Function GetCFDXMLByPagos(ByVal Num_Doc As String, ByVal UUID As String)
        Return _RecepcionPagosDAO.GetCFDXMLFactByPago(Num_Doc, UUID)
    End Function
    Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
        Return _RecepcionPagosDAO.GetDocumentsByUUID(UUID)
    End Function

    Public Function GetComprobantesByUUID(ByVal UUID As String) As DataTable
        Return _RecepcionPagosDAO.GetComprobantesByUUID(UUID)
    End Function

    Public Function GetComprobantesByUUIDs(ByVal UUIDs As String, ByVal CFDDirection As CLS_ComprobanteInfo.eCFDDirection) As DataTable
        Return _RecepcionPagosDAO.GetComprobantesByUUIDs(UUIDs, CFDDirection)
    End Function

    ''' <summary>
    ''' Overload by id only: updates the payment row and does not touch its related documents.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, OperacionId As Integer) As Integer
        Return _RecepcionPagosDAO.UpdatePagoGen(PagoId, ComprobanteId, ComprobanteBookId, OperacionId)
    End Function

    ''' <summary>
    ''' Updates the payment row, then matches each related document in Pago.Documentos to its stored
    ''' row and updates it with Update3. Returns the payment id, or 0 as soon as one document update
    ''' returns 0.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal Pago As CLS_Pago, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, OperacionId As Integer) As Integer
        Dim PagoId As Integer = 0

        PagoId = _RecepcionPagosDAO.UpdatePagoGen(Pago, ComprobanteId, ComprobanteBookId, OperacionId)

        ' A result of 0 or less from the payment update is returned unchanged, and no related
        ' document is touched.
        If PagoId > 0 Then
            For Each DoctoRelact In Pago.Documentos
                ' Stored rows are fetched by the related document's IdDocumento. One document can
                ' appear in several payments, so the rows are narrowed below.
                Dim Docs As List(Of CLS_DoctoRelacionado) = _RecepcionPagosDAO.GetDocByUUID(DoctoRelact.IdDocumento)
                For Each Doc In Docs
                    ' The first row linked to this payment (OperacionId equals Pago.Id) with the
                    ' same paid amount wins. For example, with Pago.Id 40 and ImpPagado 100, the
                    ' row {Id 7, OperacionId 40, ImpPagado 100} gives DoctoRelact.Id 7. When no
                    ' row matches, DoctoRelact keeps the Id and OperacionId it already had.
                    If Doc.OperacionId = Pago.Id AndAlso Doc.ImpPagado = DoctoRelact.ImpPagado Then
                        DoctoRelact.Id = Doc.Id
                        DoctoRelact.OperacionId = Doc.OperacionId
                        Exit For
                    End If
                Next

                ' AndAlso short-circuits, so Update3 runs only for documents with an id that
                ' belong to this payment; others are skipped silently. A 0 from Update3 ends the
                ' method, and documents earlier in the list stay updated.
                If DoctoRelact.Id > 0 AndAlso DoctoRelact.OperacionId = Pago.Id AndAlso Update3(DoctoRelact) = 0 Then
                    Return 0
                End If
            Next

            ' Reached only when every matched document updated with a non-zero result.
            Return PagoId

        Else
            Return PagoId
        End If

    End Function

    Public Function UpdateCuentaPago(ByVal PagoId As Integer, ByVal CuentaPago As String) As Integer
        Return _RecepcionPagosDAO.UpdatePagoCuenta(PagoId, CuentaPago)
    End Function

    Public Function GetComplementoByNumOperacion2(ByVal NumOperacion As String) As List(Of CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByNumOperacion2(NumOperacion)
    End Function

    ''' <summary>
    ''' Returns the single header record by book and operation. The numbered variants below return
    ''' lists of the entity types that share their number with Insert2 to Insert6 and Update2 to
    ''' Update5: 2 payments, 3 related documents, 4 taxes, 5 withholdings, 6 transfers.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_RecepcionPagosInfo
        Return _RecepcionPagosDAO.GetComplementoByOperationId(OperationBookId, OperationId)
    End Function

    Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByOperationId2(OperationId)
    End Function

    Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)
        Return _RecepcionPagosDAO.GetComplementoByOperationId3(OperationId)
    End Function

    Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)
        Return _RecepcionPagosDAO.GetComplementoByOperationId4(OperationId)
    End Function

    Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)
        Return _RecepcionPagosDAO.GetComplementoByOperationId5(OperationId)
    End Function

    Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)
        Return _RecepcionPagosDAO.GetComplementoByOperationId6(OperationId)
    End Function

    ''' <summary>
    ''' Single-payment lookup; GetComplementoByNumDocMulti returns every payment for the same
    ''' document number.
    ''' </summary>
    Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago
        Return _RecepcionPagosDAO.GetComplementoByNumDoc(NumDoc)
    End Function

    Public Function GetComplementoByNumDocMulti(ByVal Num_Doc As Integer) As List(Of CLS_Pago)
        Return _RecepcionPagosDAO.GetComplementoByNumDocmMulti(Num_Doc)
    End Function

    Public Function GetNum_DocBookIdByOperationID(ByVal OpId As String)
        Return _RecepcionPagosDAO.GetNum_DocBookIdByOperationID(OpId)
    End Function

    Public Function GetNumDocByNoControl(ByVal NoControl As String, ByVal BookId As Integer) As Integer
        Return _RecepcionPagosDAO.GetNumDocByNoControl(NoControl, BookId)
    End Function

    ''' <summary>
    ''' Insert and Update without a suffix handle the CLS_RecepcionPagosInfo header. The numbered
    ''' pairs below handle the child entities in the same numbering as the
    ''' GetComplementoByOperationId lookups.
    ''' </summary>
    Public Function Insert(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
        Return _RecepcionPagosDAO.Insert(RecepcionPagos)
    End Function

    Public Function Update(ByVal RecepcionPagos As CLS_RecepcionPagosInfo) As Integer
        Return _RecepcionPagosDAO.Update(RecepcionPagos)
    End Function

    Public Function Insert2(ByVal Pago As CLS_Pago) As Integer
        Return _RecepcionPagosDAO.Insert2(Pago)
    End Function

    Public Function Update2(ByVal Pago As CLS_Pago) As Integer
        Return _RecepcionPagosDAO.Update2(Pago)
    End Function

    Public Function Insert3(ByVal Doc As CLS_DoctoRelacionado) As Integer
        Return _RecepcionPagosDAO.Insert3(Doc)
    End Function

    ''' <summary>
    ''' UpdatePagoGen treats a 0 from this call as failure and stops updating further related
    ''' documents.
    ''' </summary>
    Public Function Update3(ByVal Doc As CLS_DoctoRelacionado) As Integer
        Return _RecepcionPagosDAO.Update3(Doc)
    End Function

    Public Function Insert4(ByVal Impuestos As CLS_Impuestos) As Integer
        Return _RecepcionPagosDAO.Insert4(Impuestos)
    End Function

    Public Function Update4(ByVal Impuestos As CLS_Impuestos) As Integer
        Return _RecepcionPagosDAO.Update4(Impuestos)
    End Function

    Public Function Insert5(ByVal Retencion As CLS_Retencion) As Integer
        Return _RecepcionPagosDAO.Insert5(Retencion)
    End Function

    Public Function Update5(ByVal Retencion As CLS_Retencion) As Integer
        Return _RecepcionPagosDAO.Update5(Retencion)
    End Function

    Public Function Insert6(ByVal Traslado As CLS_Traslado) As Integer
        Return _RecepcionPagosDAO.Insert6(Traslado)
    End Function

#End Region

End Class
End Namespace
