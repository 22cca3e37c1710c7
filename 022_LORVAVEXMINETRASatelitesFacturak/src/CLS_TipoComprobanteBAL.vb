' Business logic for comprobante types kept in the eFact_OperType book. Most methods pass straight
' through to one CLS_TipoComprobanteDAO, which lives as long as this object and whose connection
' string is set through ConnectionString. Other methods prepare the book: check whether it exists,
' create it, describe its template fields in GetTipoOperacionBookStructure, and then attach
' bindings and help screens to those fields. Save picks insert or update by the entity's Id, and
' GetTipoComprobanteByClave turns a short letter code into a DAO type before reading.
' ActualizaReporte copies a report attachment from one section row to another.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class CLS_TipoComprobanteBAL
    ''' <summary>
    ''' The single DAO is made in the constructor and is used by every data call here, so a
    ''' connection string set on this object applies to all of them.
    ''' </summary>
    Private m_TipoDAO As CLS_TipoComprobanteDAO

    Public Sub New()
        m_TipoDAO = New CLS_TipoComprobanteDAO
    End Sub

    ''' <summary>
    ''' GetBook calls in VerifyHelpInFields and ImportTypeCFD use this name, and so do the help
    ''' lookup and the book structure. CheckIfBookExists, CreateBook and CheckFields use
    ''' CLS_TipoComprobanteDAO.BookName instead.
    ''' </summary>
    Public Const BookName As String = "eFact_OperType"
    Public Const TipoComprobanteHelpName As String = "AYUDA-TipoComprobantes"

    ''' <summary>
    ''' No backing field exists here; reads and writes go straight to the DAO, so the value lives
    ''' only in m_TipoDAO.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_TipoDAO.ConnectionString
        End Get
        Set(value As String)
            m_TipoDAO.ConnectionString = value
        End Set
    End Property


    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer) As CLS_TipoComprobanteInfo
        Return m_TipoDAO.GetTipoComprobante(TipoOperacion)
    End Function

    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo
        Return m_TipoDAO.GetTipoComprobante(TipoOperacion, Transaction)
    End Function

    ''' <summary>
    ''' The key is upper-cased and trimmed first, so " cr " becomes "CR" and selects NotaCredito.
    ''' "F", "CA" and any unrecognised key all read Factura, and "R" uses the DAO's separate
    ''' ReciboNet lookup. A Nothing key throws from ToUpper, and the Catch rethrows that exception.
    ''' </summary>
    Public Function GetTipoComprobanteByClave(ByVal ClaveTipo As String) As CLS_TipoComprobanteInfo
        Try
            Dim varClave As String = ClaveTipo.ToUpper.Trim
            Select Case varClave
                Case "F"
                    Return m_TipoDAO.GetTipoComprobante(CLS_TipoComprobanteDAO.eTipoComprobante.Factura)
                Case "CR"
                    Return m_TipoDAO.GetTipoComprobante(CLS_TipoComprobanteDAO.eTipoComprobante.NotaCredito)
                Case "CA"
                    Return m_TipoDAO.GetTipoComprobante(CLS_TipoComprobanteDAO.eTipoComprobante.Factura)
                Case "R"
                    Return m_TipoDAO.GetReciboNetTipoComprobante()
                Case "P"
                    Return m_TipoDAO.GetTipoComprobante(CLS_TipoComprobanteDAO.eTipoComprobante.NotaPago)
                Case "CP"
                    Return m_TipoDAO.GetTipoComprobante(CLS_TipoComprobanteDAO.eTipoComprobante.NotaCargo)
                Case Else
                    Return m_TipoDAO.GetTipoComprobante(CLS_TipoComprobanteDAO.eTipoComprobante.Factura)
            End Select
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetTipoComprobanteByDescription(ByVal Description As String) As CLS_TipoComprobanteInfo
        Try
            Return m_TipoDAO.GetTipoComprobanteByDescription(Description)
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)
        Return m_TipoDAO.GetTiposComprobante()
    End Function

    Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)
        Return m_TipoDAO.GetTiposComprobanteParaEmision
    End Function

    Public Function GetTiposComprobanteTable() As DataTable
        Return m_TipoDAO.GetTiposComprobanteTable()
    End Function

    Public Function GetTiposComprobanteWithReportTable() As DataTable
        Return m_TipoDAO.GetTiposComprobanteTableWhitReport
    End Function

    Public Function SaveReportLayout(TipoInfo As CLS_TipoComprobanteInfo, StreamReport As String) As Object
        Return m_TipoDAO.InsertReportLayout(TipoInfo, StreamReport)
    End Function

    ''' <summary>
    ''' Result starts True and is And-ed with True or False, so the return value is simply what
    ''' ChkifBookExists reports. The CLS_Book gets this object's connection string, which is taken
    ''' from the DAO.
    ''' </summary>
    Public Function CheckIfBookExists() As Boolean
        Dim TrueValue As Boolean = True
        Dim FalseValue As Boolean = False
        Try
            Dim Result As Boolean = TrueValue
            Dim NombreBook As String = String.Format("{0}", CLS_TipoComprobanteDAO.BookName)
            Dim DAO As New CLS_Book With {.ConnectionString = ConnectionString}
            If DAO.ChkifBookExists(NombreBook) Then
                Result = Result And TrueValue
            Else
                Result = Result And FalseValue
            End If
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The book is created only when ChkifBookExists reports it missing. Fields are checked only
    ''' when the creation result is positive, and that result is returned. When the book already
    ''' exists, execution reaches End Function without a Return, so VB returns the default 0.
    ''' </summary>
    Public Function CreateBook() As Integer
        Try
            Dim NombreBook As String = String.Format("{0}", CLS_TipoComprobanteDAO.BookName)
            Dim DAO As New CLS_Book
            If Not DAO.ChkifBookExists(NombreBook) Then

                ' Creation runs against CONFIG.SystemConnectionString, not this object's
                ' ConnectionString.
                Dim Result As Integer = MOD_Funciones.CreateBook(NombreBook, "Tipos de Comprobante", True, False, 370, CONFIG.SystemConnectionString)
                If Result > 0 Then
                    m_TipoDAO.CheckFields()
                End If
                Return Result
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The result comes entirely from the DAO's CheckFields. The book name built on the next line
    ''' plays no part in the call.
    ''' </summary>
    Public Function CheckFields() As Integer
        Try
            Dim NombreBook As String = String.Format("{0}", CLS_TipoComprobanteDAO.BookName)
            Return m_TipoDAO.CheckFields()
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Sub VerifyDefaultCFDTypes()
        m_TipoDAO.VerifyDefaultCFDTypes()
    End Sub

    Public Sub VerifyReciboNEtCFDTypes()
        m_TipoDAO.VerifyReciboNEtCFDTypes()
    End Sub

    ''' <summary>
    ''' Looks for the TipoOperacion field in the "E" section of the book's template and gives the
    ''' first match the help id from CLS_TipoOperacionBAL. If the field is not found, nothing is
    ''' saved, and True is returned in every case where no exception is thrown.
    ''' </summary>
    Public Function VerifyHelpInFields() As Boolean
        Dim BALTipo As New CLS_TipoOperacionBAL
        ' The help id is fetched, and possibly created, before the field lookup, so it is
        ' requested even when no matching field turns up.
        Dim HelpId As Integer = BALTipo.GetOrCreateTipoOperacionHelp
        Dim BALBook As New CLS_Book
        Dim EOBook As CLS_BookInfo = BALBook.GetBook(BookName)
        Dim BALTempField As New CLS_Template_Fields
        BALTempField.FieldName = "TipoOperacion"
        BALTempField.SectionType = "E"c
        BALTempField.TemplateId = EOBook.TemplateId

        Dim TempFieldCol As CLS_Template_Field_Collection =
                CLS_Template_Fields.FindBy(BALTempField)

        If TempFieldCol IsNot Nothing AndAlso TempFieldCol.Count > 0 Then
            BALTempField = TempFieldCol(0)
            BALTempField.HelpId = HelpId
            BALTempField.Save()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Configures three header fields of the book's template one after another, each found by name,
    ''' section "E" and template id. A field that is not found is skipped without error and the
    ''' later steps still run.
    ''' </summary>
    Public Sub ImportTypeCFD()
        Dim BALBook As New CLS_Book
        Dim EOBook As CLS_BookInfo = BALBook.GetBook(BookName)
        Dim BALTIpo As New CLS_TipoOperacionBAL
        Try
            Dim BALTempField As New CLS_Template_Fields
            BALTempField.FieldName = "TipoOperacion"
            BALTempField.SectionType = "E"c
            BALTempField.TemplateId = EOBook.TemplateId

            Dim TempFieldCol As CLS_Template_Field_Collection =
                    CLS_Template_Fields.FindBy(BALTempField)

            If TempFieldCol IsNot Nothing AndAlso TempFieldCol.Count > 0 Then
                BALTempField = TempFieldCol(0)
                ' TipoOperacion is bound to NUM_DOC and marked as the key field. The binding table
                ' comes from CLS_TipoOperacionBAL.GetBinding, using the field's stored
                ' Description.
                BALTempField.BindingField = "NUM_DOC"
                BALTempField.BindingTable = BALTIpo.GetBinding("NUM_DOC", BALTempField.Description)
                BALTempField.isKeyField = True
                BALTempField.Save()
            End If

            ' A fresh CLS_Template_Fields is used as the search criteria so that nothing from the
            ' saved TipoOperacion record carries over into the next FindBy.
            BALTempField = New CLS_Template_Fields
            BALTempField.FieldName = "CFDType"
            BALTempField.SectionType = "E"c
            BALTempField.TemplateId = EOBook.TemplateId

            TempFieldCol = CLS_Template_Fields.FindBy(BALTempField)

            If TempFieldCol IsNot Nothing AndAlso TempFieldCol.Count > 0 Then
                BALTempField = TempFieldCol(0)
                BALTempField.BindingField = "CFDType"
                BALTempField.BindingTable = BALTIpo.GetBinding("CFDType", BALTempField.Description)
                ' CFDType is bound with the same column name but explicitly not as a key, so
                ' TipoOperacion stays the only key field set here.
                BALTempField.isKeyField = False
                BALTempField.Save()
            End If

            Dim BALSerie As New CLS_SerieBAL
            ' SerieFactura gets the series help screen from CLS_SerieBAL. Only its HelpId changes;
            ' its binding is left as it was.
            Dim HelpId As Integer = BALSerie.GetHelpSerie
            BALTempField = New CLS_Template_Fields
            BALTempField.FieldName = "SerieFactura"
            BALTempField.SectionType = "E"c
            BALTempField.TemplateId = EOBook.TemplateId

            TempFieldCol = CLS_Template_Fields.FindBy(BALTempField)

            If TempFieldCol IsNot Nothing AndAlso TempFieldCol.Count > 0 Then
                BALTempField = TempFieldCol(0)
                BALTempField.HelpId = HelpId
                BALTempField.Save()
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' An Id of 0 means new: the return value is whatever Insert returns. Any other Id is updated
    ''' in place and returned unchanged. A Nothing entity throws inside the Try, so its message also
    ''' goes through the Catch below and gains the method prefix.
    ''' </summary>
    Public Function Save(EntityObject As CLS_TipoComprobanteInfo) As Integer
        Dim Result As Integer = 0
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        Result = m_TipoDAO.Insert(EntityObject)
                    Else
                        m_TipoDAO.Update(EntityObject)
                        Result = .Id
                    End If
                End With
                Return Result
            Else
                Throw New System.Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            ' Every failure is written to the console and rethrown as a new Exception whose
            ' message starts with "CLS_TipoComprobanteBAL.Save: ", followed by the original
            ' message.
            Dim sMsg As String = String.Format("CLS_TipoComprobanteBAL.Save: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

#Region "Book Structure"
    ''' <summary>
    ''' Builds the in-memory definition of the book only; nothing is saved here. Folios start at 1,
    ''' the book is marked internal and active, and the last user is the current global login. Eight
    ''' header fields are added, stacked at Coord_Y 0, 20 … 140. The resulting template is named
    ''' after the book and tagged with TemplateVersion.
    ''' </summary>
    Public Function GetTipoOperacionBookStructure() As CLS_BookStructure
        Try
            Dim strDesc As String = "Book para almacenar los tipos de operacion/documentos."
            Dim EOBook As New CLS_BookInfo
            Dim EOTemplate As CLS_Template

            ' CONFIGURACION DEL BOOK
            With EOBook
                .ActualFolio = 1
                .InitialFolio = 1
                ' gUsuario must already hold a logged-in user. Any exception while building,
                ' including one from this access, is reported with this method's name and
                ' rethrown.
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Tipo de Operación"
                .Status = CLS_BookInfo.eStatus.Activo
                .IsInternalBook = True
            End With

            Dim FieldsCol As New CLS_Template_Field_Collection
            Dim EOField As CLS_Template_Fields

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Descripción"
                .Documentation = "Nombre del tipo de operacion"
                .FieldName = "TypeDescription"
                .FieldType = "TEXTO"
                .isMandatory = True 'Requerido?
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
                ' BaseField is set on TypeDescription alone, and no other field in this structure
                ' sets it.
                .BaseField = 1
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "TipoOperacion"
                .Documentation = "Tipo de operacion definidas en Facturak"
                .FieldName = "TipoOperacion"
                .FieldType = "NUMERO"
                .isMandatory = True 'Requerido?
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"c
                ' Tab order differs from vertical order. By TabIndex, the fields run
                ' TypeDescription 0, TipoOperacion 2, CFDType 4, ReportName 8, Report 12,
                ' ReportType 16, CFDDirection 20, EsRetencion 24, so EsRetencion, drawn fifth, is
                ' tabbed to last.
                .TabIndex = 2
                .Width = 112
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Tipo CFD"
                .Documentation = "Tipo de CFD que debe generar la operacion"
                .FieldName = "CFDType"
                .FieldType = "NUMERO"
                .isMandatory = True 'Requerido?
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 112
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Nombre [Reporte]"
                .Documentation = "Nombre del reporte a utilizar"
                .FieldName = "ReportName"
                .FieldType = "TEXTO"
                .isMandatory = False 'Requerido?
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                .Width = 300
                .Hide = True
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Es Retencion"
                .Documentation = "Especifica si el tipo de documento es para retenciones"
                .FieldName = "EsRetencion"
                .FieldType = "SINO"
                .isMandatory = False 'Requerido?
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
                .Width = 300
                .Hide = False
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Reporte [Archivo]"
                .Documentation = "Campo para almacenar el objeto reporte."
                .FieldName = "Report"
                .FieldType = "TEXTO"
                .isMandatory = False 'Requerido?
                ' This is the widest text field in the book, at 4000 characters against 100 for
                ' ReportName and 50 for TypeDescription.
                .Length = 4000
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                .Width = 112
                .Hide = True
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "Reporte [Tipo]"
                .Documentation = "Campo para almacenar el tipo de reporte Rptx|Rpt."
                .FieldName = "ReportType"
                .FieldType = "CLAVE"
                .isMandatory = False 'Requerido?
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 16
                .Width = 112
                .Hide = True
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)


            EOField = New CLS_Template_Fields
            With EOField
                .Coord_X = 0
                .Coord_Y = 140
                ' New rows start with the DAO's Emision direction, and the field is hidden and
                ' read-only, so users cannot change it through the form.
                .DefaultValue = CLS_TipoComprobanteDAO.eDirectionType.Emision
                .Description = "CFD Direccion"
                .Documentation = "Indica si el documento se utilizará para emición de documentos o para recepción de documentos. 0 emision, 1 recepcion."
                .FieldName = "CFDDirection"
                .FieldType = "NUMERO"
                .Hide = True
                .isMandatory = False 'Requerido?
                .Letter = "B"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 112
                .ActualizaChecka = True
            End With
            FieldsCol.Add(EOField)

#Region "TEMPLATE CONFIGURATION"
            EOTemplate = New CLS_Template
            With EOTemplate
                .Description = EOBook.Name
                .Fields = FieldsCol
                .Version = TemplateVersion
            End With

#End Region

            ' The structure is tagged with the assembly name from the project resources, together
            ' with the book, its description text and the template built above.
            Return New CLS_BookStructure(My.Resources.AssemblyName, EOBook, strDesc, EOTemplate)

        Catch ex As Exception
            Dim sMsg As String = String.Format("CLS_TipoComprobanteBAL.GetTipoOperacionBookStructure: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' This string is the Version given to the template in GetTipoOperacionBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.8.3"

    Public Function FindBy(TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)
        Return m_TipoDAO.FindBy(TipoComprobante)
    End Function

    Public Sub AlterTableFieldReport()
        m_TipoDAO.AlterTableFieldReport()
    End Sub


    ''' <summary>
    ''' Returns the id of the help entry named TipoComprobanteHelpName, creating it on first use. It
    ''' returns 0 when the book id is not positive, and then no lookup or insert happens.
    ''' </summary>
    Public Function GetOrCreateTipoComprobanteHelp() As Integer
        Dim BALBook As New CLS_Book
        '------------------------------------------------------------------------
        'Obtener Book ID
        '------------------------------------------------------------------------
        Dim BookId As Integer = BALBook.GetId(CLS_TipoComprobanteBAL.BookName)

        Dim DAO As New CLS_MAESTRA
        ' The header table name is looked up before the BookId check, so it is requested even when
        ' the book is missing.
        Dim HeaderTable As String = DAO.GetHeaderTableName(CLS_TipoComprobanteBAL.BookName)

        '------------------------------------------------------------------------
        'Obtener Tabest
        '------------------------------------------------------------------------
        Dim TabestId As Integer = 0

        If BookId > 0 Then
            Dim TabestDAO As New CoreFoundation.eBOOK.DataLayer.CLS_HELP
            Dim EO As New CLS_TabEstInfo With {
                .Description = CLS_TipoComprobanteBAL.TipoComprobanteHelpName
            }

            Dim List As List(Of CLS_TabEstInfo) = TabestDAO.FindBy(EO)
            ' An existing help entry with the same description is reused, and only the first match
            ' counts. This stops repeated calls from adding duplicates.
            If List IsNot Nothing AndAlso List.Count > 0 Then
                TabestId = List(0).Id
            Else
                With EO
                    ' The new help entry shows the TypeDescription field under a TipoOperacion
                    ' header. Both names match fields defined in GetTipoOperacionBookStructure.
                    .Field1 = "TypeDescription"
                    ' The code is built from the book id: for BookId 12 it is "AF4-12".
                    .Code = String.Format("AF4-{0}", BookId)
                    .Header1 = "TipoOperacion"
                    .TableName = HeaderTable
                    ' The insert goes through CLS_TAB_EST via DirectCast, so the CLS_HELP instance
                    ' must be a CLS_TAB_EST at runtime, or an InvalidCastException is thrown. The
                    ' id returned by the insert becomes the method's result.
                    .Id = DirectCast(TabestDAO, CLS_TAB_EST).Insert(EO)
                End With
                TabestId = EO.Id
            End If
        End If

        Return TabestId
    End Function


    ''' <summary>
    ''' Replicates the file attached to one section and row (the RPT just published for a type of
    ''' comprobante) onto another one (a report of dbCONF_REPORTES): the target's attachment takes its
    ''' name and content, and is created when it has none. Nothing happens when the source has no file.
    ''' </summary>
    Public Sub ActualizaReporte(ByVal ProgramSecOrigen As String, ByVal IdSecOrigen As Integer, ByVal ProgramSecDestino As String, ByVal IdSecDestino As Integer)
        Dim FileAttachBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_FileAttach
        Dim Origen As CLS_FileAttachInfo = FileAttachBAL.GetFileAttach(ProgramSecOrigen, IdSecOrigen, True)
        ' A source with no record, a non-positive Id or no file data ends the method before the
        ' destination is read or changed.
        If Origen Is Nothing OrElse Origen.Id <= 0 OrElse Origen.FileData Is Nothing Then Exit Sub
        Dim Destino As CLS_FileAttachInfo = FileAttachBAL.GetFileAttach(ProgramSecDestino, IdSecDestino, False)
        Destino.FileName = Origen.FileName
        Destino.FileData = Origen.FileData
        Destino.ContentType = Origen.ContentType
        ' The copy is stamped with the current local time rather than the source's attach date.
        Destino.AttachDate = Now
        FileAttachBAL.Save(Destino)
    End Sub
End Class
