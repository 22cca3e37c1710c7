' Turns a space-separated argument string into a login plus one screen to open, and reports the
' outcome as a pipe-delimited response packed into DataSet XML. ExecuteOption splits the arguments
' and passes them to Login. Login loads the global configuration once, checks the database
' connection, validates user and password from the first two tokens, and stores the third token in
' OptionKey and any later tokens in ParameterList. ExecuteOption then dispatches on OptionKey to
' one of the Perform methods and builds its reply through GetResponseFromString. Login must run
' first, because the dispatch reads the OptionKey that Login sets.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer

Imports LORVAVEX.MINETRA.WinForms

''' <summary>
''' An instance keeps OptionKey, ParameterList and the last response between Login and
''' ExecuteOption, so those two methods share state through the object rather than through
''' parameters.
''' </summary>
Public Class CLS_Execute

    ''' <summary>
    ''' Holds the third login token; ExecuteOption's Select Case compares it to fixed keys, and a
    ''' value with no matching case becomes an error response.
    ''' </summary>
    Public Property OptionKey As String

    ''' <summary>
    ''' Tokens from the fourth onward. It stays Nothing when three or fewer tokens are given. It is
    ''' reassigned only when there are more than three tokens, so a list from an earlier call
    ''' survives a later call that has fewer tokens.
    ''' </summary>
    Public Property ParameterList As List(Of String)

    ''' <summary>
    ''' Most recent response, overwritten by every dispatch branch and by the error path, and
    ''' returned by ExecuteOption.
    ''' </summary>
    Private ResponseSZ As New EVRERA.BusinessLayer.CLS_ServerZeroClient.Response
    ''' <summary>
    ''' Goes into the first field of error responses; success responses put 0 there instead.
    ''' </summary>
    Private IDbitacora As String = "1"

    ''' <summary>
    ''' Returns an empty string on success and a message otherwise. It never throws, because the
    ''' catch turns every exception into its message. Expected tokens are user, password, option
    ''' key, then optional extras.
    ''' </summary>
    Public Function Login(ByVal Parameters As String(), ByVal Path As String) As String
        Try
            ' The configuration is built and read only when none is loaded or its system
            ' connection string is empty, so later calls in the same process reuse it and ignore
            ' Path.
            If EVRERA.[GLOBAL].CONFIG Is Nothing OrElse String.IsNullOrEmpty(EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                EVRERA.[GLOBAL].CONFIG = New EVRERA.BusinessLayer.CLS_Config99("Lorvavex", Path)
                EVRERA.[GLOBAL].CONFIG.Read()

                ' These copies must follow Read, because the source properties are filled by it.
                EVRERA.[GLOBAL].CONFIG.CONN_STRING_SIST = EVRERA.[GLOBAL].CONFIG.EstuderConnectionString
                EVRERA.[GLOBAL].CONFIG.CONN_STRING_PASS = EVRERA.[GLOBAL].CONFIG.PassConnectionString
                EVRERA.[GLOBAL].CONFIG.CONN_STRING_BOOK = EVRERA.[GLOBAL].CONFIG.SystemConnectionString

                EVRERA.[GLOBAL].CONFIG.CLAVE_SISTEMA = "Emulador LORVAVEX"
            End If

            ' The program's folders, as the screens set them: the report data and the grid layouts go to eFactTMP.
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
            gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"

            ' The connection is checked before any user lookup, so an unreachable database yields
            ' a message with the project name instead of an exception from the user query.
            If Not EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                Return String.Format("No fue posible conectarse con los datos de conexion: {0}", EVRERA.[GLOBAL].CONFIG.ProjectName)
            End If

            'PROCESAMOS EL LOGIN 
            If Parameters.Length > 1 Then
                ' Existence is checked with login and password together, but the global user is
                ' then loaded by login alone.
                If EVRERA.Classes.CLS_USUARIO.ExistUsuario_(Parameters(0), Parameters(1)) Then
                    EVRERA.[GLOBAL].gUsuario = EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Parameters(0))
                Else
                    Return "El usuario especificado no existe, favor de verificar los datos."
                End If
            Else
                Return "No se establecieron los datos de usuario"

            End If

            ' Example: "user1 pw CA" sets OptionKey to CA and leaves ParameterList untouched.
            ' "user1 pw CCB 5 X" also fills ParameterList with "5" and "X". Only "user1 pw"
            ' returns the missing-option message.
            If Parameters.Length > 2 Then

                OptionKey = Parameters(2)

                If Parameters.Length > 3 Then
                    ParameterList = New List(Of String)
                    For IndexParam As Integer = 3 To Parameters.Length - 1
                        ParameterList.Add(Parameters(IndexParam))
                    Next
                End If
            Else
                Return "No se ha especificado la opción a ejecutar"
            End If

            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Every path returns a Response: success branches return the one built after the screen
    ''' closes, and failures return one built in the catch.
    ''' </summary>
    Public Function ExecuteOption(ByVal Id As String, ByVal args As String, path As String) As Object

        Try
            ' These stay empty strings, so the CA, CCA and CCC screens always receive empty view
            ' values from this entry point.
            Dim ViewOperation = ""
            Dim ViewSeries = ""

            ' Splitting on a single space keeps empty tokens. For example, "u  p CA" gives "u",
            ' "", "p", "CA", so the password becomes "" and the option key becomes "p".
            Dim _args = args.Split(" ")

            'PROCESAMOS EL LOGIN
            Dim _return = Login(_args, path)

            ' A login message is rethrown so the catch below converts it into an error response,
            ' just like any other failure.
            If Not String.IsNullOrEmpty(_return) Then
                Throw New Exception(_return)
            End If

            ' All branches pass Nothing as the parent, so the Perform methods take their
            ' ShowDialog path. The success response is therefore built only after the user closes
            ' the screen. It is built even when a validation inside the method stopped the screen
            ' from opening.
            Select Case OptionKey
                Case "AA"       'Compania
                    PerformMenuCompania(Nothing)
                    ' The format yields "0|true|OK|||||||": nine pipes, so ten fields, which is
                    ' exactly the minimum GetResponseFromString accepts.
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AB"       'Tipo de Operacion
                    PerformMenuTipoOperacion(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AC"       'Sucursales
                    PerformMenuSucursales(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AD"       'Certificados
                    PerformMenuCertificado(Nothing, Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AE"       'Series
                    PerformMenuSeries(Nothing, Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AE3"       'Folios
                    PerformMenuFolios(Nothing, Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AF"       'Correo Template
                    PerformMenuCorreoTemplate(Nothing, Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AG"       'Formato Impresion
                    PerformMenuFormatoImpresion(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AH"       'Addendas Config
                    PerformMenuAddendasCfg(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AAJ"       'Regals de impresion
                    PerformReglasDeImpresion(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AAK"       'General Config
                    PerformMenuGeneralConfig(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "AAL"      'Restricciones
                    ' Restricciones builds its form directly here instead of calling a Perform
                    ' method.
                    Dim _frm As New xFEC790010
                    _frm.ShowDialog()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CCB"      'Comprobantes Emitidos 
                    PerformMenuComprobantesEmitidos(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "BB"       'Productos
                    PerformMenuProductos()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CA"       'Nueva Operacion
                    PerformMenuNuevaOperacion(ViewOperation, ViewSeries)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CCA"      'Pendientes Por Enviar
                    PerformMenuPendientesPorEnviar(Nothing, ViewOperation, ViewSeries)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CCC"      'Comprobantes cancelados
                    PerformMenuComprobantesCancelados(Nothing, ViewOperation, ViewSeries)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CCAB"
                    ' The Using block disposes the form once the modal dialog returns.
                    Using _frm As New xFEC800010
                        _frm.ShowDialog()
                    End Using
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CCACD"    'Facturacion Fija
                    PerfomFacturacionFija1()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CCD"      'Archivos SAT
                    PerformMenuArchicoSat(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "DC"
                    ExecuteFacturakChkK()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "CHECARFOLIOS"  'CHECAR FOLIOS
                    PerformChecarFolioss()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "DIJ"  'Fijar Mail TemplateRulers
                    perfromMailTemplateRulerss()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "XFER130010"
                    PerformMenuRestricciones(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "XFEC8400"     'PreFacturas Fijas
                    PerformPreFacturasFijas(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "XFEC760010"
                    PerformMenuSalidaInventario(Nothing)
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                Case "76"           'Reporte Comparación
                    ' Key "76" builds xFEC760010 itself. Key "XFEC760010" goes through
                    ' PerformMenuSalidaInventario instead.
                    Dim _frm As New xFEC760010
                    _frm.ShowDialog()
                    ResponseSZ = GetResponseFromString(String.Format("{0}|true|OK|||||||", 0))
                ' The unknown key is echoed inside brackets in the message, which the catch then
                ' places in the response's Description.
                Case Else
                    Throw New Exception(String.Format("La opción especificada [{0}] no existe", OptionKey))
            End Select
            Return ResponseSZ

        Catch ex As Exception
            ' False is formatted as "False", which does not equal "true", so OK ends up False. A
            ' message containing "|" splits into extra fields. For example, "a|b" leaves
            ' Description as "a", and the tail beyond ten fields is dropped.
            ResponseSZ = GetResponseFromString(String.Format("{0}|{1}|{2}|||||||", IDbitacora, False, ex.Message))
            Return ResponseSZ
        End Try


    End Function

    ''' <summary>
    ''' Parses "id|ok|description|…" into a Response. OK is True only for the literal "true", and
    ''' Description is the third field. Data is the XML of DataSet "Result", whose single table
    ''' "Response" holds one row of ten string columns.
    ''' </summary>
    Private Function GetResponseFromString(_result As String) As EVRERA.BusinessLayer.CLS_ServerZeroClient.Response
        Dim _cls_resp As New EVRERA.BusinessLayer.CLS_ServerZeroClient.Response
        Try
            Dim _res_() = _result.Split("|")

            ' With fewer than ten fields, a blank Response comes back with OK, Description and
            ' Data never assigned.
            If _res_.Length < 10 Then
                Return _cls_resp
            End If

            _cls_resp.OK = _res_(1) = "true"
            _cls_resp.Description = _res_(2)

            Dim tblResp = New DataTable("Response")
            ' Columns are named Campo1 to Campo10 but filled by position from index 0, so Campo1
            ' holds the id field and Campo3 the description.
            For iField As Integer = 1 To 10
                tblResp.Columns.Add(String.Format("Campo{0}", iField.ToString), GetType(String))
            Next

            Dim rowResp As DataRow
            rowResp = tblResp.NewRow

            ' Only the first ten fields are copied; any fields beyond the tenth are ignored.
            For index As Integer = 0 To 9
                rowResp(index) = _res_(index)
            Next

            tblResp.Rows.Add(rowResp)

            Dim _ds As New DataSet("Result")
            _ds.Tables.Add(tblResp)

            _cls_resp.Data = _ds.GetXml

            Return _cls_resp
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#Region "eBook Handle"

    ''' <summary>
    ''' Reloads the general configuration into the shared MOD_General.gGeneralConfig on every call,
    ''' before the series check. The form opens only when at least one series exists, as an MDI
    ''' child with a parent, or modally without one.
    ''' </summary>
    Public Sub PerformMenuComprobantesEmitidos(ByVal Parent As Form, Optional ByVal ViewSeries As String = "")
        Dim conf As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBAL
        MOD_General.gGeneralConfig = conf.LoadGeneralConfiguracion()
        If ValidaSeries() Then
            Dim _frm = New xFEC540011()
            If Parent IsNot Nothing Then
                _frm.MdiParent = Parent
                _frm.ViewSeries = ViewSeries
                _frm.Show()
            Else
                _frm.ViewSeries = ViewSeries
                _frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuProductos()
        Try
            ' The book is found by its name; an id of zero or less means it does not exist and
            ' only an error box is shown.
            Dim repo_info = New CLS_Book
            Dim reporte_id = repo_info.GetId("eProduct")

            If reporte_id > 0 Then
                Using frm = New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                    With frm
                        .BookId = reporte_id
                        .WindowState = FormWindowState.Normal
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No existe el book de Productos", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Exceptions stop here in a message box, so ExecuteOption still reports success for
            ' this option.
            MessageBox.Show(String.Format("PerformMenuProductosClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the DialogResult of the final book or relation form. If the first form is not
    ''' accepted, OperationBook is not positive, okguardar is False or an exception occurs, the
    ''' function ends without Return and yields DialogResult.None.
    ''' </summary>
    Public Shared Function PerformMenuNuevaOperacion(Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "") As System.Windows.Forms.DialogResult
        Try
            Dim okguardar = True
            ' Stays 0 unless a prefactura screen sets it, and is passed on as DocumentNumber to
            ' whichever final form opens.
            Dim docnum As Double
            ' Set to 1 only for the Pago type, which routes to xFEC501011 instead of the book
            ' form.
            Dim _Request = 0
            Using _Form = New FC210010
                With _Form
                    .ViewOperation = ViewOperation
                    .ViewSeries = ViewSeries
                    .ShowDialog()
                    If _Form.DialogResult = DialogResult.OK Then
                        If .OperationBook > 0 Then

                            ' Loads the configuration only when none is loaded, unlike the menu
                            ' methods that reload it on every call.
                            If IsNothing(MOD_General.gGeneralConfig) Then
                                Dim _GeneralConfigBal = New BusinessLayer.CLS_GeneralConfigBAL
                                MOD_General.gGeneralConfig = _GeneralConfigBal.LoadGeneralConfiguracion()
                            End If

                            'REALIZAR PROCESO DE COMPROBANTE DE TRASLADO
                            If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                                Dim serie_ As CLS_SerieInfo
                                Dim SerieBAL As New CLS_SerieBAL
                                ' The series comes from the combo of the form that just closed,
                                ' which is still readable inside its Using block.
                                serie_ = SerieBAL.GetSerie(_Form.cboSerie.SelectedValue)
                                'VALIDAMOS SI LA NUEVA OPERACION ES UN TRASLADO
                                Dim TipoComprobanteBal As New CLS_TipoComprobanteBAL
                                Dim TipoComprobante_info = TipoComprobanteBal.GetTipoComprobante(serie_.OperationType)
                                If TipoComprobante_info.TipoOperacion = TipoOperacion.Factura Then
                                    Using _Prefactura = New xFEC590010
                                        _Prefactura.OperationId = 0
                                        _Prefactura.SerieInfo = serie_
                                        _Prefactura.ShowDialog()
                                        docnum = _Prefactura.IdPrefactura
                                        ' For Factura, a prefactura id of 0 or less cancels the
                                        ' rest, so no book form opens.
                                        okguardar = docnum > 0
                                    End Using
                                ElseIf TipoComprobante_info.TipoOperacion = TipoOperacion.Traslado Then
                                    ' Answering No leaves okguardar True and docnum 0, so the book
                                    ' opens with no linked document. Answering Yes requires a
                                    ' positive prefactura id.
                                    If MessageBox.Show("Desea Relacionar el Traslado a una Factura ya generada?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                        Using _Prefactura = New xFEC590110
                                            _Prefactura.OperationId = 0
                                            _Prefactura.SerieInfo = serie_
                                            _Prefactura.ShowDialog()
                                            docnum = _Prefactura.IdPrefactura
                                        End Using
                                        okguardar = docnum > 0
                                    End If
                                ElseIf TipoComprobante_info.TipoOperacion = TipoOperacion.Pago Then
                                    _Request = 1

                                End If
                            End If

                            If okguardar Then

                                If _Request <> 1 Then

                                    Using Frm = New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                                        With Frm
                                            .BookId = _Form.OperationBook
                                            .OnlyOneDocument = True
                                            .DocumentNumber = docnum
                                            ' Returning from inside the Using block disposes the
                                            ' form after ShowDialog returns.
                                            Return .ShowDialog()
                                        End With
                                    End Using
                                Else

                                    Using formRelacion = New xFEC501011
                                        With formRelacion
                                            .BookId = _Form.OperationBook
                                            .OnlyOneDocument = True

                                            .DocumentNumber = docnum
                                            Return .ShowDialog()
                                        End With
                                    End Using
                                End If

                            End If


                        End If
                    End If
                End With
            End Using

        Catch ex As Exception
            ' Errors go only to the console, so the caller just sees DialogResult.None.
            Console.WriteLine(String.Format("ModGlobal.PerformNewOperation: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The certificate is checked against the current time before the series, so each failing check
    ''' shows its own warning and stops. Pedido is assigned only when it is nonzero.
    ''' </summary>
    Public Sub PerformMenuPendientesEmitir(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "", Optional ByVal Pedido As Integer = 0)
        If ValidaCertificado(Now) Then
            If ValidaSeries() Then
                Dim _frm = New xFEC500110
                If Pedido <> 0 Then
                    _frm.Pedido = Pedido
                End If
                If Parent IsNot Nothing Then
                    _frm.MdiParent = Parent
                    _frm.ViewOperation = ViewOperation
                    _frm.ViewSeries = ViewSeries
                    _frm.Show()
                Else
                    _frm.ViewOperation = ViewOperation
                    _frm.ViewSeries = ViewSeries
                    _frm.ShowDialog()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The view values are set in both branches, before Show or ShowDialog.
    ''' </summary>
    Public Sub PerformMenuPendientesPorEnviar(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "")
        If ValidaSeries() Then
            Dim _frm = New xFEC510010
            If Parent IsNot Nothing Then
                _frm.MdiParent = Parent
                _frm.ViewOperation = ViewOperation
                _frm.ViewSeries = ViewSeries
                _frm.Show()
            Else
                _frm.ViewOperation = ViewOperation
                _frm.ViewSeries = ViewSeries
                _frm.ShowDialog()
            End If
        End If
    End Sub

    Public Sub PerformMenuComprobantesCancelados(ByVal Parent As Form, Optional ByVal ViewOperation As String = "", Optional ByVal ViewSeries As String = "")
        If ValidaSeries() Then
            Dim _frm = New xFEC550010
            If Parent IsNot Nothing Then
                _frm.MdiParent = Parent
                _frm.ViewOperation = ViewOperation
                _frm.ViewSeries = ViewSeries
                _frm.Show()
            Else
                _frm.ViewOperation = ViewOperation
                _frm.ViewSeries = ViewSeries
                _frm.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks for series itself with an untitled message box instead of calling ValidaSeries, then
    ''' opens xFEC840011 non-modally with a parent or modally without one.
    ''' </summary>
    Public Sub PerformPreFacturasFijas(ByVal Parent As Form)
        Dim serieBal = New CLS_SerieBAL
        Dim Series = serieBal.GetSeries()
        If Series IsNot Nothing AndAlso Series.Count > 0 Then
            Dim _frm = New Forms.xFEC840011
            If Parent IsNot Nothing Then
                _frm.MdiParent = Parent
                _frm.Show()
            Else
                _frm.ShowDialog()
            End If
        Else
            MessageBox.Show("No podrá utilizar esta opción hasta que haya configurado series de folios en la configuracion básica.")
        End If
    End Sub

    Public Sub PerformMenuSalidaInventario(ByVal Parent As Form)

    End Sub
    Public Sub PerfomFacturacionFija1()
        Using _frm As New xFEC810010
            _frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Opens xFEC560010 after the series check; VerificaVersion3 runs first and may show its own
    ''' message.
    ''' </summary>
    Public Sub PerformMenuArchicoSat(ByVal Parent As Form)
        If ValidaSeries() Then
            If Not VerificaVersion3() Then

            End If
            Dim _frm = New xFEC560010
            If Parent IsNot Nothing Then
                _frm.MdiParent = Parent
                _frm.Show()
            Else
                _frm.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the company book positioned on the stored company record when one exists. The URLDOC
    ''' argument is read only when startup arguments are given, and ExecuteOption passes Nothing.
    ''' </summary>
    Public Sub PerformMenuCompania(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Dim repo_id As Integer
        Dim link_id As Integer
        Try

            Dim _BalInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim _Info = _BalInfo.GetCompaniaInfo()

            Dim repo_info = New CLS_Book
            repo_id = repo_info.GetId("eFact_CompanyInfo")

            ' link_id stays 0 when there is no company record or its id is not positive, so
            ' DocumentNumber is left unset.
            If _Info IsNot Nothing AndAlso _Info.Id > 0 Then
                link_id = _Info.Id
            End If

            If repo_id > 0 Then

                Using Frm = New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                    With Frm
                        .BookId = repo_id
                        If link_id > 0 Then
                            .DocumentNumber = link_id
                        End If
                        If e IsNot Nothing Then
                            Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                            If Not String.IsNullOrEmpty(urldoc) Then
                                .UrlDocumentation = urldoc
                            End If
                        End If
                        .WindowState = FormWindowState.Normal
                        ' OnlyOneDocument is set so the book form shows a single document.
                        .OnlyOneDocument = True
                        .ShowDialog()
                    End With
                End Using
            Else
                MessageBox.Show("No se encuentra el book de datos de la empresa.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Concat("ModGlobal.PerformCompanyInfo: ", ex.Message))
        End Try
    End Sub

    Public Sub PerformMenuTipoOperacion(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim repo_info = New CLS_Book
            ' The id from the lookup is passed to the form without the positive check used for
            ' products and company.
            Dim reporte_id = repo_info.GetId("eFact_OperType")
            Using Frm = New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With Frm
                    .BookId = reporte_id
                    If e IsNot Nothing Then
                        Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                        If Not String.IsNullOrEmpty(urldoc) Then
                            .UrlDocumentation = urldoc
                        End If
                    End If
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                    ' Runs only after the dialog closes, and is skipped if anything above it
                    ' threw.
                    BusinessLayer.CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Concat("rbbtnNueva_ItemClick: ", ex.Message))
        End Try
    End Sub

    Public Sub PerformMenuSucursales(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim repo_info = New CLS_Book
            Dim reporte_id = repo_info.GetId("eFact_Sucursales")
            Using Frm = New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With Frm
                    .BookId = reporte_id
                    If e IsNot Nothing Then
                        Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                        If Not String.IsNullOrEmpty(urldoc) Then
                            .UrlDocumentation = urldoc
                        End If
                    End If
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Concat("rbbtnNueva_ItemClick: ", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try, so an exception here reaches ExecuteOption's catch and becomes an error
    ''' response.
    ''' </summary>
    Public Sub PerformMenuCertificado(ByVal Parent As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Dim _form = New xFEC230011

        If e IsNot Nothing Then
            Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
            If Not String.IsNullOrEmpty(urldoc) Then
                _form.UrlDocumentation = urldoc
            End If
        End If

        If Parent IsNot Nothing Then
            _form.MdiParent = Parent
            _form.Show()
        Else
            _form.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the configuration on every call. For CFDI33 or CFDI40 it opens xFEC240012, and for
    ''' any other version xFEC240011.
    ''' </summary>
    Public Sub PerformMenuSeries(ByVal Parent As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Dim _GeneralConfigBal = New BusinessLayer.CLS_GeneralConfigBAL
        MOD_General.gGeneralConfig = _GeneralConfigBal.LoadGeneralConfiguracion()

        ' Declared without a type, so it is Object: MdiParent, UrlDocumentation, Show and
        ' ShowDialog are resolved by late binding at run time.
        Dim _Form
        If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
            _Form = New xFEC240012
        Else
            _Form = New xFEC240011
        End If

        If e IsNot Nothing Then
            Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
            If Not String.IsNullOrEmpty(urldoc) Then
                _Form.UrlDocumentation = urldoc
            End If
        End If

        If Parent IsNot Nothing Then
            _Form.MdiParent = Parent
            _Form.Show()
        Else
            _Form.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Exceptions from creating or showing the template form end in a message box, so the caller
    ''' still reports success.
    ''' </summary>
    Public Sub PerformMenuCorreoTemplate(ByVal Parent As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Try
            Dim frmtem = New xFEC220012

            If e IsNot Nothing Then
                Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
                If Not String.IsNullOrEmpty(urldoc) Then
                    frmtem.UrlDocumentation = urldoc
                End If
            End If

            If Parent IsNot Nothing Then
                frmtem.MdiParent = Parent
                frmtem.Show()
            Else
                frmtem.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show("PerformMenuCorreoTemplateClick: " & ex.Message)
        End Try
    End Sub

    Public Sub PerformMenuFormatoImpresion(ByVal Parent As Form)
        Try
            Dim _Form = New xFEC530011

            If Parent IsNot Nothing Then
                _Form.MdiParent = Parent
                _Form.Show()
            Else
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show("rbbtnNueva_ItemClick: " & ex.Message)
        End Try
    End Sub

    Public Sub PerformMenuAddendasCfg(ByVal Parent As Form)
        Try
            Dim _Form = New xFEC700010

            If Parent IsNot Nothing Then
                _Form.MdiParent = Parent
                _Form.Show()
            Else
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuGeneralConfigClick: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformReglasDeImpresion(ByVal Parent As Form)
        Dim _Form = New xFEC710010
        If Parent IsNot Nothing Then
            _Form.MdiParent = Parent
            _Form.Show()
        Else
            _Form.ShowDialog()
        End If
    End Sub

    Public Sub PerformMenuGeneralConfig(ByVal Parent As Form)
        Try
            Dim _Form = New xFEC670011

            If Parent IsNot Nothing Then
                _Form.MdiParent = Parent
                _Form.Show()
            Else
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuGeneralConfigClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Same version test as PerformMenuSeries, but CFDI33 or CFDI40 gets xFEC260010; other versions
    ''' get xFEC240011, the same form the series menu uses.
    ''' </summary>
    Public Sub PerformMenuFolios(ByVal Parent As Form, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Dim _GeneralConfigBal = New BusinessLayer.CLS_GeneralConfigBAL
        MOD_General.gGeneralConfig = _GeneralConfigBal.LoadGeneralConfiguracion()

        Dim _Form
        If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
            _Form = New xFEC260010
        Else
            _Form = New xFEC240011
        End If

        If e IsNot Nothing Then
            Dim urldoc = EVRERA.BusinessLayer.CLS_ExecutableArguments.ArgumentRequest(e.CommandLine, "URLDOC")
            If Not String.IsNullOrEmpty(urldoc) Then
                _Form.UrlDocumentation = urldoc
            End If
        End If

        If Parent IsNot Nothing Then
            _Form.MdiParent = Parent
            _Form.Show()
        Else
            _Form.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Runs only after a Yes to the confirmation. The progress form is bound to the structure
    ''' builder's ProgressTable and shown non-modally while ExecuteAssemblyBookStructure runs on the
    ''' same thread.
    ''' </summary>
    Public Sub ExecuteFacturakChkK()
        Dim _ProgressFrm As xFrmProgress = Nothing
        Try
            If MessageBox.Show("Con este proceso verificará la estructura de las tablas que usa facturak. El proceso puede tardar un par de minutos. ¿Confirma que desea ejecutar el proceso de verificación de tablas de Facturak?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim eFacturas = New AssemblyStructures.CLS_eFacturacion
                _ProgressFrm = New xFrmProgress(eFacturas.ProgressTable)
                _ProgressFrm.Show()
                eFacturas.ExecuteAssemblyBookStructure()
                _ProgressFrm.Hide()
                MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ExecuteFacturakChk: {0}", ex.Message))
        Finally
            If _ProgressFrm IsNot Nothing Then
                _ProgressFrm.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads a consumption percentage per series key and opens the folios form once if any value
    ''' reaches 80. For example, 50 and 85 open it, and 50 and 79 do not.
    ''' </summary>
    Public Sub PerformChecarFolioss()
        Dim Seriebal = New CLS_SerieBAL
        Dim TableTail = Seriebal.GetPorcentajeFoliosConsumidos
        If TableTail IsNot Nothing AndAlso TableTail.Keys.Count > 0 Then
            Dim ShowFormFolios As Boolean = False
            For Indice = 0 To TableTail.Keys.Count - 1
                ' CInt rounds to even, so 79.5 becomes 80 and triggers the form, while 79.4
                ' becomes 79 and does not.
                Dim iPorcen As Integer = CInt(TableTail.Item(TableTail.Keys(Indice)))
                If iPorcen >= 80 Then
                    ShowFormFolios = True
                    Exit For
                End If
            Next
            If ShowFormFolios Then
                ' Loads the configuration only when none is loaded yet.
                If IsNothing(MOD_General.gGeneralConfig) Then
                    Dim _GeneralConfigBal = New BusinessLayer.CLS_GeneralConfigBAL
                    MOD_General.gGeneralConfig = _GeneralConfigBal.LoadGeneralConfiguracion()
                End If

                ' Uses the same version split as PerformMenuFolios, but each form is disposed by
                ' Using after its dialog closes.
                If MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Or MOD_General.gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                    Using _Form = New xFEC260010
                        _Form.ShowDialog()
                    End Using
                Else
                    Using _Form = New xFEC240011
                        _Form.ShowDialog()
                    End Using
                End If
            End If
        End If
    End Sub

    Public Sub perfromMailTemplateRulerss()
        Using ff As New xFEC840010
            ff.ShowDialog()

        End Using
    End Sub

    ''' <summary>
    ''' Opens xFER130010 with the same parent rule as the other menu methods; this is the path for
    ''' option key XFER130010.
    ''' </summary>
    Public Sub PerformMenuRestricciones(ByVal Parent As Form)
        Try
            Dim _Form = New xFER130010

            If Parent IsNot Nothing Then
                _Form.MdiParent = Parent
                _Form.Show()
            Else
                _Form.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMenuRestriccionesClick: {0}", ex.Message))
        End Try
    End Sub

#End Region


#Region "Private Methods"


    ''' <summary>
    ''' Returns True when at least one series exists, and otherwise warns and returns False. After
    ''' an exception it shows the message and falls through, returning False, the Boolean default.
    ''' </summary>
    Private Function ValidaSeries() As Boolean
        Try
            Dim Seriebal = New CLS_SerieBAL
            Dim Series = Seriebal.GetSeries()
            If Series IsNot Nothing AndAlso Series.Count > 0 Then

                Return True
            Else
                MessageBox.Show("No cuenta con SERIE/FOLIOS configurados. Configure nueva serie y folios.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Looks up the certificate active on InvoiceDate and compares its ValidTo date with today. A
    ''' certificate that is missing or already past ValidTo shows a message and returns False; a
    ''' still-valid one returns True, possibly after a warning.
    ''' </summary>
    Private Function ValidaCertificado(ByVal InvoiceDate As DateTime) As Boolean
        Try
            Dim certbal = New CLS_CertificadoBAL
            Dim cert_info = certbal.GetCertificadoActivo(InvoiceDate)

            If cert_info IsNot Nothing Then
                ' A certificate whose ValidTo is today still counts as valid; its month difference
                ' is 0, so the warning shows.
                If cert_info.ValidTo.Date >= Now.Date Then
                    ' DateDiff by month counts calendar-month boundaries, not elapsed time. From
                    ' Jan 31 to Mar 1 gives 2 and warns. From Jan 1 to Mar 31 also gives 2 and
                    ' warns, though nearly three months remain.
                    If DateDiff(DateInterval.Month, Now.Date, cert_info.ValidTo) <= 2 Then
                        MessageBox.Show("Le quedan menos de 2 meses de vigencia a su certificado. Considere solicitar y configurar un nuevo certificado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return True
                    End If
                    Return True
                Else
                    MessageBox.Show("Su certificado ha expirado. Favor de configurar nuevo certficado.", "Importnate", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            Else
                MessageBox.Show("No cuenta con ningun certificado activo. Favor de configurar certficado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

        Catch ex As Exception
            ' After an exception it shows the message and falls through, so the function returns
            ' False.
            MessageBox.Show(If(ex.Message, ""))
        End Try
    End Function

    ''' <summary>
    ''' Returns False with a message only when the loaded version is CFDI33. A missing configuration
    ''' or any other version returns True, and an exception shows a message and returns False.
    ''' </summary>
    Private Function VerificaVersion3() As Boolean
        Try
            Dim generalbal = New CLS_GeneralConfigBAL
            Dim gconfig = generalbal.LoadGeneralConfiguracion
            If gconfig IsNot Nothing Then
                If gconfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    MessageBox.Show("Esta opción no puede ser utilizada para CFDIs", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("ValidaVersion3: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
