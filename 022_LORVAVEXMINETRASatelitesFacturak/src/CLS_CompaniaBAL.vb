' Business logic for a company-information book. Reads and saves of company data are passed to a
' CLS_CompaniaDAO that the constructor creates. The class also describes the book itself and
' maintains it. GetCompanyInfoBookStructure builds the book and its thirteen header fields. Once a
' book named BookName exists, GetHelpCompany finds or creates one help entry for it, and the
' Verify methods attach a help to six address fields of the book's template. Every book lookup
' uses the BookName constant, so the structure built here and the later lookups name the same
' book.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas

Public Class CLS_CompaniaBAL
    Inherits CLS_BookDocumentBAL

#Region "Atributos"
    ''' <summary>
    ''' Book name used both when the structure is built and when GetHelpCompany and the Verify
    ''' methods look the book up, so changing it changes which stored book they all find.
    ''' </summary>
    Public Const BookName As String = "eFact_CompanyInfo"
    Private m_CompaniaDAO As CLS_CompaniaDAO
    ''' <summary>
    ''' Stamped on the template built by GetCompanyInfoBookStructure as its Version.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.6.9"
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Kept only in the DAO, with no copy here, so what this property reads is whatever the DAO
    ''' currently holds.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_CompaniaDAO.ConnectionString
        End Get
        Set(value As String)
            m_CompaniaDAO.ConnectionString = value
        End Set
    End Property
#End Region

#Region "Constructores"
    ''' <summary>
    ''' The DAO is created here, so every delegating member, ConnectionString included, can be used
    ''' right after construction.
    ''' </summary>
    Public Sub New()
        m_CompaniaDAO = New CLS_CompaniaDAO()
    End Sub
#End Region

#Region "Métodos"
    Public Function GetCompaniaInfo() As CLS_CompaniaInfo
        Return m_CompaniaDAO.GetCompaniaInfo()
    End Function

    Public Function GetCompaniaInfoAsTable() As DataTable
        Return m_CompaniaDAO.GetCompaniaInfoAsTable()
    End Function

    Public Function GetCompaniaTableSchema() As DataTable
        Try
            Return m_CompaniaDAO.GetCompaniaTableSchema()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' An Id of 0 marks a record not yet stored, which is inserted; any other Id, negative ones
    ''' included, is sent to Update. The Integer that comes back is whatever the DAO call returns.
    ''' </summary>
    Public Function Save(CompaniaInfo As CLS_CompaniaInfo) As Integer
        If CompaniaInfo.Id = 0 Then
            Return m_CompaniaDAO.Insert(CompaniaInfo)
        Else
            Return m_CompaniaDAO.Update(CompaniaInfo)
        End If
    End Function

    ''' <summary>
    ''' Overrides the base class member by handing the call to the DAO.
    ''' </summary>
    Public Overrides Function GetDocumentNumber() As Integer
        Return m_CompaniaDAO.GetDocumentNumber()
    End Function

    ''' <summary>
    ''' Returns the Id of the company help entry, creating it on first use. If the book is not
    ''' found, or its Id is not positive, no help is searched for or created and the method returns
    ''' 0, the default value of HelpId.
    ''' </summary>
    Public Function GetHelpCompany() As Integer
        Dim HelpId As Integer
        Try
            Dim Book As New CLS_Book()
            Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
            If BookInfo IsNot Nothing AndAlso BookInfo.Id > 0 Then
                Dim Help As New CLS_HELP()
                ' The same TabEst object is first the search filter and then the record that is
                ' saved. The new entry therefore keeps the Description "AYUDA-Campany", which is
                ' what the next call's FindBy searches for, so repeated calls reuse the entry
                ' instead of creating another.
                Dim TabEst As New CLS_TabEstInfo()
                TabEst.Description = "AYUDA-Campany"
                Dim Ayudas As List(Of CLS_TabEstInfo) = Help.FindBy(TabEst)
                If Ayudas IsNot Nothing AndAlso Ayudas.Count > 0 Then
                    ' When several entries match, only the first one returned is used.
                    HelpId = Ayudas(0).Id
                Else
                    TabEst.Field1 = "RFC"
                    TabEst.Field2 = "RazonSocial"
                    ' The code is built from the book's Id, so a book with Id 7 gives "AF4-7".
                    TabEst.Code = "AF4-" & BookInfo.Id.ToString()
                    TabEst.Header1 = "RFC"
                    TabEst.Header2 = "Razon Social"
                    ' The help is bound to the book's header table, and its two fields RFC and
                    ' RazonSocial match FieldName values defined in GetCompanyInfoBookStructure.
                    TabEst.TableName = BookInfo.HeaderTableName
                    ' The returned value is whatever Help.Save gives back, and it is returned as
                    ' the help Id.
                    HelpId = Help.Save(TabEst)
                End If
            End If
            Return HelpId
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the book description in memory without saving it. It has the book record, a
    ''' description text and a template of thirteen header fields, all with SectionType "E" and all
    ''' at Coord_X 0. _AssemblyName is passed unchanged to the CLS_BookStructure constructor.
    ''' </summary>
    Public Function GetCompanyInfoBookStructure(_AssemblyName As String) As CLS_BookStructure
        Try
            Dim Campos As CLS_Template_Field_Collection
            Dim Campo As CLS_Template_Fields
            Dim Descripcion As String = "Book para almacenar los datos de la compania."
            Dim Libro As New CLS_BookInfo()
            Dim Plantilla As CLS_Template

            ' Folios start at 1, and the last user is taken from the global logged-in user's
            ' Login.
            With Libro
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                .Name = BookName
                .Description = "Compañia"
                .Status = CLS_BookInfo.eStatus.Active
            End With

            Campos = New CLS_Template_Field_Collection()

            ' The layout follows a fixed step: each field sits 20 units below the one before and
            ' its TabIndex grows by 4. Telefono, the thirteenth field, is at Coord_Y 12 × 20 = 240
            ' with TabIndex 12 × 4 = 48. A field inserted in the middle needs the later values
            ' shifted to keep this order.
            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "RFC"
                .Documentation = "Rfc de la compania"
                .FieldName = "RFC"
                .FieldType = "TEXTO"
                ' RFC is the only field given a SpecialValidation.
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .SpecialValidation = "PersonaFisica_RFC"
                .TabIndex = 0
                .Width = 112
            End With
            ' Fields are added in layout order. The RFC and RazonSocial names used by
            ' GetHelpCompany, and the Pais, Estado, Municipio, Colonia, Localidad and CodigoPostal
            ' names searched by the Verify methods, must match the FieldName values set here.
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Razon Social"
                .Documentation = "Razon Social de la compania"
                .FieldName = "RazonSocial"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                .Width = 400
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Calle"
                .Documentation = "Calle"
                .FieldName = "Calle"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 80
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                .Width = 400
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "No. Exterior"
                .Documentation = "Numero Exterior"
                .FieldName = "NoExterior"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                .Width = 112
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "No. Interior"
                .Documentation = "Numero interior de la compañía. Ejemplo, cuando la dirección requiere indicar el piso del inmueble. Al menos debe llevar 0."
                .FieldName = "NoInterior"
                .FieldType = "TEXTO"
                ' Of the thirteen fields, four are not mandatory: NoInterior, Referencia,
                ' Localidad and Telefono.
                .isMandatory = False
                .Length = 30
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                .Width = 112
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Referencia"
                .Documentation = "Referencia de la dirección. Por ejemplo si el lugar se encuentra en una esquina, etc. Al menos debe llevar un ."
                .FieldName = "Referencia"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 400
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "Colonia"
                .Documentation = "Colonia"
                .FieldName = "Colonia"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 80
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
                .Width = 200
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 140
                .Description = "Localidad"
                .Documentation = "Localidad de la dirección fiscal. Debe de llevar al menos un ."
                .FieldName = "Localidad"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 28
                .Width = 200
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 160
                .Description = "Municipio"
                .Documentation = "Municipio"
                .FieldName = "Municipio"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 32
                .Width = 200
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 180
                .Description = "Estado"
                .Documentation = "Estado"
                .FieldName = "Estado"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 36
                .Width = 200
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 200
                .Description = "Pais"
                .Documentation = "Pais"
                .FieldName = "Pais"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 200
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 220
                .Description = "Codigo Postal"
                .Documentation = "Codigo Postal"
                .FieldName = "CodigoPostal"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 10
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 44
                .Width = 112
            End With
            Campos.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Coord_X = 0
                .Coord_Y = 240
                .Description = "Telefono"
                .Documentation = "Telefono"
                .FieldName = "Telefono"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 48
                .Width = 112
            End With
            Campos.Add(Campo)

            ' The template's Description is the book name, so the template and the book share the
            ' same identifying text.
            Plantilla = New CLS_Template()
            With Plantilla
                .Description = Libro.Name
                .Fields = Campos
                .Version = TemplateVersion
            End With

            Return New CLS_BookStructure(_AssemblyName, Libro, Descripcion, Plantilla)
        Catch ex As Exception
            ' Any failure is logged to the console and rethrown as a new Exception. That exception
            ' carries only the prefixed message text and not the original exception object.
            Dim Mensaje As String = "eFact.GetCompanyInfoBookStructure: " & ex.Message
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Runs the six field-help checks one after another, in the order Pais, Estado, Municipio,
    ''' Colonia, Localidad, CodigoPostal. An exception in one of them stops the ones after it.
    ''' </summary>
    Public Sub VerifyHelpsInFieldsCCE()
        VerifyPaisesHelpInField()
        VerifyEstadoHelpInField()
        VerifyMunicipioHelpInField()
        VerifyColoniaHelpInField()
        VerifyLocalidadHelpInField()
        VerifyCPHelpInField()
    End Sub

    ''' <summary>
    ''' All six Verify methods follow the same pattern. Each looks up the book by BookName, then
    ''' searches its template for one named header field ("E" section). If the field is found, it
    ''' sets that field's HelpId from the matching helper's GetorCreateHelp and saves the field. If
    ''' no field matches, nothing is changed.
    ''' </summary>
    Public Sub VerifyPaisesHelpInField()
        ' The book lookup sits before the Try, so an exception it raises reaches the caller
        ' without passing through the catch block below.
        Dim Book As New CLS_Book()
        Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
        Dim Campo As New CLS_Template_Fields()
        Try
            Campo.FieldName = "Pais"
            Campo.SectionType = "E"c
            Campo.TemplateId = BookInfo.TemplateId
            ' The query object is built with FieldName, SectionType and TemplateId so that only
            ' this field of this book's template is searched for.
            Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Campo)
            If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                ' Only the first match is updated. The query object is replaced by the loaded
                ' field, so Save writes back the stored record with only HelpId changed.
                Campo = Campos(0)
                Campo.HelpId = New ccePais().GetorCreateHelp()
                Campo.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub VerifyEstadoHelpInField()
        Dim Book As New CLS_Book()
        Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
        Dim Campo As New CLS_Template_Fields()
        Try
            Campo.FieldName = "Estado"
            Campo.SectionType = "E"c
            Campo.TemplateId = BookInfo.TemplateId
            Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Campo)
            If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                Campo = Campos(0)
                Campo.HelpId = New cceEstado().GetorCreateHelp()
                Campo.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub VerifyMunicipioHelpInField()
        Dim Book As New CLS_Book()
        Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
        Dim Campo As New CLS_Template_Fields()
        Try
            Campo.FieldName = "Municipio"
            Campo.SectionType = "E"c
            Campo.TemplateId = BookInfo.TemplateId
            Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Campo)
            If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                Campo = Campos(0)
                Campo.HelpId = New cceMunicipio().GetorCreateHelp()
                Campo.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub VerifyColoniaHelpInField()
        Dim Book As New CLS_Book()
        Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
        Dim Campo As New CLS_Template_Fields()
        Try
            Campo.FieldName = "Colonia"
            Campo.SectionType = "E"c
            Campo.TemplateId = BookInfo.TemplateId
            Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Campo)
            If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                Campo = Campos(0)
                Campo.HelpId = New cceColonias().GetorCreateHelp()
                Campo.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub VerifyLocalidadHelpInField()
        Dim Book As New CLS_Book()
        Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
        Dim Campo As New CLS_Template_Fields()
        Try
            Campo.FieldName = "Localidad"
            Campo.SectionType = "E"c
            Campo.TemplateId = BookInfo.TemplateId
            Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Campo)
            If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                Campo = Campos(0)
                Campo.HelpId = New cceLocalidades().GetorCreateHelp()
                Campo.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub VerifyCPHelpInField()
        Dim Book As New CLS_Book()
        Dim BookInfo As CLS_BookInfo = Book.GetBook(BookName)
        Dim Campo As New CLS_Template_Fields()
        Try
            Campo.FieldName = "CodigoPostal"
            Campo.SectionType = "E"c
            Campo.TemplateId = BookInfo.TemplateId
            Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Campo)
            If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                Campo = Campos(0)
                Campo.HelpId = New cceCodigosPostales().GetorCreateHelp()
                Campo.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

End Class
