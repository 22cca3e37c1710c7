' Describes the Facturak-QR interface's configuration as an eBook book definition and passes
' through the interface's document id from CLS_XMLQRDAO. GetBookStructure takes the eight-field
' layout from GetFieldCollectionStructure, places it in a template described by BookName, and
' combines that template with book info of the same name into a CLS_BookStructure for the supplied
' assembly name. The shared builders hold no state and build new objects per call. Failures in
' them are logged to the console and rethrown with a method prefix, while GetDocumentId lets DAO
' errors pass unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces
Public Class CLS_XMLQRBAL
    ''' <summary>
    ''' Used as both the book info Name and the template Description, so the two always match.
    ''' </summary>
    Public Const BookName As String = "XMLQRCfg"

    ''' <summary>
    ''' Eight fields stacked at X 5, with Y rising by 20 (5 to 145) and TabIndex rising by 5 (0 to
    ''' 35). NUMERO fields take letters A to D in order, and TEXTO fields get an empty letter. A
    ''' ninth field that follows the pattern would take Y 165 and TabIndex 40.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim p_FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
            Dim p_Field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            ' Unlike the Navision layout, SucursalId and Serie get no DefaultValue here; the
            ' remaining six fields do.
            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 5
            p_Field.Description = "Id Sucursal"
            p_Field.Documentation = "Establece el id de la sucursal a utilizar para la interfaz."
            p_Field.FieldName = "SucursalId"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "A"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 0
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 25
            p_Field.Description = "Serie"
            p_Field.Documentation = "Establece la serie que se utilizará en la interfaz."
            p_Field.FieldName = "Serie"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 5
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 45
            p_Field.DefaultValue = "30 Dias"
            p_Field.Description = "Condiciones Pago"
            p_Field.Documentation = "Establece las condiciones de pago otorgadas para este cliente."
            p_Field.FieldName = "CondicionesPago"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 10
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 65
            p_Field.DefaultValue = "Pago en una sola exhibición"
            p_Field.Description = "Forma de Pago"
            p_Field.Documentation = "Establece la forma en la cual se realizará el pago de esta factura."
            p_Field.FieldName = "FormaPago"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 15
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 85
            p_Field.DefaultValue = "Efectivo"
            p_Field.Description = "Metodo de Pago"
            p_Field.Documentation = "Establece el método de pago que se utilizará para pagar esta factura."
            p_Field.FieldName = "MetodoPago"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 20
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 105
            ' Default 2 here, while the Navision layout uses 3 under the same field name.
            p_Field.DefaultValue = "2"
            p_Field.Description = "ISH Porciento"
            p_Field.Documentation = "Establece el porcentaje de impuesto sobre hospedaje que se utilizará en esta interface."
            p_Field.FieldName = "ISHPorciento"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "B"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 25
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 125
            p_Field.DefaultValue = "1"
            p_Field.Description = "Paridad"
            p_Field.Documentation = "Establece el tipo de cambio a utilizar en esta interface."
            p_Field.FieldName = "Paridad"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "C"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 30
            p_FieldCollection.Add(p_Field)

            ' IVAPorciento, with default 16 and letter D, is the one field in this layout that the
            ' Navision and Brarara layouts lack.
            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 145
            p_Field.DefaultValue = "16"
            p_Field.Description = "Porcentaje IVA"
            p_Field.Documentation = "Indica el valor del porcentaje de iva a utilizar."
            p_Field.FieldName = "IVAPorciento"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "D"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 35
            p_FieldCollection.Add(p_Field)

            Return p_FieldCollection

        Catch ex As System.Exception
            ' Only the prefixed text travels up; the caller cannot reach the original exception
            ' object.
            Dim msg As String = String.Format("CLS_XMLQRBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Builds the info with both folios at 1, Activo status and the current global user's login,
    ''' then builds the template and the book. A field-builder failure is caught here and prefixed a
    ''' second time.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            ' create the information of the book
            Dim p_Description As String = "Book para almacenar la configuración de la interfaz con XML de Hotel Ejemplo Centro"
            Dim p_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            p_BookInfo.ActualFolio = 1
            p_BookInfo.InitialFolio = 1
            ' gUsuario must be set before this runs, since its Login is read directly.
            p_BookInfo.LastUser = gUsuario.Login
            p_BookInfo.Name = BookName
            p_BookInfo.Description = "Interfaz Facturak-QR"
            p_BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

            ' Create its template
            Dim p_Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            p_Template.Description = BookName
            p_Template.Fields = GetFieldCollectionStructure()

            ' create the book
            Dim p_book As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure( _
                                                AssemblyName, _
                                                p_BookInfo, _
                                                p_Description, _
                                                p_Template)

            ' return the book
            Return p_book
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_XMLQRBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Creates a new DAO per call and returns its value unchanged, with no Try around it.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim _dao As New CLS_XMLQRDAO
        Return _dao.GetDocumentId
    End Function
End Class
End Namespace
