Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Imports System.IO
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Text

''' <summary>
''' Funciones generales de Facturak
''' </summary>
''' <remarks></remarks>
Public Module MOD_Funciones

    '******* Construcción de clave de registro *******
    Private Const VALID_CHARACTERS As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ"
    Private Const DEFAULT_FORMAT As String = "&&&&-&&&&-&&&&-&&&&"

#Region "Funciones"

    ''' <summary>
    ''' Retorna el nombre de una tabla de encabezado (100000) segun el book pasado como parámetro
    ''' </summary>
    ''' <param name="BookName">Nombre del book</param>
    ''' <param name="conString"></param>
    ''' <returns>String con el nombre de la tabla</returns>
    ''' <remarks></remarks>
    Public Function GetHeaderTableNameConcentrador(BookName As String, conString As String) As String

        Dim dtHeaderTable As DataTable = New DataTable

        Try

            ' A blank or missing name returns "" without querying.
            If (Not BookName Is Nothing AndAlso BookName.Trim <> String.Empty) Then

                Dim query As String = String.Format("select tab_enc " & _
                                    "from dbMAESTRA m " & _
                                    "inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ " & _
                                    "where (b.estatus='A')and(b.des_bloq='{0}')", BookName.Replace("'", "''"))

                Dim BaseDataObj As New CLS_BaseDataObject
                dtHeaderTable = SqlHelper.ExecuteDatatable(query, conString)
                If Not dtHeaderTable Is Nothing AndAlso dtHeaderTable.Rows.Count > 0 Then
                    Return dtHeaderTable.Rows(0)("tab_enc").ToString.Trim
                Else
                    Return ""
                End If

            Else
                Return ""
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Retorna el nombre de una tabla de encabezado (100000) segun el book pasado como parámetro
    ''' </summary>
    ''' <returns>String con el nombre de la tabla</returns>
    ''' <remarks></remarks>
    Public Function GetHeaderTableNameConcentrador(BookId As Integer, conString As String) As String

        Dim dtHeaderTable As DataTable

        Try

            ' An id of 0 or less returns "" without querying.
            If BookId > 0 Then

                Dim query As String = String.Format("select tab_enc " & _
                                    "from dbMAESTRA m " & _
                                    "inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ " & _
                                    "where (b.estatus='A')and(b.cve_bloq={0})", BookId.ToString())
                dtHeaderTable = SqlHelper.ExecuteDatatable(query, conString)

                If Not dtHeaderTable Is Nothing AndAlso dtHeaderTable.Rows.Count > 0 Then
                    Return dtHeaderTable.Rows(0)("tab_enc").ToString.Trim
                Else
                    Return ""
                End If

            Else
                Return ""
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Validación a realizar para las aplicaciones instaladas en clientes existentes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub VerifyDataBase()

        ' Each book is created if missing; otherwise its fields are checked. The order is mail
        ' template, comprobante, certificate, then operation.
        Try

            'para configurar correctamente el nuevo book
            Dim objMailTemplateBAL As New BusinessLayer.CLS_MailTemplateBAL()

            If Not objMailTemplateBAL.CheckIfBookExists() Then
                objMailTemplateBAL.CreateBook()
            Else
                objMailTemplateBAL.CheckFields()
            End If

            Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL

            ComprobanteBAL.VerifyComprobanteBook()

            'para configurar correctamente el nuevo book de certificado y CERT_CFG
            Dim objCertificado As New CLS_CertificadoBAL

            If Not objCertificado.CheckIfBookExists() Then
                objCertificado.CreateBook()
            Else
                objCertificado.CheckFields()
            End If

            Dim objOperacion As New CLS_OperacionBAL

            If Not objOperacion.CheckIfBookExists Then
                objOperacion.CreateOperacionBook()
            Else
                objOperacion.CheckFields()
            End If

        Catch objException As Exception
            ' Only the message is carried into the new exception; the original exception is not
            ' attached.
            Throw New Exception(String.Format("ValidateDataBase: {0}", objException.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Retorna el esquema de una tabla de detalles (100200) segun el book pasado como parámetro
    ''' </summary>
    ''' <param name="BookName">Nombre del book</param>
    ''' <returns>DataTable con el esquema de la tabla</returns>
    ''' <remarks></remarks>
    Public Function GetDetailsTableSchema(BookName As String) As System.Data.DataTable

        Dim dtDetailsTable As DataTable = Nothing

        Try
            Dim strDetailTableName As String
            Dim strSelect As String

            GetDetailsTableSchema = Nothing

            ' Returns Nothing when the name is blank or the detail table name cannot be resolved.
            If (Not BookName Is Nothing AndAlso BookName.Trim <> "") Then

                'Se obtiene el nombre de la tabla de detalles (100200) en base al nombre del book  
                strDetailTableName = New CLS_MAESTRA().GetDetailTableName(BookName)

                'si se obtuvo el nombre de la tabla de detalles
                If (Not strDetailTableName Is Nothing AndAlso strDetailTableName.Trim <> "") Then

                    'sql para obtener el esquema de la tabla
                    strSelect = String.Format("select * from {0} where (1>2)", strDetailTableName)
                    Dim BaseDataObj As New CLS_BaseDataObject
                    ' The connection is left to the default of CLS_BaseDataObject, while the
                    ' header version below uses SystemConnectionString.
                    dtDetailsTable = BaseDataObj.ExecuteDatatable(strSelect, Nothing, Nothing)

                End If

            End If

            GetDetailsTableSchema = dtDetailsTable

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Retorna el esquema de una tabla de encabezado (100000) segun el book pasado como parámetro
    ''' </summary>
    ''' <param name="BookName">Si no se utiliza estrictamente el nombre del book, enviar los datos desde el Enum eBook y invocar nuevamente la funcion</param>
    ''' <returns>DataTable con el esquema de la tabla</returns>
    ''' <remarks></remarks>
    Public Function GetHeaderTableSchema(BookName As String) As System.Data.DataTable

        Dim dtHeaderTable As DataTable = Nothing

        Try
            Dim strHeaderTableName As String
            Dim strSelect As String

            GetHeaderTableSchema = Nothing

            If (Not BookName Is Nothing AndAlso BookName.Trim <> "") Then

                'Se obtiene el nombre de la tabla de encabezado (100000) en base al nombre del book  
                strHeaderTableName = New CLS_MAESTRA().GetHeaderTableName(BookName)

                'si se obtuvo el nombre de la tabla de encabezado
                If (Not strHeaderTableName Is Nothing AndAlso strHeaderTableName.Trim <> "") Then

                    'sql para obtener el esquema de la tabla
                    strSelect = String.Format("select * from {0} where (1>2)", strHeaderTableName)
                    ' Uses SystemConnectionString, while the table name comes from CLS_MAESTRA's
                    ' default connection.
                    dtHeaderTable = SqlHelper.ExecuteDatatable(strSelect, SystemConnectionString)

                End If

            End If

            GetHeaderTableSchema = dtHeaderTable

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Retorna el id de un Libro
    ''' </summary>
    ''' <param name="BookName">Nombre del book</param>
    ''' <returns>Id del book</returns>
    ''' <remarks></remarks>
    Public Function GetBookIdConcentrador(BookName As String, conString As String) As Integer

        Dim dtHeaderTable As DataTable = New DataTable

        Dim strSelect As String
        Try

            If (Not BookName Is Nothing AndAlso BookName.Trim <> String.Empty) Then

                'sql para obtener el id del book
                strSelect = String.Format("select b.cve_bloq from dbCONF_BLOQ b where (b.estatus='A')and(b.des_bloq='{0}')", BookName.Replace("'", "''"))

                dtHeaderTable = SqlHelper.ExecuteDatatable(strSelect, conString)

                If Not dtHeaderTable Is Nothing AndAlso dtHeaderTable.Rows.Count > 0 Then
                    ' 0 means not found; a blank name also returns 0.
                    Return CInt(dtHeaderTable.Rows(0)("cve_bloq").ToString.Trim)
                Else
                    Return 0
                End If

            Else
                Return 0
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Valida si la plantilla tiene el campo especificado.
    ''' </summary>
    ''' <param name="nField"></param>
    ''' <param name="FieldType"></param>
    ''' <param name="FieldName"></param>
    ''' <param name="TemplateId"></param>
    ''' <returns>_RESULT: -1=ERROR | 1=OK | 0=NO_CAMBIOS</returns>
    ''' <remarks></remarks>
    Public Function CheckFieldinTemplate(nField As Integer, _
                                             FieldType As FieldType, _
                                             FieldName As String, _
                                             TemplateId As Integer, _
                                             Documentation As String, _
                                             Length As Integer) As Integer

        Dim _RESULT As Integer = 0

        Try

            ' A FieldType not listed here inserts nothing and returns 0.
            Select Case FieldType
                Case Facturak.FieldType.Texto
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldFiltro)
                    ' A field is matched by Nombre and Cve_Doc. If it already exists, nothing is
                    ' written and 0 is returned.
                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                        ' The layout comes from the field index: nField 3 gives Coord_Y 60 and
                        ' Idx_Tab 12. Reusing an index gives two fields the same position.
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Gen = FieldName
                        objfield.Documentacion = Documentation
                        objfield.Idx_Tab = nField * 4
                        objfield.Longitud = Length
                        objfield.Nombre = FieldName
                        objfield.O_Dato = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        _RESULT = objfield.Insert()
                    End If

                Case Facturak.FieldType.Fecha
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldFiltro)
                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Gen = FieldName
                        objfield.Documentacion = Documentation
                        objfield.Idx_Tab = nField * 4
                        objfield.Longitud = Length
                        objfield.Nombre = FieldName
                        objfield.O_Dato = "1"c
                        objfield.F_Obs = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        _RESULT = objfield.Insert()
                    End If

                Case Facturak.FieldType.SINO
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldFiltro)
                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Gen = FieldName
                        objfield.Documentacion = Documentation
                        objfield.F_Obs = "3"c
                        objfield.Idx_Tab = nField * 4
                        objfield.Longitud = Length
                        objfield.Nombre = FieldName
                        objfield.O_Dato = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        _RESULT = objfield.Insert()
                    End If

                Case Facturak.FieldType.Numero
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(objFieldFiltro)
                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Num = FieldName
                        objfield.Documentacion = Documentation
                        objfield.Idx_Tab = nField * 4
                        objfield.Nombre = FieldName
                        objfield.O_Num = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        _RESULT = objfield.Insert()
                    End If

            End Select

            Return _RESULT

        Catch ex As Exception
            ' Unlike the longer overload, which rethrows, this overload only writes the error to
            ' the console and returns -1.
            Console.WriteLine("Error en la función Functions.FieldCreation: " & ex.Message)
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Permite verificar la existencia de un campo en la plantilla actual.
    ''' En caso de no existir el campo, este se genera.
    ''' </summary>
    ''' <param name="nField">Índice del campo</param>
    ''' <param name="FieldType">Tipo de campo</param>
    ''' <param name="FieldName">Número de documento</param>
    ''' <param name="FieldDescription">Descripción del campo</param>
    ''' <param name="TemplateId">Identificador de la plantilla</param>
    ''' <param name="Length">Longitud del campo</param>
    ''' <param name="Width">Ancho del campo en pixels</param>
    ''' <param name="Mandatory">Indica si el campo es obligatorio</param>
    ''' <param name="HelpId">Identificador del modulo de ayuda para el captura del campo</param>
    ''' <param name="SearchField">Campo de búsqueda (1ero al 11vo)</param>
    ''' <returns>_RESULT: -1=ERROR | 1=OK | 0=NO_CAMBIOS</returns>
    ''' <remarks></remarks>
    Public Function CheckFieldinTemplate(nField As Integer, _
                                             FieldType As FieldType, _
                                             FieldName As String, _
                                             FieldDescription As String, _
                                             TemplateId As Integer, _
                                             Documentation As String, _
                                             Length As Integer, _
                                             Width As Integer, _
                                             Mandatory As Boolean, _
                                             HelpId As Integer, _
                                             SearchField As String) As Integer

        Dim _RESULT As Integer = 0

        Try

            Select Case FieldType

                Case Facturak.FieldType.Texto
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldFiltro)

                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                        ' Only the first character of SearchField is stored in CmpBase.
                        objfield.CmpBase = CType(SearchField, Char)
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Gen = FieldDescription
                        objfield.Documentacion = Documentation
                        objfield.Idx_Tab = nField * 4
                        objfield.Longitud = Length
                        objfield.Nombre = FieldName
                        objfield.O_Dato = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        ' Width and the help id are set only for text fields; date fields get
                        ' neither.
                        objfield.Width = Width
                        ' This overrides the "1" set above, so the final O_Dato follows Mandatory.
                        ' IIf returns a String, which is narrowed to Char here.
                        objfield.O_Dato = IIf(Mandatory, "1", "0")
                        objfield.C_Dato = HelpId

                        _RESULT = objfield.Insert()

                    End If

                Case Facturak.FieldType.Fecha
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldFiltro)

                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                        objfield.CmpBase = CType(SearchField, Char)
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Gen = FieldDescription
                        objfield.Documentacion = Documentation
                        objfield.Idx_Tab = nField * 4
                        objfield.Longitud = Length
                        objfield.Nombre = FieldName
                        objfield.O_Dato = "1"c
                        objfield.F_Obs = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        objfield.O_Dato = IIf(Mandatory, "1", "0")

                        _RESULT = objfield.Insert()

                    End If

                Case Facturak.FieldType.Numero
                    Dim objFieldFiltro As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                    objFieldFiltro.Nombre = FieldName
                    objFieldFiltro.Cve_Doc = TemplateId
                    Dim FindBy As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03()
                    FindBy = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(objFieldFiltro)

                    If FindBy Is Nothing OrElse FindBy.Length = 0 Then
                        ' Numeric fields go to a separate field table, with no Longitud.
                        Dim objfield As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                        objfield.CmpBase = CType(SearchField, Char)
                        objfield.Coord_Y = nField * 20
                        objfield.Cve_Doc = TemplateId
                        objfield.Dato_Num = FieldDescription
                        objfield.Documentacion = Documentation
                        objfield.Idx_Tab = nField * 4
                        objfield.Nombre = FieldName
                        objfield.O_Num = "1"c
                        objfield.Plantilla = TemplateId
                        objfield.Tipo_Sec = "E"c
                        ' This overrides the "1" set above; the final O_Num follows Mandatory.
                        objfield.O_Num = IIf(Mandatory, "1", "0")
                        objfield.C_Num = HelpId
                        _RESULT = objfield.Insert()
                    End If

            End Select

            Return _RESULT

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function CreateBook(BookName As String, Description As String, IsForModule As Boolean, _
                                Interno As Boolean, HeaderHeight As Short, ConnectionString As String) As Integer

        Try
            Dim objAsiento As New eBOOK.BusinessLayer.CLS_Book
            objAsiento.ConnectionString = ConnectionString

            ' Book names are unique: an existing name throws before a template is created.
            If objAsiento.ChkifBookExists(BookName) Then
                Throw New Exception("Ya existe un book con ese nombre.")
            Else
                'Crear una plantilla
                Dim objTemplate As New eBook.BusinessLayer.CLS_Template
                objTemplate.Description = BookName
                objTemplate.PnlHeight = HeaderHeight
                objTemplate.TemplateType = eBook.EntityObjects.CLS_TemplateInfo.eType.eBook
                Dim TemplateId As Integer = objTemplate.Save()
                objTemplate.Id = TemplateId

                ' Only a negative id counts as failure here. An id of 0 reaches the overload
                ' below, which rejects Template.Id <= 0.
                If TemplateId < 0 Then
                    Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la plantilla.")
                Else
                    ' The book itself is created by the template overload, which repeats the name
                    ' check.
                    Dim BookId As Integer = CreateBook(BookName, Description, IsForModule, objTemplate, Interno, ConnectionString)
                    Return BookId
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Se creará un book y se generarán las tablas para el mismo en la base de datos, las cuales se enlazarán con la plantilla
    ''' que se pasa como parámetro
    ''' </summary>
    ''' <param name="BookName">Este es el nombre del book que se creará</param>
    ''' <param name="Description">Esta es la descripcion del book.</param>
    ''' <param name="IsForModule">Indica si el libro será usado solamente por módulos y por tanto no se muestra el ayudante, ni las relaciones de los otros libros</param>
    ''' <param name="Template">Es la plantilla que se usará para crear el book.</param>
    ''' <param name="Interno">Indica si el book es interno</param>
    ''' <param name="ConnectionString">Cadena de conexión en donde se creará el libro</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateBook(BookName As String, Description As String, IsForModule As Boolean, _
                                    Template As eBook.BusinessLayer.CLS_Template, Interno As Boolean, ConnectionString As String) As Integer

        Try
            Dim objAsiento As New eBOOK.BusinessLayer.CLS_Book
            objAsiento.ConnectionString = ConnectionString
            If objAsiento.ChkifBookExists(BookName) Then
                Throw New Exception("Ya existe un book con ese nombre.")
            Else

                If Not Template Is Nothing AndAlso Template.Id > 0 Then
                    'Crear el book
                    Dim objBook As New eBook.EntityObjects.CLS_BookInfo
                    ' New books start numbering at folio 1.
                    objBook.InitialFolio = 1
                    objBook.ActualFolio = 1
                    objBook.Description = Description
                    objBook.IsInternalBook = Interno
                    objBook.IsForModule = IsForModule
                    objBook.Name = BookName
                    objBook.TemplateId = Template.Id

                    Dim BookId As Integer = objAsiento.Save(objBook)

                    If BookId < 0 Then
                        Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")
                    Else
                        'significa que creó el book, ahora se crean las tablas que le corresponden

                        If objAsiento.CreateNormalBookTables(objBook) < 0 Then
                            Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")
                        Else
                            Return BookId
                        End If

                    End If

                Else
                    Throw New Exception("No ha especificado los datos de la plantilla.")
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function CreateBookOnlyWithFixedFields(BookName As String, Description As String, IsMonthlyBook As Boolean, TemplateId As Integer, ConnectionString As String) As Integer
        Try
            Dim objAsiento As New eBOOK.BusinessLayer.CLS_Book
            objAsiento.ConnectionString = ConnectionString

            If objAsiento.ChkifBookExists(BookName) Then
                Throw New Exception("Ya existe un book con ese nombre.")
            Else

                If TemplateId > 0 Then

                    'Crear el book
                    Dim objBook As New eBook.EntityObjects.CLS_BookInfo
                    objBook.InitialFolio = 1
                    objBook.ActualFolio = 1
                    objBook.Description = Description
                    objBook.isMonthlyBook = IsMonthlyBook
                    objBook.Name = BookName
                    objBook.TemplateId = TemplateId
                    ' Books made this way are always module books, whatever the caller wants.
                    objBook.IsForModule = True

                    Dim BookId As Integer = objAsiento.Save(objBook)

                    If BookId < 0 Then
                        Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")
                    Else
                        'significa que creó el book, ahora se crean las tablas que le corresponden

                        If Not objAsiento.CreateBookTablesOnlyFixedFields(BookId) Then
                            Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")
                        Else
                            Return BookId
                        End If

                    End If

                Else
                    Throw New Exception("No ha especificado los datos de la plantilla.")
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Remueve los guiones y espacios en blanco en la cadena RFC
    ''' </summary>
    ''' <param name="Rfc">ValueRfc</param>
    ''' <returns>ReturnRfc</returns>
    ''' <remarks></remarks>
    Public Function ParseRfcString(ByVal Rfc As String) As String
        Dim RfcOut As String = Rfc
        ' Nothing and "" are returned as they are. For example, " ABC-12 3 " becomes "ABC123".
        If Not String.IsNullOrEmpty(Rfc) Then
            'remover espacios en blanco al inicio y al final 
            RfcOut = Rfc.Trim
            'remover guiones
            RfcOut = Replace(RfcOut, "-", "")
            'remover espacios en blanco
            RfcOut = Replace(RfcOut, " ", "")
        End If
        Return RfcOut
    End Function

    ''' <summary>
    ''' An empty value is valid only when strTimeOptional is True. Otherwise a value must be 5 to 8
    ''' characters after spaces are removed.
    ''' </summary>
    Public Function gfncIsTimeValid(strTime As String, Optional strTimeOptional As Boolean = True) As Boolean
        Dim strHour As String
        Dim strMinutes As String
        Dim strSep As String

        strSep = ":"
        ' All spaces are removed before any check, so "1 2:3 0" is treated as "12:30".
        strTime = Replace(Trim(strTime), " ", "")

        ' Si la hora es completamente opcional y se llega al punto de revisar este campo, pero no se capturó nada.
        If strTime = "" Then
            If strTimeOptional = True Then
                gfncIsTimeValid = True
            Else
                gfncIsTimeValid = False
            End If
        ElseIf Len(strTime) < 5 Or Len(strTime) > 8 Then
            ' Una hora es válida en esta aplicación si tiene 
            ' entre 5 y 8 dígitos como máximo.
            gfncIsTimeValid = False

        ElseIf strTime.Substring(2, 1) <> strSep Then
            gfncIsTimeValid = False
        Else
            'posiblemente si tiene los formatos requeridos
            strHour = strTime.Substring(0, 2)
            ' Only the first five characters are examined. Anything from the sixth on, such as the
            ' seconds in "12:30:45", is accepted unchecked.
            strMinutes = strTime.Substring(3, 2)

            If IsNumeric(strHour) And _
               IsNumeric(strMinutes) Then
                'ahora si tiene el formato y son numéricos los valores
                'verificamos números falsos

                If strHour < "0" Or strMinutes < "0" Then
                    'si los datos son negativos.. Obviamente está mal
                    gfncIsTimeValid = False
                ElseIf strHour < "0" Or strHour > "23" Then
                    'si hay una hora falsa en cuanto a la referencia
                    gfncIsTimeValid = False
                ElseIf strMinutes < "0" Or strMinutes > "59" Then
                    'si hay minutos falsos en cuanto a la referencia
                    gfncIsTimeValid = False
                Else
                    'parece ser que es correcta!
                    gfncIsTimeValid = True
                End If
            Else
                'No es correcta
                gfncIsTimeValid = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Builds a registration key from ApplicationKey and the user name. The same inputs always
    ''' produce the same key, and IsGoodKey depends on that to check a key by rebuilding it. A blank
    ''' user name throws.
    ''' </summary>
    Public Function CreateKey(ApplicationKey As String, _
                                 UserName As String, _
                                 Optional sFormat As String = DEFAULT_FORMAT, _
                                 Optional ValidCharacters As String = VALID_CHARACTERS) As String

        Dim serial As String = String.Empty
        Dim ordValue As Integer
        Dim a_char As String = String.Empty
        Dim app_char As String = String.Empty
        Dim usr_char As String = String.Empty
        Dim val As String = String.Empty
        Dim i As Integer
        Dim usr_name As String = String.Empty

        ' Convertir el nombre de usuario a minúsculas
        usr_name = LCase$(Trim$(UserName))
        If Len(usr_name) = 0 Then
            Throw New Exception("Nombre de usuario no valido")

        End If

        ' Generar la clave

        For i = 1 To CountAmpersands(sFormat)

            ' Obtener el siguiente carácter del nombre de usuario.
            usr_char = Mid$(usr_name, i Mod Len(usr_name) + 1, 1)

            ' Obtener el siguiente carácter de la clave de la
            ' aplicación.
            app_char = Mid$(ApplicationKey, i Mod Len(ApplicationKey) + 1, 1)

            ' Lo hacemos al usuario
            ordValue = (Asc(app_char) * i * Len(ApplicationKey) + 1) Mod Len(ValidCharacters) + 1
            a_char = Chr$(Asc(usr_char) Xor ordValue)

            ' Lo hacemos a la máquina
            ordValue = (Asc(app_char) * i * Len(UserName) + 1) Mod Len(ValidCharacters) + 1
            ' val is a remainder plus one, so it always falls in 1..Len(ValidCharacters) and Mid$
            ' always finds a character.
            val = (Asc(Chr$(Asc(a_char) Xor ordValue)) Xor Asc(app_char)) Mod Len(ValidCharacters) + 1
            ' Añadir el resultado a la clave ya generada
            serial = serial & Mid$(ValidCharacters, val, 1)
        Next i

        ' Ajustar el formato de la clave
        CreateKey = Format$(serial, sFormat)
    End Function


    ' Contar el número de ampersands en un formato.
    Private Function CountAmpersands(Format As String) As Integer
        Dim num_amps As Integer
        Dim i As Integer

        num_amps = 0
        For i = 1 To Len(Format)
            If Mid$(Format, i, 1) = "&" Then num_amps = num_amps + 1
        Next i
        CountAmpersands = num_amps
    End Function

    Public Function IsGoodKey(ApplicationKey As String, _
                             UserName As String, Key As String, Optional sFormat As String = DEFAULT_FORMAT, Optional ValidCharacters As String = VALID_CHARACTERS) As Boolean
        ' The typed key is trimmed and both sides are lowercased. The check ignores case and
        ' surrounding spaces, but not spaces or dashes inside the key.
        If LCase$(Trim$(Key)) = LCase$(CreateKey(ApplicationKey, UserName, sFormat, ValidCharacters)) Then
            IsGoodKey = True
        Else
            IsGoodKey = False
        End If
    End Function

    Public Function GetFileContents(
  ByVal FullPath As String,
  Optional ByRef ErrInfo As String = ""
) As String
        ' So we don't throw due to file not found, etc...
        Try
            Dim strContents As String
            Dim objReader As StreamReader

            ' StreamReader reads as UTF-8 unless the file starts with a byte order mark naming
            ' another encoding.
            objReader = New StreamReader(FullPath)

            strContents = objReader.ReadToEnd()
            objReader.Close()

            Return strContents

        Catch ex As Exception
            ErrInfo = ex.Message

        End Try
    End Function

    ''' <summary>
    ''' Función que agrega valores por defecto a todos los atributos que regrese nulo el XMLReader.
    ''' </summary>
    ''' <param name="dsXML">Conjunto de datos a procesar</param>
    ''' <returns>Status de ejecución</returns>
    ''' <remarks></remarks>
    Public Function SetNullToDefaultValues(ByVal dsXML As DataSet) As Integer

        Try

            If Not dsXML Is Nothing AndAlso dsXML.Tables.Count > 0 Then

                'Recorre los archivos XML por tabla
                For Each _DT As DataTable In dsXML.Tables

                    If _DT.Rows.Count > 0 Then

                        For Each _Row As DataRow In _DT.Rows

                            'Recorre todos los campos del renglon
                            For Each _Column As DataColumn In _DT.Columns

                                ' A cell counts as empty when it is DBNull or its text is blank
                                ' after trimming. Non-string columns are checked through ToString
                                ' as well.
                                If _Row.Item(_Column.ColumnName) Is DBNull.Value OrElse String.Compare(_Row.Item(_Column.ColumnName).ToString.Trim(), String.Empty) = 0 Then

                                    Dim defaultDateTime As New DateTime(2000, 1, 1)

                                    ' The defaults by column type are "." for String, 0 for Int32,
                                    ' Decimal and Double, 1 January 2000 for DateTime, and False
                                    ' for Boolean.
                                    If _Column.DataType Is Type.GetType("System.String") Then
                                        _Row.Item(_Column.ColumnName) = "."

                                    ElseIf _Column.DataType Is Type.GetType("System.Int32") Then
                                        _Row.Item(_Column.ColumnName) = 0

                                    ElseIf _Column.DataType Is Type.GetType("System.DateTime") Then
                                        _Row.Item(_Column.ColumnName) = defaultDateTime

                                    ElseIf _Column.DataType Is Type.GetType("System.Decimal") Then
                                        _Row.Item(_Column.ColumnName) = 0.0

                                    ElseIf _Column.DataType Is Type.GetType("System.Double") Then
                                        _Row.Item(_Column.ColumnName) = 0.0

                                    ElseIf _Column.DataType Is Type.GetType("System.Boolean") Then
                                        _Row.Item(_Column.ColumnName) = False

                                    Else
                                        If _Column.DataType.IsValueType Then
                                            _Row.Item(_Column.ColumnName) = Activator.CreateInstance(_Column.DataType)
                                        End If

                                    End If

                                End If

                            Next

                        Next

                    End If

                Next

            End If

            ' Also returns 1 when dsXML is Nothing or has no tables.
            Return 1

        Catch ex As Exception
            ' Any exception returns 0. Rows and tables changed before the failure stay changed,
            ' because the DataSet is modified in place.
            Return 0
        End Try


    End Function

    ''' <summary>
    ''' Valida si la versión del SQL del cliente es menor a 2005.
    ''' En caso de no recuperarse la versión,'t-sql regresa 8
    ''' </summary>
    ''' <param name="ClientSQLVersion">ClientSQLVersion</param>
    ''' <remarks></remarks>
    Public Function SQLIsLowerThan2005(ClientSQLVersion As String) As Boolean

        Dim versions As String()

        versions = Split(ClientSQLVersion, ".")

        ' SQL Server 2005 is major version 9, so any major version below 9 counts as older. Only
        ' the part before the first dot is read. A non-numeric part makes CInt throw.
        If Not versions Is Nothing AndAlso versions.Length > 0 AndAlso CInt(versions(0)) < 9 Then
            'SQL 2000
            Return True
        End If

        Return False

    End Function

    Public Function GetSinfConnectionString() As String

        If gGeneralConfig Is Nothing Then
            gGeneralConfig = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        End If

        If Not gGeneralConfig Is Nothing Then

            'si en la configuración de variables del SAT existe un proyecto para el sinf, usarlo "gGeneralConfig"
            'Buscar el proyecto del Sinf y obtenerle la connectionstring

            Dim objProject As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = Nothing
            Dim objProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = Nothing

            ' The first call, with nothing cached, returns from inside this block, so the Zalrevik
            ' block below is reached only on a later call once gSinfConnectionString is set. On
            ' that later call the function returns the cached SINF string.
            If String.IsNullOrEmpty(gSinfConnectionString) Then

                If Not gGeneralConfig.IdSINFProject = Nothing Then

                    ' String.Compare returns 0 when the SINF project id matches the current
                    ' project code, ignoring case. Comparing with Nothing (0 for an Integer) means
                    ' the linked-project lookup runs only when SINF is a different project. When
                    ' it is the same project, the code falls through to SystemConnectionString
                    ' below.
                    If Not String.Compare(gGeneralConfig.IdSINFProject.ToString(), PROCNASA.GLOBAL.CONFIG.ProjectCode, True) = Nothing Then

                        If objProject Is Nothing Then
                            objProject = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        End If

                        ' The local project table is searched first. The license service is
                        ' contacted only when the project is not found there.
                        Dim ProjInfoSinf As CLS_ProjectInfo = objProject.GetProjectFromSys(gGeneralConfig.IdSINFProject)

                        If ProjInfoSinf Is Nothing Then
                            If objProxy Is Nothing Then
                                objProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                ' LicenseServiceActive runs once, before the proxy's first
                                ' GetProject call, and only on the first fallback in this call.
                                objProxy.LicenseServiceActive()
                            End If
                            ProjInfoSinf = objProxy.GetProject(gGeneralConfig.IdSINFProject)
                        End If

                        If Not ProjInfoSinf Is Nothing Then
                            Dim configSinf As PROCNASA.BusinessLayer.CLS_Config99
                            ' GetConnectionStringsObject is called on objProject even when
                            ' ProjInfoSinf came from the proxy. objProject was created above, so
                            ' it is not Nothing here.
                            configSinf = objProject.GetConnectionStringsObject(ProjInfoSinf)

                            gSinfConnectionString = configSinf.SystemConnectionString
                            Return configSinf.SystemConnectionString

                        Else
                            Throw New Exception(String.Format("No fue posible obtener la información del proyecto con id [{0}].", gGeneralConfig.IdSINFProject))
                        End If
                    End If
                End If

                gSinfConnectionString = SystemConnectionString
                Return SystemConnectionString

            End If

            If String.IsNullOrEmpty(gZalrevikConnectionString) Then

                If Not gGeneralConfig.IdZalrevikProject = Nothing Then

                    If Not String.Compare(gGeneralConfig.IdZalrevikProject.ToString(), PROCNASA.GLOBAL.CONFIG.ProjectCode, True) = Nothing Then

                        If objProject Is Nothing Then
                            objProject = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        End If

                        Dim ProjInfoGuar As CLS_ProjectInfo = objProject.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)

                        If ProjInfoGuar Is Nothing Then
                            If objProxy Is Nothing Then
                                objProxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                objProxy.LicenseServiceActive()
                            End If
                            ProjInfoGuar = objProxy.GetProject(gGeneralConfig.IdZalrevikProject)
                        End If

                        If Not ProjInfoGuar Is Nothing Then

                            gZalrevikConnectionString = objProject.GetConnectionStringsObject(ProjInfoGuar).SystemConnectionString
                            ' Only the Zalrevik cache is filled; the caller gets the cached SINF
                            ' string on this path.
                            Return gSinfConnectionString

                        Else
                            Throw New Exception(String.Format("No fue posible obtener la información del proyecto con id [{0}].", gGeneralConfig.IdZalrevikProject))
                        End If

                    End If

                End If

                ' Same fallback as SINF: no linked project, or the linked project is the current
                ' one, means the system connection string is used.
                gZalrevikConnectionString = SystemConnectionString

            End If

            Return gSinfConnectionString

        Else
            Throw New Exception("No fue posible obtener la configuración general de Facturak.")
        End If
    End Function

    ''' <summary>
    ''' Retorna la cadena de conexión de un proyecto
    ''' </summary>
    ''' <param name="ProjectId">Identificador del proyecto</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProjectConnectionString(ProjectId As Integer) As String
        Try

            ' An id of 0 or less means the current project, and its system connection string is
            ' returned without a lookup.
            If ProjectId > 0 Then

                Dim DAL_LIC As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                DAL_LIC.LicenseServiceActive()

                Dim Proj_DAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                Dim oConf As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Proj_DAL.GetProjectFromSys(ProjectId)

                ' The project is first looked up locally, then through the license service. The
                ' service is activated above whether or not the local lookup finds it.
                If oConf Is Nothing Then
                    'Si el código del proyecto no se localizó localmente entonces buscarlo en el webservice de proyectos
                    'Usar el código del proyecto para obtener la información del proyecto del WebService de proyectos
                    oConf = DAL_LIC.GetProject(ProjectId)
                End If

                If Not oConf Is Nothing AndAlso oConf.Id > 0 Then
                    Return SqlHelper.BuildSQLConnectionString(oConf.EbookServer, oConf.EbookUser, oConf.EbookPassword, oConf.EbookDatabase)
                Else
                    Return Nothing
                End If

            Else

                Return SystemConnectionString

            End If


        Catch ex As Exception
            ' Every failure returns Nothing instead of throwing; callers must check for it.
            Return Nothing
        End Try

    End Function

    Public Function GetSatelliteAlert(ProjectID As Integer, ProgramCode As String) As String

        Dim ConnectionString As String = SystemConnectionString

        If ProjectID > 0 Then
            ' If the lookup fails, Nothing is passed on. The resulting error is reported by the
            ' other overload as a connection message, not thrown.
            ConnectionString = GetProjectConnectionString(ProjectID)
        End If

        Return GetSatelliteAlert(ConnectionString, ProgramCode)

    End Function


    Public Function GetSatelliteAlert(ConnectionString As String, ProgramCode As String) As String

        Try
            'Comprobar que el satélite está activo en el BD del proyecto al que se referencia
            Dim projBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL() With {.ConnectionString = ConnectionString}
            Dim projInfo As CLS_SatelliteInfo
            projInfo = projBAL.GetSatellite(ProgramCode)

            If projInfo Is Nothing Then
                ' Installed and active are reported separately, so the user sees which one is
                ' missing.
                Return String.Format("El proyecto configurado no tiene instalado {0}.", ProgramCode)
            End If

            If Not projInfo.IsActive Then
                Return String.Format("El proyecto configurado no tiene activado {0}.", ProgramCode)
            End If
            ' Nothing means the satellite is installed and active; any other value is a message
            ' for the user. Connection errors are also returned as text, never thrown.
            Return Nothing

        Catch objException As Exception

            Return String.Format("No se pudo establecer la conexión con el proyecto configurado: {0}", objException.Message)

        End Try

    End Function


    ''' <summary>
    ''' Cambia el tipo y tamaño de una columna de tipo Varchar
    ''' </summary>
    ''' <param name="TableName">Nombre de la tabla</param>
    ''' <param name="ColumnName">Nombre de la columna</param>
    ''' <param name="NewLength">Nuevo tamaño del campo</param>
    ''' <remarks></remarks>
    Public Sub AlterColumnVarchar(TableName As String, ColumnName As String, NewLength As Integer)

        Try

            If Not String.IsNullOrWhiteSpace(TableName) AndAlso _
                Not String.IsNullOrWhiteSpace(ColumnName) AndAlso _
                NewLength > 0 Then

                Dim query As New StringBuilder()

                query.Append("declare @length int ")
                query.Append(String.Format("select @length = character_maximum_length from information_schema.columns where table_name = '{0}' and column_name = '{1}' ", TableName.Replace("'", "''"), ColumnName.Replace("'", "''")))

                ' 4000 is the largest fixed nvarchar length. Above it the column goes to
                ' nvarchar(max), whose character_maximum_length reads -1.
                If NewLength <= 4000 Then
                    ' The alter runs only when the current length is below NewLength. For example,
                    ' nvarchar(100) with NewLength 250 becomes nvarchar(250), while NewLength 50
                    ' leaves it alone. If no matching column is found, @length stays NULL, the
                    ' condition is not true, and nothing is altered.
                    query.Append(String.Format("if @length < {0} ", NewLength))
                    ' TableName and ColumnName go into the ALTER statement as they are; only the
                    ' lookup literals above have their quotes doubled.
                    query.Append(String.Format("alter table {0} alter column {1} nvarchar({2}) ", TableName, ColumnName, NewLength))
                Else
                    ' -1 means the column is already nvarchar(max), so it is not altered again.
                    query.Append(String.Format("if @length <> -1 "))
                    query.Append(String.Format("alter table {0} alter column {1} nvarchar(max) ", TableName, ColumnName))
                End If

                SqlHelper.ExecuteNonQuery(query.ToString(), SystemConnectionString)

            End If

        Catch objException As Exception
            Throw New Exception(String.Format("AlterColumnVarchar: {0}", objException.Message))
        End Try

    End Sub


    ''' <summary>
    ''' Realiza un update de un campo en un registro de book para bloquear este para edición.
    ''' Esto hará que se levante accion para dicha fila.
    ''' </summary>
    ''' <param name="BookName">Nombre del Book</param>
    ''' <param name="Id">Identificador de la fila</param>
    ''' <remarks></remarks>
    Public Function LockBookByUpdate(BookName As String, Id As Integer, transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer

        Try

            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim HeaderTableName As String = maestra.GetHeaderTableName(BookName)
            Dim DetailTableName As String = maestra.GetDetailTableName(BookName)

            ' If either table name cannot be resolved, nothing runs and the function returns 0,
            ' the Integer default.
            If Not String.IsNullOrWhiteSpace(HeaderTableName) AndAlso _
                   Not String.IsNullOrWhiteSpace(DetailTableName) Then

                ' Setting NUM_DOC to itself changes no data, but it is still an UPDATE. It touches
                ' the row in both the header and the detail table and fires whatever acts on
                ' updates to them. Header goes first, then detail.
                Dim query As String =
                    String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1} {2}", HeaderTableName, Id, vbNewLine) &
                    String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1}", DetailTableName, Id)
                ' Runs inside the caller's transaction, so the updated rows stay under the
                ' transaction's locks until the caller commits or rolls back.
                Return transaction.ExecuteNonQuery(query)

            End If


        Catch objException As Exception
            Throw New Exception(String.Format("LockBookByUpdate :{0}", objException.Message))
        End Try

    End Function

    ''' <summary>
    ''' Realiza un update de un campo en un registro de book para bloquear este para edición.
    ''' Esto hará que se levante accion para dicha fila.
    ''' </summary>
    ''' <param name="BookName">Nombre del Book</param>
    ''' <param name="Id">Identificador de la fila</param>
    ''' <remarks></remarks>
    Public Function LockBookByUpdate(BookName As String, Id As Integer) As Integer

        Try

            ' This overload reads table names and runs the update on SystemConnectionString, with
            ' no caller transaction.
            Dim maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = SystemConnectionString}
            Dim HeaderTableName As String = maestra.GetHeaderTableName(BookName)
            Dim DetailTableName As String = maestra.GetDetailTableName(BookName)

            If Not String.IsNullOrWhiteSpace(HeaderTableName) AndAlso _
                   Not String.IsNullOrWhiteSpace(DetailTableName) Then

                Dim query As String =
                    String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1} {2}", HeaderTableName, Id, vbNewLine) &
                    String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1}", DetailTableName, Id)

                Return SqlHelper.ExecuteNonQuery(query, SystemConnectionString)

            End If


        Catch objException As Exception
            Throw New Exception(String.Format("LockBookByUpdate :{0}", objException.Message))
        End Try

    End Function

#End Region

End Module
