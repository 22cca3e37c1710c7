' Business-layer wrapper over one CLS_TipoComprobanteDAO instance: it looks up document types,
' saves them, and prepares the eBook that stores them. Every read and write goes to the single DAO
' created in the constructor, and the ConnectionString property reads and writes that DAO's
' connection string directly. The eBook methods build the book definition, create the book only
' when it is missing, and then give specific template fields helps or binding tables. They find
' those fields by field name, section "E" and the book's TemplateId. Those field lookups can only
' succeed once the book named BookName exists, so book creation comes first.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class CLS_TipoComprobanteBAL

#Region "Attributes"
    ''' <summary>
    ''' Book name used by VerifyHelpInFields, ImportTypeCFD, GetTipoOperacionBookStructure and
    ''' GetOrCreateTipoComprobanteHelp. CheckIfBookExists, CreateBook and CheckFields use
    ''' CLS_TipoComprobanteDAO.BookName instead.
    ''' </summary>
    Public Const BookName = "eFact_OperType"
    ''' <summary>
    ''' Key for finding the help record in GetOrCreateTipoComprobanteHelp. If this text changes, the
    ''' existing help is no longer found and a new one is inserted.
    ''' </summary>
    Public Const TipoComprobanteHelpName = "AYUDA-TipoComprobantes"
    ''' <summary>
    ''' Written to the Version of the template built in GetTipoOperacionBookStructure.
    ''' </summary>
    Public Const TemplateVersion = "4.4.8.3"

#End Region

#Region " Properties "

    ''' <summary>
    ''' Holds no value of its own. It forwards to the DAO, so it depends on the constructor having
    ''' created m_TipoDAO. CheckIfBookExists passes this value on to the eBook class.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_TipoDAO.ConnectionString
        End Get
        Set(value As String)
            m_TipoDAO.ConnectionString = value
        End Set
    End Property
#End Region

#Region " Contructor "
    Public Sub New()
        ' The DAO is created once and never replaced, so all methods of an instance share it and
        ' its connection string.
        m_TipoDAO = New CLS_TipoComprobanteDAO
    End Sub

#End Region

#Region " Attributes "
    Private m_TipoDAO As CLS_TipoComprobanteDAO

#End Region

#Region "Methods"

#Region " Get "

    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer) As CLS_TipoComprobanteInfo
        ' Thin pass-through. The overload below runs the same lookup inside the caller's
        ' transaction object.
        Return m_TipoDAO.GetTipoComprobante(TipoOperacion)
    End Function

    Public Function GetTipoComprobante(TipoOperacion As Integer, Transaction As CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo
        Return m_TipoDAO.GetTipoComprobante(TipoOperacion, Transaction)
    End Function

    ''' <summary>
    ''' Obtiene un tipo de documento por su clave
    ''' </summary>
    ''' <param name="ClaveTipo">Clave del tipo de documento</param>
    ''' <returns>Un objeto de tipo CLS_TipoComprobanteInfo</returns>
    ''' <remarks></remarks>
    Public Function GetTipoComprobanteByClave(ByVal ClaveTipo As String) As CLS_TipoComprobanteInfo
        Try
            ' The key is upper-cased and trimmed, so " cr " selects the same type as "CR". F, CA
            ' and any unlisted key all resolve to type 1; for example "X" returns type 1 instead
            ' of failing. A null key throws on ToUpper, and that exception is rethrown.
            Select Case ClaveTipo.ToUpper.Trim
                Case "F"
                    Return m_TipoDAO.GetTipoComprobante(1)
                Case "CR"
                    Return m_TipoDAO.GetTipoComprobante(2)
                Case "CA"
                    Return m_TipoDAO.GetTipoComprobante(1)
                Case "R"
                    ' R is the only key that uses a dedicated DAO lookup rather than a numeric
                    ' operation type.
                    Return m_TipoDAO.GetReciboNetTipoComprobante()
                Case "P"
                    Return m_TipoDAO.GetTipoComprobante(6)
                Case "CP"
                    Return m_TipoDAO.GetTipoComprobante(5)
                Case Else
                    Return m_TipoDAO.GetTipoComprobante(1)
            End Select
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Función que obtiene un tipo de comprobante por su descripcion
    ''' </summary>
    ''' <param name="Description">Descripción a buscar</param>
    ''' <returns>Un objeto de tipo CLS_TipoComprobanteInfo</returns>
    ''' <remarks></remarks>
    Public Function GetTipoComprobanteByDescription(ByVal Description As String) As CLS_TipoComprobanteInfo
        Try
            ' The description is passed to the DAO unchanged; matching rules such as case or
            ' trimming are decided there.
            Return m_TipoDAO.GetTipoComprobanteByDescription(Description)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Retorna la lista de los tipos de comprobante
    ''' </summary>
    ''' <returns>Lista con los tipos de documentos</returns>
    ''' <remarks></remarks>
    Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)
        Return m_TipoDAO.GetTiposComprobante()
    End Function

    Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)
        ' A separate DAO query from GetTiposComprobante; which types qualify for issuing is
        ' decided by the DAO.
        Return m_TipoDAO.GetTiposComprobanteParaEmision()
    End Function

    ''' <summary>
    ''' Regresa la lista para los tipos de comprobantes en un datatable
    ''' </summary>
    ''' <returns>Datatable con los datos</returns>
    ''' <remarks></remarks>
    Public Function GetTiposComprobanteTable() As DataTable
        Return m_TipoDAO.GetTiposComprobanteTable
    End Function

    ''' <summary>
    ''' Regresa la lista para los tipos de comprobantes en un datatable
    ''' con el template de los reportes
    ''' </summary>
    ''' <returns>Datatable con los datos</returns>
    ''' <remarks></remarks>
    Public Function GetTiposComprobanteWithReportTable() As DataTable
        ' Same rows as GetTiposComprobanteTable, but from the DAO query that also carries the
        ' report template.
        Return m_TipoDAO.GetTiposComprobanteTableWhitReport
    End Function

    ''' <summary>
    ''' Funcion que guarda el layout de los reportes en la BD
    ''' </summary>
    ''' <param name="TipoInfo">Objeto con la información</param>
    ''' <param name="StreamReport">Cadena que se guarda en la BD</param>
    Public Function SaveReportLayout(TipoInfo As CLS_TipoComprobanteInfo, StreamReport As String)
        ' No return type is declared, so the DAO's result comes back as Object.
        Return m_TipoDAO.InsertReportLayout(TipoInfo, StreamReport)
    End Function

#End Region

#Region " eBook "
    ''' <summary>
    ''' Checa que la estructura del libro con el siguiente comprobante exista
    ''' </summary>
    ''' <returns>true, sí lo encuentra, si no, false</returns>
    ''' <remarks></remarks>
    Public Function CheckIfBookExists() As Boolean
        ' resp starts True and is ANDed with one of these two flags. If the book exists, True And
        ' True gives True; if it is missing, True And False gives False. The result therefore
        ' equals what ChkifBookExists returned.
        Dim Exists As Boolean = True
        Dim NotExists As Boolean = False
        Try
            Dim resp As Boolean = True
            ' Formatting with "{0}" only turns the DAO's book name into a string.
            Dim strBook As String = String.Format("{0}", CLS_TipoComprobanteDAO.BookName)
            ' The eBook object gets this instance's connection string, so the check runs against
            ' the database the DAO points to.
            Dim eBookBal As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            If eBookBal.ChkifBookExists(strBook) Then
                resp = resp And Exists
            Else
                resp = resp And NotExists
            End If
            Return resp
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Crea la estructura del libro para guardar los tipos de opracion y CFD
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateBook() As Integer
        Try
            Dim strBook As String = String.Format("{0}", CLS_TipoComprobanteDAO.BookName)
            Dim eBookBal As New eBOOK.BusinessLayer.CLS_Book
            Dim nId As Integer
            ' The book is created only when it is missing. If it already exists, nId keeps its
            ' default and the method returns 0.
            If Not eBookBal.ChkifBookExists(strBook) Then
                ' The connection used here is CONFIG.SystemConnectionString, not this instance's
                ' ConnectionString property.
                nId = MOD_Funciones.CreateBook(strBook, "Tipos de Comprobante", True, False, 370, CONFIG.SystemConnectionString)
                ' The DAO's field check runs only when creation returned a positive id.
                If nId > 0 Then
                    m_TipoDAO.CheckFields()
                End If
            End If
            Return nId
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Checa que los campos existan en el libro
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckFields() As Integer
        Try
            Dim strBook As String = String.Format("{0}", CLS_TipoComprobanteDAO.BookName)
            ' Same DAO call that CreateBook makes after creating the book; the DAO's result is
            ' returned as is.
            Return m_TipoDAO.CheckFields()
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Verifica que existan los siguientes tipos de comprobante por default
    ''' </summary>
    ''' <remarks>1.-factura, 3.- Notas de Credito, 15.- Notas de Cargo,
    ''' 4.- Recibos de Prestamo de Nomina, 2.- Recibos de Neteo con Proveedor,
    ''' 13.- Retenciones</remarks>
    Public Sub VerifyDefaultCFDTypes()
        ' The set of default types and how missing ones are added are decided by the DAO.
        m_TipoDAO.VerifyDefaultCFDTypes()
    End Sub

    ''' <summary>
    ''' Verifica que exista el tipo de comprobante para Nota de Cargo para recibos neto proveedores
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub VerifyReciboNEtCFDTypes()
        m_TipoDAO.VerifyReciboNEtCFDTypes()
    End Sub

    ''' <summary>
    ''' Verifica que el campo tenga una ayuda y que esta esté asociada al libro
    ''' </summary>
    ''' <returns>Grava la ayuda en el campo y regresa si todo sucedio correctemente</returns>
    ''' <remarks></remarks>
    Public Function VerifyHelpInFields() As Boolean
        Dim tipoOperacionBal As New CLS_TipoOperacionBAL
        ' The help id comes from CLS_TipoOperacionBAL, not from GetOrCreateTipoComprobanteHelp in
        ' this class.
        Dim helpId As Integer = tipoOperacionBal.GetOrCreateTipoOperacionHelp()
        Dim eBookBal As New eBOOK.BusinessLayer.CLS_Book
        Dim BookInfo As CLS_BookInfo = eBookBal.GetBook(BookName)
        ' Looks for the TipoOperacion field in header section "E" of the book's template. Only the
        ' first match is updated below.
        Dim TemplatesFields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "TipoOperacion", .SectionType = "E", .TemplateId = BookInfo.TemplateId})
        If IsNothing(TemplatesFields) = False AndAlso TemplatesFields.Count > 0 Then
            With TemplatesFields(0)
                .HelpId = helpId
                .Save()
            End With
        End If
        ' Returns True on every path that does not throw, including when no field matched.
        Return True
    End Function

    ''' <summary>
    ''' Adjusts three header fields of the book's template in order: TipoOperacion, CFDType and
    ''' SerieFactura. A step whose field is not found is skipped without error.
    ''' </summary>
    Public Sub ImportTypeCFD()
        Dim eBookBal As New eBOOK.BusinessLayer.CLS_Book
        Dim BookInfo As CLS_BookInfo = eBookBal.GetBook(BookName)
        Dim tipoOBal As New CLS_TipoOperacionBAL
        Try
            Dim eBookFieldBal As New CLS_Template_Fields
            eBookFieldBal.FieldName = "TipoOperacion"
            eBookFieldBal.SectionType = "E"
            eBookFieldBal.TemplateId = BookInfo.TemplateId
            Dim TemplatesFields = CLS_Template_Fields.FindBy(eBookFieldBal)
            If IsNothing(TemplatesFields) = False AndAlso TemplatesFields.Count > 0 Then
                ' The search object is replaced by the stored field, so Save writes to that
                ' existing field instead of creating a new one.
                eBookFieldBal = TemplatesFields(0)
                eBookFieldBal.BindingField = "NUM_DOC"
                ' The binding table comes from CLS_TipoOperacionBAL.GetBinding, using the stored
                ' field's Description. The field then becomes the key field of the book.
                eBookFieldBal.BindingTable = tipoOBal.GetBinding("NUM_DOC", eBookFieldBal.Description)
                eBookFieldBal.isKeyField = True
                eBookFieldBal.Save()
            End If

            ' CFDType is bound to a column of its own name and, unlike TipoOperacion, is not
            ' marked as a key field.
            Const fieldName As String = "CFDType"
            Dim eBookFieldBal1 As New CLS_Template_Fields
            eBookFieldBal1.FieldName = fieldName
            eBookFieldBal1.SectionType = "E"
            eBookFieldBal1.TemplateId = BookInfo.TemplateId
            Dim TemplatesFields1 = CLS_Template_Fields.FindBy(eBookFieldBal1)
            If IsNothing(TemplatesFields1) = False AndAlso TemplatesFields1.Count > 0 Then
                eBookFieldBal1 = TemplatesFields1(0)
                eBookFieldBal1.BindingField = fieldName
                eBookFieldBal1.BindingTable = tipoOBal.GetBinding(fieldName, eBookFieldBal1.Description)
                eBookFieldBal1.isKeyField = False
                eBookFieldBal1.Save()
            End If

            Dim SerieBal As New CLS_SerieBAL
            ' The SerieFactura field gets the help id that CLS_SerieBAL provides.
            Dim serieHelp As Integer = SerieBal.GetHelpSerie
            Dim Fichas = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "SerieFactura", .SectionType = "E", .TemplateId = BookInfo.TemplateId})
            If IsNothing(Fichas) = False AndAlso Fichas.Count > 0 Then
                With Fichas(0)
                    .HelpId = serieHelp
                    .Save()
                End With
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Inserta o actualiza un tipo de comprobante
    ''' </summary>
    ''' <param name="EntityObject">El objeto a salvar</param>
    ''' <returns>El ID del objeto insertado</returns>
    ''' <remarks></remarks>
    Public Function Save(ByVal EntityObject As CLS_TipoComprobanteInfo) As Integer
        Dim errMsg As String = ""
        Dim nId As Integer = 0
        Try
            If (Not EntityObject Is Nothing) Then
                With EntityObject
                    ' Id 0 marks a new object: it is inserted, and the id returned by the DAO is
                    ' returned. Any other Id is updated and returned unchanged, whatever Update
                    ' reports; for example, Id 7 yields 7.
                    If .Id = 0 Then
                        nId = m_TipoDAO.Insert(EntityObject)
                    Else
                        m_TipoDAO.Update(EntityObject)
                        nId = .Id
                    End If
                End With
                Return nId
            Else
                ' This throw happens inside the Try, so it is caught below. The caller sees
                ' "CLS_TipoComprobanteBAL.Save: " followed by this message.
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            ' The message goes to the console and is rethrown as a new Exception that carries only
            ' the text, with no inner exception attached.
            errMsg = String.Format("CLS_TipoComprobanteBAL.Save: {0}", ex.Message)
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try

    End Function
    ''' <summary>
    ''' Obtiene el BookStructure para crear el libro de TipoComprobante.
    ''' </summary>
    ''' <returns>El BookStructure</returns>
    ''' <remarks></remarks>
    Public Function GetTipoOperacionBookStructure() As eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim description As String = "Book para almacenar los tipos de operacion/documentos."

            Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo
            With BookInfo
                ' The book starts at folio 1 and is marked internal. LastUser comes from the
                ' global gUsuario.Login, which must already be set.
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Tipo de Operación"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Available
                .IsInternalBook = True
            End With

            ' Each block below creates a fresh CLS_Template_Fields before adding it, so the
            ' entries are separate objects. All fields sit in header section "E", stacked at
            ' Coord_Y 0, 20, 40 and so on up to 140. Their TabIndex values are 0, 2, 4, 8, 24, 12,
            ' 16, 20, so EsRetencion comes last in tab order even though it sits fifth from the
            ' top.
            Dim FieldsInfoCollection As New CLS_Template_Field_Collection
            Dim TemplateFieldBal As CLS_Template_Fields

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Descripción"
                .Documentation = "Nombre del tipo de operacion"
                .FieldName = "TypeDescription"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                .Width = 112
                .BaseField = 1
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "TipoOperacion"
                .Documentation = "Tipo de operacion definidas en Facturak"
                ' VerifyHelpInFields and ImportTypeCFD find this field by the name TipoOperacion,
                ' so renaming it breaks those lookups.
                .FieldName = "TipoOperacion"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 112
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Tipo CFD"
                .Documentation = "Tipo de CFD que debe generar la operacion"
                ' ImportTypeCFD looks this field up by name and binds it to a column called
                ' CFDType.
                .FieldName = "CFDType"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                .Width = 112
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Nombre [Reporte]"
                .Documentation = "Nombre del reporte a utilizar"
                .FieldName = "ReportName"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 8
                .Width = 300
                ' Hidden in the form, like the Report, ReportType and CFDDirection fields below.
                .Hide = True ' no mostramos el nombre del archivo
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Es Retencion"
                .Documentation = "Especifica si el tipo de documento es para retenciones"
                .FieldName = "EsRetencion"
                .FieldType = "SINO"
                .isMandatory = False
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 300
                .Hide = False
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Reporte [Archivo]"
                .Documentation = "Campo para almacenar el objeto reporte."
                .FieldName = "Report"
                .FieldType = "TEXTO"
                .isMandatory = False
                ' The largest field length in the book: 4000, against 50 and 100 for the other
                ' text fields.
                .Length = 4000
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                .Width = 112
                .Hide = True
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "Reporte [Tipo]"
                .Documentation = "Campo para almacenar el tipo de reporte Rptx|Rpt."
                .FieldName = "ReportType"
                .FieldType = "CLAVE"
                .isMandatory = False
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 16
                .Width = 112
                .Hide = True
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            TemplateFieldBal = New CLS_Template_Fields
            With TemplateFieldBal
                .Coord_X = 0
                .Coord_Y = 140
                ' Per its documentation, 0 means issuing and 1 means receiving, so new rows
                ' default to issuing. The field is also hidden and read-only.
                .DefaultValue = 0
                .Description = "CFD Direccion"
                .Documentation = "Indica si el documento se utilizará para emición de documentos o para recepción de documentos. 0 emision, 1 recepcion."
                .FieldName = "CFDDirection"
                .FieldType = "NUMERO"
                .Hide = True
                .isMandatory = False
                .Letter = "B"
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
                .ActualizaChecka = True
                FieldsInfoCollection.Add(TemplateFieldBal)
            End With

            '****************************************
            Dim TemplateBal = New eBook.BusinessLayer.CLS_Template
            With TemplateBal
                ' The template's description is the book name, and its version is the
                ' TemplateVersion constant.
                .Description = BookInfo.Name
                .Fields = FieldsInfoCollection
                .Version = TemplateVersion
            End With

            ' The structure is labelled with the assembly name taken from the project resources,
            ' along with the book, its description and the template.
            Return New eBook.BusinessLayer.CLS_BookStructure(My.Resources.AssemblyName, BookInfo, description, TemplateBal)
        Catch ex As Exception
            Dim errMsg As String = String.Format("CLS_TipoComprobanteBAL.GetTipoOperacionBookStructure: {0}", ex.Message)
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try
    End Function
    ''' <summary>
    ''' Regresa la lista of Tipos de Comprobante que cumplen con las caracteristicas del Parametro
    ''' </summary>
    ''' <param name="TipoComprobante">Parametro de Busqueda</param>
    ''' <returns>Lista</returns>
    ''' <remarks></remarks>
    Public Function FindBy(ByVal TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)
        ' Matching rules for the sample object are applied in the DAO.
        Return m_TipoDAO.FindBy(TipoComprobante)
    End Function

#End Region

    Public Sub AlterTableFieldReport()
        ' Delegates directly to the DAO; this class adds no logic.
        m_TipoDAO.AlterTableFieldReport()
    End Sub

#Region " Tab Est "
    ''' <summary>
    ''' Obtener helpid para el campo tipooperacion que consulte a nfb_tab_est
    ''' </summary>
    ''' <returns>number</returns>
    ''' <remarks></remarks>
    Public Function GetOrCreateTipoComprobanteHelp() As Integer
        Const field1 As String = "TypeDescription"
        Const Header1 As String = "TipoOperacion"
        Dim eBOOKBal = New CLS_Book
        ' GetId must return a positive id; otherwise the method returns 0 without searching for or
        ' creating any help.
        Dim eBOOKId As Integer = eBOOKBal.GetId(BookName)
        ' The header table name is looked up before the id check, so this call runs even when the
        ' book does not exist.
        Dim headerTableName As String = New eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(BookName)
        Dim helpId As Integer = 0
        If (eBOOKId > 0) Then
            Dim tabestBal As New eBook.DataLayer.CLS_HELP()
            Dim filter As New CLS_TabEstInfo With {.Description = CLS_TipoComprobanteBAL.TipoComprobanteHelpName}
            ' An existing help with this description is reused; when there are several, the first
            ' hit's Id is returned.
            Dim hits As List(Of CLS_TabEstInfo) = tabestBal.FindBy(filter)
            If Not IsNothing(hits) AndAlso hits.Count > 0 Then
                helpId = hits.Item(0).Id
            Else
                filter.Field1 = field1
                ' The help code embeds the book id; for example, a book with id 12 gives the code
                ' "AF4-12".
                filter.Code = String.Format("AF4-{0}", eBOOKId)
                filter.Header1 = Header1
                filter.TableName = headerTableName
                ' The filter object itself is inserted, with the new fields added, and the id
                ' returned by Insert becomes the help id.
                filter.Id = tabestBal.Insert(filter)
                helpId = filter.Id
            End If
        End If
        Return helpId
    End Function

#End Region

#End Region
End Class
