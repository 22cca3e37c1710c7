' Supplies two payment catalogs, forms of payment and payment methods, in two shapes: as
' DataTables read through a new CLS_CatalogosDAO on each call, and as CLS_BookStructure
' definitions that describe how each catalog is stored as a book. The two structure builders
' follow the same steps: fill a CLS_BookInfo, add a Clave field and a Descripcion field to a field
' collection, wrap them in a CLS_Template stamped with TemplateVersion, and pass all of it with
' the assembly name to CLS_BookStructure. Both builders read the global gUsuario, so it must be
' set before they are called, since its Login is recorded as the book's last user.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Public Class CLS_CatalogosBAL

    ''' <summary>
    ''' Replaced by a new instance on every table request and only read right after that assignment.
    ''' </summary>
    Private m_CatalogosDAO As CLS_CatalogosDAO

    ''' <summary>
    ''' Used as both the book's Name and its template's Description, so changing it renames both.
    ''' </summary>
    Public Const BookNameFormasPago As String = "eFact_FormaPago"
    Public Const BookNameMetodosPago As String = "eFact_MetodoPago"
    ''' <summary>
    ''' Stamped on both templates built below.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.6.8"

    Public Function GetFormasPagoTable() As DataTable

        Try
            m_CatalogosDAO = New CLS_CatalogosDAO
            Return m_CatalogosDAO.GetFormasPagoTable()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Like GetFormasPagoTable, creates its own DAO per call and returns whatever that DAO returns.
    ''' </summary>
    Public Function GetMetodosPagoTable() As DataTable

        Try
            m_CatalogosDAO = New CLS_CatalogosDAO
            Return m_CatalogosDAO.GetMetodosPagoTable()

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function GetFormaPagoBookStructure() As CLS_BookStructure

        Try
            'INICIALIZACIÓN DE DESCRIPCIÓN DEL LIBRO
            Dim strDescriptionCtlg As String = "Book para almacenar catalogo de Formas de Pago."

            'INICIALIZACIÓN DE VALORES DEL LIBRO
            Dim objBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            ' A new book starts its folio counter at 1, with the current folio equal to the
            ' initial one.
            objBookInfo.ActualFolio = 1
            objBookInfo.InitialFolio = 1
            ' If gUsuario is Nothing this throws, and the catch below reports it under this
            ' method's name.
            objBookInfo.LastUser = gUsuario.Login
            objBookInfo.Name = BookNameFormasPago
            objBookInfo.Description = "Catalogo Formas de Pago"
            objBookInfo.Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.Active

            'INICIALIZACIÓN DE CAMPOS DEL LIBRO
            Dim objFields As New CLS_Template_Field_Collection
            Dim objField As New CLS_Template_Fields

            'CLAVE
            With objField
                ' Clave is base field 0, placed at the top (Y 0) with tab index 0; Descripcion
                ' sits 20 units lower with tab index 5, so Clave comes first in tab order.
                .BaseField = 0
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Clave"
                .Documentation = "Clave de la Forma de Pago"
                .FieldName = "Clave"
                .FieldType = "CLAVE"
                .isMandatory = True
                ' Keys are capped at 20 characters, against 500 for the description; both fields
                ' are mandatory.
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
            End With
            objFields.Add(objField)

            objField = New CLS_Template_Fields
            With objField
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
            objFields.Add(objField)

            'INICIALIZACIÓN DEL TEMPLATE
            Dim objTtl As New CLS_Template
            ' The template takes the book's name as its description, so the two are matched by
            ' name.
            objTtl.Description = objBookInfo.Name
            objTtl.Fields = objFields
            objTtl.Version = TemplateVersion

            'INICIALIZACIÓN DE LA ESTRUCTURA DE CATLOGO
            Return New CLS_BookStructure(My.Resources.AssemblyName, objBookInfo, strDescriptionCtlg, objTtl)

        Catch ex As Exception
            ' Logs to the console, then throws a new exception whose message is this prefix plus
            ' the original text; for example, a missing gUsuario yields
            ' "eFact.GetFormaPagoBookStructure: " followed by the null-reference message.
            Dim strMsg As String = "eFact.GetFormaPagoBookStructure: " & ex.Message
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        End Try

    End Function

    ''' <summary>
    ''' Builds the same structure as GetFormaPagoBookStructure, differing only in the book name and
    ''' the description and documentation strings.
    ''' </summary>
    Public Function GetMetodoPagoBookStructure() As CLS_BookStructure
        Try
            'INICIALIZACIÓN DE DESCRIPCIÓN DEL LIBRO
            Dim strDescriptionCtlg As String = "Book para almacenar catalogo de Metodos de Pago."

            'INICIALIZACIÓN DE VALORES DEL LIBRO
            Dim objBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            objBookInfo.ActualFolio = 1
            objBookInfo.InitialFolio = 1
            ' Same dependency on gUsuario as the forms-of-payment builder.
            objBookInfo.LastUser = gUsuario.Login
            objBookInfo.Name = BookNameMetodosPago
            objBookInfo.Description = "Catalogo Metodo de Pago"
            objBookInfo.Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.Active

            'INICIALIZACIÓN DE CAMPOS DEL LIBRO
            Dim objFields As New CLS_Template_Field_Collection
            Dim objField As New CLS_Template_Fields

            'CLAVE
            With objField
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
            objFields.Add(objField)

            objField = New CLS_Template_Fields
            With objField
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
            objFields.Add(objField)

            'INICIALIZACIÓN DEL TEMPLATE
            Dim objTtl As New CLS_Template
            objTtl.Description = objBookInfo.Name
            objTtl.Fields = objFields
            objTtl.Version = TemplateVersion

            'INICIALIZACIÓN DE LA ESTRUCTURA DE CATLOGO
            Return New CLS_BookStructure(My.Resources.AssemblyName, objBookInfo, strDescriptionCtlg, objTtl)

        Catch ex As Exception
            ' Same console-then-rethrow handling, with this method's name as the prefix.
            Dim strMsg As String = "eFact.GetMetodoPagoBookStructure: " & ex.Message
            Console.WriteLine(strMsg)
            Throw New Exception(strMsg)
        End Try

    End Function

End Class
