' Describes the configuration book for this interface: a template of six editable header fields
' (branch id, payment conditions, payment form, payment method, ISH percentage and the name of a
' stored procedure) packed with book info into a CLS_BookStructure. GetBookStructure builds the
' book info and then calls GetFieldCollectionStructure for the template's fields, so both shared
' methods run without an instance. Both catch any failure, print it to the console and rethrow it
' as a plain Exception whose message is prefixed with the class and method name. GetDocumentId
' separately hands back the next document number from CLS_InterfazDradaLinDAO.
Option Strict On
Option Explicit On

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfazContpaqBAL
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace BusinessLayer.Interfaces
    Public Class CLS_InterfazDradaLinBAL

        ''' <summary>
        ''' Serves as both the book info Name and the template Description, so the two always match.
        ''' </summary>
        Public Const BookName As String = "InterfazDradaLinCfg"

#Region " Book Related Functions "

        ''' <summary>
        ''' Function that returns the book field collection
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try

                ' Each call builds a new collection, so callers get their own copy to change.
                ' Fields are added in tab order 0, 10, 15, 20, 25, 30, stacked in one column at X
                ' 5.
                Dim oFieldCollection As New CLS_Template_Field_Collection
                Dim oField As CLS_Template_Fields

                ' SucursalId is the only mandatory field without a DefaultValue; it and
                ' ISHPorciento, the two NUMERO fields, are the only ones given a Letter.
                oField = New CLS_Template_Fields()
                oField.Coord_X = 5
                oField.Coord_Y = 5
                oField.Description = "Id Sucursal"
                oField.Documentation = "Establece el id de la sucursal a utilizar para la interfaz."
                oField.FieldName = "SucursalId"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = "A"
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 0
                oFieldCollection.Add(oField)

                oField = New CLS_Template_Fields()
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.DefaultValue = "30 Dias"
                oField.Description = "Condiciones Pago"
                oField.Documentation = "Establece las condiciones de pago otorgadas para este cliente."
                oField.FieldName = "CondicionesPago"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 10
                oFieldCollection.Add(oField)

                oField = New CLS_Template_Fields()
                oField.Coord_X = 5
                oField.Coord_Y = 45
                oField.DefaultValue = "Pago en una sola exhibición"
                oField.Description = "Forma de Pago"
                oField.Documentation = "Establece la forma en la cual se realizará el pago de esta factura."
                oField.FieldName = "FormaPago"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 15
                oFieldCollection.Add(oField)

                oField = New CLS_Template_Fields()
                oField.Coord_X = 5
                oField.Coord_Y = 65
                oField.DefaultValue = "Efectivo"
                oField.Description = "Metodo de Pago"
                oField.Documentation = "Establece el método de pago que se utilizará para pagar esta factura."
                oField.FieldName = "MetodoPago"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 20
                oFieldCollection.Add(oField)

                ' The default "2" is kept as text even though the field type is NUMERO.
                oField = New CLS_Template_Fields()
                oField.Coord_X = 5
                oField.Coord_Y = 85
                oField.DefaultValue = "2"
                oField.Description = "ISH Porciento"
                oField.Documentation = "Establece el porcentaje de impuesto sobre hospedaje que se utilizará en esta interface."
                oField.FieldName = "ISHPorciento"
                oField.FieldType = "NUMERO"
                oField.isMandatory = True
                oField.Length = 50
                oField.Letter = "B"
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 25
                oFieldCollection.Add(oField)

                ' Placed at Y 125, a step of 40 instead of the 20 used above; it is also the only
                ' field with a Length of 250 and an explicit Width of 300, matching a longer
                ' procedure name.
                oField = New CLS_Template_Fields()
                oField.Coord_X = 5
                oField.Coord_Y = 125
                oField.DefaultValue = "usp_NavisionInterfaseFacturak"
                oField.Description = "Procedimiento [SP]"
                oField.Documentation = "Store Procedure que realiza el Proceso de Importacion de Datos Navision"
                oField.FieldName = "StoreProcedure"
                oField.FieldType = "TEXTO"
                oField.isMandatory = True
                oField.Length = 250
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"c
                oField.TabIndex = 30
                oField.Width = 300
                oFieldCollection.Add(oField)


                Return oFieldCollection

            Catch ex As Exception
                ' Only the message text is carried into the new exception; the original
                ' exception's type and stack are not.
                Dim msg As String = String.Format("CLS_InterfazDradaLinBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Function that returns the base book structure
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try

                Dim sBookDescription As String = "Book para almacenar la configuración de la interfaz con Archivos Opera Hotel Ejemplo Costa"
                'Create book info
                Dim oBookInfo As New eBook.EntityObjects.CLS_BookInfo()
                ' Folio numbering starts at 1, with ActualFolio and InitialFolio equal, and the
                ' book is created Open.
                oBookInfo.ActualFolio = 1
                oBookInfo.InitialFolio = 1
                ' Reads the login of the globally set current user; if no user object is set, the
                ' resulting exception is rewrapped by the Catch below.
                oBookInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
                oBookInfo.Name = CLS_InterfazDradaLinBAL.BookName
                oBookInfo.Description = "Interfaz Hotel Ejemplo Costa"
                oBookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Open

                ' The template reuses BookName as its Description and gets a freshly built field
                ' list.
                Dim oTemplate As New eBook.BusinessLayer.CLS_Template()
                oTemplate.Description = CLS_InterfazDradaLinBAL.BookName
                oTemplate.Fields = CLS_InterfazDradaLinBAL.GetFieldCollectionStructure()

                ' AssemblyName is passed through unchanged together with the fixed long
                ' description.
                Return New CLS_BookStructure(AssemblyName, oBookInfo, sBookDescription, oTemplate)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_InterfazDradaLinBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Obtiene el consecutivo del próximo documento a insertar
        ''' </summary>
        Public Function GetDocumentId() As Integer
            ' A new DAO is created on every call and its number is returned exactly as given, with
            ' nothing cached here.
            Dim oDAO As New CLS_InterfazDradaLinDAO
            Return oDAO.GetDocumentId()
        End Function

    End Class

End Namespace
