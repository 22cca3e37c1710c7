' Provides the payment-form and payment-method catalogs in two ways: as data tables fetched
' through CLS_CatalogosDAO, and as book structures for storing each catalog as an eBook. The two
' table getters create a new DAO on every call and keep it in the shared field before delegating.
' The two structure builders assemble a book descriptor, a two-field template stamped with
' TemplateVersion and a CLS_BookStructure. The current login from gUsuario is read while they run,
' so it must be set before either builder is called.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class CLS_CatalogosBAL
    ''' <summary>
    ''' Replaced on every table call, so it only ever holds the most recently created DAO; the
    ''' structure builders never use it.
    ''' </summary>
    Private m_CatalogosDAO As CLS_CatalogosDAO
    ''' <summary>
    ''' These names become both the book's Name and its template's Description, so the book and its
    ''' template share one identifier.
    ''' </summary>
    Public Const BookNameFormasPago As String = "eFact_FormaPago"
    Public Const BookNameMetodosPago As String = "eFact_MetodoPago"
    Public Const TemplateVersion As String = "3.6.6.8"
    Public Function GetFormasPagoTable() As DataTable
        Try
            ' Each call builds a fresh DAO rather than reusing the previous one held in the field.
            Me.m_CatalogosDAO = New CLS_CatalogosDAO

            Return Me.m_CatalogosDAO.GetFormasPagoTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetMetodosPagoTable() As DataTable
        Try
            Me.m_CatalogosDAO = New CLS_CatalogosDAO

            Return Me.m_CatalogosDAO.GetMetodosPagoTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetFormaPagoBookStructure() As CLS_BookStructure
        Try
            Dim descriptionBook As String = "Book para almacenar catalogo de Formas de Pago."
            Dim bookInfo As New CLS_BookInfo
            With bookInfo
                ' Folio numbering for a new catalog book starts at 1 for both the current and the
                ' initial folio.
                .ActualFolio = 1
                .InitialFolio = 1
                ' If gUsuario is not set, the null access here is caught below and rethrown with
                ' this method's name as a prefix.
                .LastUser = gUsuario.Login
                .Name = BookNameFormasPago
                .Description = "Catalogo Formas de Pago"
                .Status = CLS_BookInfo.eStatus.Activo
            End With
            Dim fields As New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields
            field = New CLS_Template_Fields
            With field
                ' Key field: BaseField 0, placed at the origin (0,0), first in tab order, holding
                ' up to 20 characters.
                .BaseField = 0
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Clave"
                .Documentation = "Clave de la Forma de Pago"
                .FieldName = "Clave"
                .FieldType = "CLAVE"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
            End With
            fields.Add(field)
            field = New CLS_Template_Fields
            With field
                ' Description field sits 20 units below the key and is BaseField 1; its TabIndex
                ' of 5 (above 0) makes tab order go Clave then Descripcion.
                .BaseField = 1
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Descripcion"
                .Documentation = "Descripcion de Forma de Pago"
                .FieldName = "Descripcion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 400
            End With
            fields.Add(field)
            Dim template As New CLS_Template
            With template
                .Description = bookInfo.Name
                .Fields = fields
                .Version = TemplateVersion
            End With
            ' The book structure is tagged with the assembly name taken from the project
            ' resources.
            Return New CLS_BookStructure(My.Resources.AssemblyName, bookInfo, descriptionBook, template)
        Catch ex As Exception
            ' Only the message survives: it is prefixed with the method name, written to the
            ' console and rethrown as a plain Exception, without the original exception type or
            ' inner exception.
            Dim msg As String = "eFact.GetFormaPagoBookStructure: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Mirrors GetFormaPagoBookStructure field for field; only the book name and texts differ, so
    ''' any layout change must be made in both builders.
    ''' </summary>
    Public Function GetMetodoPagoBookStructure() As CLS_BookStructure
        Try
            Dim descriptionBook As String = "Book para almacenar catalogo de Metodos de Pago."
            Dim bookInfo As New CLS_BookInfo
            With bookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = BookNameMetodosPago
                .Description = "Catalogo Metodo de Pago"
                .Status = CLS_BookInfo.eStatus.Activo
            End With
            Dim fields As New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields
            field = New CLS_Template_Fields
            With field
                .BaseField = 0
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Clave"
                .Documentation = "Clave del Metodo de Pago"
                .FieldName = "Clave"
                .FieldType = "CLAVE"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
            End With
            fields.Add(field)
            field = New CLS_Template_Fields
            With field
                .BaseField = 1
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Descripcion"
                .Documentation = "Descripcion del Metodo de Pago"
                .FieldName = "Descripcion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 400
            End With
            fields.Add(field)
            Dim template As New CLS_Template
            With template
                .Description = bookInfo.Name
                .Fields = fields
                .Version = TemplateVersion
            End With
            Return New CLS_BookStructure(My.Resources.AssemblyName, bookInfo, descriptionBook, template)
        Catch ex As Exception
            ' Same handling as the payment-form builder, with this method's name as the prefix.
            Dim msg As String = "eFact.GetMetodoPagoBookStructure: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
End Class
