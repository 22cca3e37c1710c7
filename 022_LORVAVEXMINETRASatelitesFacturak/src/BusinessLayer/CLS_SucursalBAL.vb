' Serves sucursal records and defines the "eFact_Sucursales" book that stores them. Reads go
' through a CLS_SucursalDAO instance whose connection string this class exposes and forwards.
' GetSucursalesBookStructure builds the book definition in memory: a header-section template of
' fifteen fields. VerifyCompanyHelpInFieldSucursal and AyudaZonaHoraria later attach help ids to
' the RFC and ZonaHoraria fields of an already stored template, and GetOrCreateDefaultSubset adds
' a listing over it. These three look the book up by BookName, so they only have an effect once
' the book exists.
Imports MinetraFoundation = LORVAVEX.MINETRA.CoreFoundation
Imports MinetraSatelites = LORVAVEX.MINETRA.Satelites.Facturak

Namespace BusinessLayer
    Public Class CLS_SucursalBAL
        ''' <summary>
        ''' Used as the lookup key in GetBook and GetId and as the name of the book that
        ''' GetSucursalesBookStructure builds. Changing it disconnects this class from a book
        ''' already stored under the old name.
        ''' </summary>
        Public Const BookName As String = "eFact_Sucursales"
        ''' <summary>
        ''' Created with each BAL instance. The ConnectionString property reads and writes this
        ''' DAO's value, so every Get call uses whatever connection was set on the BAL.
        ''' </summary>
        Dim m_SucursalDAO As New CLS_SucursalDAO
        ''' <summary>
        ''' Serves both as the lookup key and as the code saved in GetOrCreateDefaultSubset.
        ''' Repeated calls therefore find and update the same subset instead of adding new ones.
        ''' </summary>
        Public Const DefaultSubsetCode As String = "Subset_Sucursales"
        ''' <summary>
        ''' Stamped on the template built in GetSucursalesBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "4.2.7.7"
        ''' <summary>
        ''' Holds no value of its own; both accessors forward to m_SucursalDAO.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_SucursalDAO.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.m_SucursalDAO.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Copies the global system connection string only when the config object exists and the
        ''' string is non-empty. Otherwise the DAO keeps its own value, and callers can still assign
        ''' ConnectionString after construction.
        ''' </summary>
        Public Sub New()
            If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub


        ''' <summary>
        ''' Delegates directly to the DAO; any exception reaches the caller.
        ''' </summary>
        Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
            Try
                Return m_SucursalDAO.GetSucursal(SucursalId)
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Returns the DAO's list as is, with no filtering or copying here.
        ''' </summary>
        Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
            Try
                Return m_SucursalDAO.GetSucursales
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Points the RFC header field of the stored template at the company help. GetBook runs
        ''' before the Try; if it yields Nothing, reading TemplateId inside the Try throws and the
        ''' exception propagates. If no matching field is found, nothing is saved.
        ''' </summary>
        Public Sub VerifyCompanyHelpInFieldSucursal()
            ' Receives this instance's connection string, so the help id comes from the same
            ' database the BAL is configured for.
            Dim CompaniaBAL As New MinetraFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
            Dim HelpIdCompany As Integer = CompaniaBAL.GetHelpCompany()
            Dim BookBAL As New MinetraFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim BookInfo As MinetraFoundation.eBook.EntityObjects.CLS_BookInfo = BookBAL.GetBook(BookName)
            Dim TemplateFieldsBAL As New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Try

                ' The fresh instance acts as a query-by-example: FieldName, SectionType 'E' and
                ' TemplateId are the filter values passed to FindBy.
                TemplateFieldsBAL.FieldName = "RFC"
                TemplateFieldsBAL.SectionType = "E"c
                TemplateFieldsBAL.TemplateId = BookInfo.TemplateId
                Dim tfc As MinetraFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(TemplateFieldsBAL)
                ' Only the first match is updated. The variable is reassigned to the found record
                ' so that Save persists that record rather than the probe object.
                If Not tfc Is Nothing AndAlso tfc.Count > 0 Then
                    TemplateFieldsBAL = tfc.Item(0)
                    TemplateFieldsBAL.HelpId = HelpIdCompany
                    TemplateFieldsBAL.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Uses the same find-and-save pattern as VerifyCompanyHelpInFieldSucursal, applied to the
        ''' ZonaHoraria field with the help id from the CFDI time-zone BAL. Failures inside the Try
        ''' are rethrown as a plain Exception whose message is prefixed "AyudaZonaHoraria: ", so the
        ''' original exception type is not preserved.
        ''' </summary>
        Public Sub AyudaZonaHoraria()
            Dim bookBAL As New MinetraFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bookInfo As MinetraFoundation.eBook.EntityObjects.CLS_BookInfo
            ' Runs outside the Try, so an error from GetBook propagates without the method-name
            ' prefix.
            bookInfo = bookBAL.GetBook(BookName)
            Try
                Dim cfdiZonaHorariaBal As New MinetraSatelites.Business.CLS_CFDIZonaHorariaBAL
                Dim helpId As Integer = cfdiZonaHorariaBal.GetHelp_ZonaHoraria()
                Dim _templateFields As New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields

                _templateFields.FieldName = "ZonaHoraria"
                _templateFields.SectionType = "E"c
                _templateFields.TemplateId = bookInfo.TemplateId

                Dim tfc As MinetraFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(_templateFields)
                If Not tfc Is Nothing AndAlso tfc.Count > 0 Then
                    _templateFields = tfc.Item(0)
                    _templateFields.HelpId = helpId
                    _templateFields.Save()
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("AyudaZonaHoraria: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Builds the book, template and fields in memory only; nothing here saves them. The
        ''' assembly name is passed straight to CLS_BookStructure. Any error is written to the
        ''' console and rethrown as a plain Exception prefixed "eFact.GetSucursalesBookStructure: ".
        ''' </summary>
        Public Function GetSucursalesBookStructure(ByVal _AssemblyName As String) As MinetraFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim _bookDescription As String = "Book para almacenar los datos de la compania."

                Dim bookInfo As New MinetraFoundation.eBook.EntityObjects.CLS_BookInfo
                With bookInfo
                    ' Folio numbering starts at 1 and Status is 0. LastUser reads the global
                    ' user's login; if that object is Nothing, the resulting exception is caught
                    ' below and rethrown with the prefix.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Sucursales"
                    .Status = 0
                End With

                ' Fields are added top to bottom. All of them sit at X 0, and Y grows by 20 per
                ' field, so the fifteenth field (ZonaHoraria) lands at 20 + 14 × 20 = 300.
                ' TabIndex runs from 5 to 80 in steps of 5, except for the jump from 10 (Nombre)
                ' to 20 (Calle).
                Dim tfc As New MinetraFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                ' Unlike in VerifyCompanyHelpInFieldSucursal, no connection string is assigned to
                ' this instance before GetHelpCompany is called.
                Dim companiaBAL As New MinetraFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim tf As New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "RFC"
                    .Documentation = "Rfc de la compania"
                    .FieldName = "RFC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 20
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                    ' Sets the RFC help while building the book. VerifyCompanyHelpInFieldSucursal
                    ' applies the same help to a template that is already stored.
                    .HelpId = companiaBAL.GetHelpCompany()

                End With
                tfc.Add(tf)

                ' Each field needs a fresh instance; reusing the previous one would add the same
                ' object to the collection more than once.
                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    ' Nombre is the only field that sets BaseField.
                    .BaseField = 1
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Nombre"
                    .Documentation = "Nombre de la sucursal"
                    .FieldName = "Nombre"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 150
                End With
                tfc.Add(tf)

                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "Calle"
                    .Documentation = "Calle"
                    .FieldName = "Calle"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 80
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                    .Width = 400
                End With
                tfc.Add(tf)

                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "No. Exterior"
                    .Documentation = "Numero Exterior"
                    .FieldName = "NoExterior"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 30
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 25
                    .Width = 112
                End With
                tfc.Add(tf)
                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "No. Interior"
                    .Documentation = "Numero interior de la compañía. Ejemplo, cuando la dirección requiere indicar el piso del inmueble. Al menos debe llevar 0."
                    .FieldName = "NoInterior"
                    .FieldType = "TEXTO"
                    ' NoInterior is optional, as are Referencia, Localidad, Telefono,
                    ' LugarExpedicion and ZonaHoraria. The other nine fields are mandatory.
                    .isMandatory = False
                    .Length = 30
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                    .Width = 112
                End With
                tfc.Add(tf)

                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = "Referencia"
                    .Documentation = "Referencia para localizar más facilmente la ubicación de la sucursal. Ejemplo cuando se ubica en la esquina o enfrente de algún negocio. Debe de llevar al menos un ."
                    .FieldName = "Referencia"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 60
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 35
                    .Width = 400
                End With
                tfc.Add(tf)

                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 140
                    .Description = "Colonia"
                    .Documentation = "Colonia"
                    .FieldName = "Colonia"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 80
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                    .Width = 200
                End With
                tfc.Add(tf)


                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 160
                    .Description = "Localidad"
                    .Documentation = "Localidad donde se ubica la sucursal."
                    .FieldName = "Localidad"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 60
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 45
                    .Width = 200
                End With
                tfc.Add(tf)


                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 180
                    .Description = "Municipio"
                    .Documentation = "Municipio"
                    .FieldName = "Municipio"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 60
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 50
                    .Width = 200
                End With
                tfc.Add(tf)


                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = "Estado"
                    .Documentation = "Estado"
                    .FieldName = "Estado"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 60
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 55
                    .Width = 200
                End With
                tfc.Add(tf)

                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 220
                    .Description = "Pais"
                    .Documentation = "Pais"
                    .FieldName = "Pais"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 60
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 60
                    .Width = 200
                End With
                tfc.Add(tf)


                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 240
                    .Description = "Codigo Postal"
                    .Documentation = "Codigo Postal"
                    .FieldName = "CodigoPostal"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 65
                    .Width = 112
                End With
                tfc.Add(tf)


                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 260
                    .Description = "Telefono"
                    .Documentation = "Telefono"
                    .FieldName = "Telefono"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 20
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 70
                    .Width = 112
                End With
                tfc.Add(tf)

                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 280
                    .Description = "Lugar de Expedición"
                    .Documentation = "Lugar de Expedición"
                    .FieldName = "LugarExpedicion"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    ' At 1000, this is the largest Length in the template; every other field is at
                    ' most 300.
                    .Length = 1000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 75
                    .Width = 350
                End With
                tfc.Add(tf)

                ' Provides the same help id that AyudaZonaHoraria later writes onto an existing
                ' ZonaHoraria field.
                Dim cfdiZonaHorariaBal = New MinetraSatelites.Business.CLS_CFDIZonaHorariaBAL
                tf = New MinetraFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With tf
                    .Coord_X = 0
                    .Coord_Y = 300
                    .Description = "Zona Horaria"
                    .Documentation = "Zona Horaria"
                    .FieldName = "ZonaHoraria"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 80
                    .Width = 300
                    .HelpId = cfdiZonaHorariaBal.GetHelp_ZonaHoraria()
                End With
                tfc.Add(tf)


                ' The template's Description takes the book name ("eFact_Sucursales"), not the
                ' "Sucursales" description set on bookInfo.
                Dim book As New MinetraFoundation.eBook.BusinessLayer.CLS_Template
                With book
                    .Description = bookInfo.Name
                    .Fields = tfc
                    .Version = TemplateVersion
                End With

                ' _bookDescription is passed separately from bookInfo.Description, so the
                ' structure carries two different description texts.
                Return New MinetraFoundation.eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, bookInfo, _bookDescription, book)
            Catch ex As Exception
                Dim ErrorMessage As String = "eFact.GetSucursalesBookStructure: " & ex.Message
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function

        ''' <summary>
        ''' Delegates to the DAO with no wrapping, so exceptions reach the caller unchanged.
        ''' </summary>
        Public Function GetDocumentNumber() As Integer
            Return m_SucursalDAO.GetDocumentNumber()
        End Function

        ''' <summary>
        ''' Saves the "Subset_Sucursales" listing over the book only when GetId returns a positive
        ''' id; otherwise it returns 0 and saves nothing. When the subset already exists, its title,
        ''' permissions and button flags are overwritten on every call. The return value is whatever
        ''' subSetBAL.Save returns.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As Integer
            Dim subSetBAL As New MinetraFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim subsetInfo As MinetraFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subSetBAL.GetSubSetConfiguration(DefaultSubsetCode)
            Dim bookBal As New MinetraFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bookId As Integer = bookBal.GetId(BookName)
            If bookId > 0 Then
                ' A new info object is created only when no subset with the code exists; otherwise
                ' the loaded one is updated in place.
                If subsetInfo Is Nothing Then subsetInfo = New MinetraFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                With subsetInfo
                    .Code = DefaultSubsetCode
                    .Title = "Sucursales registradas"
                    .AllowEdit = True
                    .AllowNew = True
                    .AllowDelete = True
                    .DisplayEmailButton = False
                    .DisplayExcelButton = False
                    .DisplayPreviewButton = False
                    ' SourceId together with the eBook source type links the listing to this
                    ' book's id.
                    .SourceId = bookId
                    .SourceType = MinetraFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.eBook
                End With
                Return subSetBAL.Save(subsetInfo)
            Else
                Return 0
            End If
        End Function
    End Class
End Namespace
