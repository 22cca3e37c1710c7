' Defines the storage book for this addenda type. GetFieldCollectionStructure lists the template
' fields, and GetBookStructure wraps them with book metadata into a CLS_BookStructure. Both
' functions are shared, so they can be called without an instance, and the class keeps no state.
Option Explicit On
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA

Namespace BusinessLayer.Addendas
    Public Class CLS_AddendaArcelorMittalBAL
        ''' <summary>
        ''' GetBookStructure uses this as both the book name and the template description.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaArcelorMittal"
        Public Const AddendaTypeCode = "ArcelorMittal"
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Builds the header fields (SectionType E) and the detail fields (SectionType D), stacked
        ''' 20 units apart on Coord_Y from 5 to 185, with TabIndex setting the entry order. The two
        ''' hidden identifier fields share TabIndex 0 and are optional, and every visible field is
        ''' mandatory.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try
                Dim Campos As New CLS_Template_Field_Collection
                Dim campo As CLS_Template_Fields
                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 5
                campo.Description = "Id Operacion"
                campo.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta addenda."
                campo.FieldName = "OperacionId"
                campo.FieldType = "NUMERO"
                campo.isMandatory = False
                campo.Hide = True
                campo.Length = 50
                campo.Letter = "A"
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 0
                Campos.Add(campo)
                ' Together with OperacionId, this hidden field records which pre-invoice book the
                ' addenda is tied to, as its documentation text states.
                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 25
                campo.Description = "Id Book Operacion"
                campo.Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta addenda."
                campo.FieldName = "OperacionBookId"
                campo.FieldType = "NUMERO"
                campo.isMandatory = False
                campo.Hide = True
                campo.Length = 50
                campo.Letter = "AA"
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 0
                Campos.Add(campo)


                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                ' Shares Coord_Y 25 with the hidden OperacionBookId, so only this field shows at
                ' that position.
                campo.Coord_Y = 25
                campo.DefaultValue = ""
                campo.Description = "Version:"
                campo.Documentation = "Version."
                campo.FieldName = "version"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Hide = False
                campo.Length = 100
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 10
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 45
                campo.Description = "No. Proveedor:"
                campo.Documentation = "Numero de proveedor"
                campo.FieldName = "noProveedor"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 15
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 65
                campo.Description = "Dias de Plazo:"
                campo.Documentation = "Dias de plazo"
                campo.FieldName = "plazoDias"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 20
                Campos.Add(campo)


                ' The detail section starts here; numero, Cantidad, precio and total are NUMERO
                ' fields, while material and posicion are TEXTO.
                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 85
                campo.Description = "Numero de Orden"
                campo.Documentation = "Numero de orden de compra."
                campo.FieldName = "numero"
                campo.FieldType = "NUMERO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = "B"
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 25
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 105
                campo.Description = "Material"
                campo.Documentation = "Material."
                campo.FieldName = "material"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 30
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 125
                campo.Description = "Posicion"
                campo.Documentation = "Posicion."
                campo.FieldName = "posicion"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 45
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 145
                campo.Description = "Cantidad"
                campo.Documentation = "Cantidad."
                campo.FieldName = "Cantidad"
                campo.FieldType = "NUMERO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = "D"
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 50
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 165
                campo.Description = "Precio"
                campo.Documentation = "Precio."
                campo.FieldName = "precio"
                campo.FieldType = "NUMERO"
                campo.isMandatory = True
                ' Precio is the only field limited to Length 10; the others use 50 or 100.
                campo.Length = 10
                campo.Letter = "E"
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 55
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 185
                campo.Description = "Total"
                campo.Documentation = "Total."
                campo.FieldName = "total"
                campo.FieldType = "NUMERO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = "F"
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 60
                Campos.Add(campo)


                Return Campos
            Catch ex As Exception
                Dim s = String.Format("CLS_AddendaArcelorMittal.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try
        End Function

        ''' <summary>
        ''' Builds a disabled book with both folios starting at 1 and LastUser read from
        ''' gUsuario.Login. If gUsuario is Nothing, the resulting error surfaces through the catch
        ''' below as a wrapped Exception.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try

                Dim Description As String = "Book para almacenar la información de la addenda de Arcelor Mittal."
                Dim MyBookStructure As New CLS_BookInfo
                MyBookStructure.ActualFolio = 1
                MyBookStructure.InitialFolio = 1
                MyBookStructure.LastUser = gUsuario.Login
                MyBookStructure.Name = BookName
                MyBookStructure.Description = "Addenda ArcelorMittal"
                MyBookStructure.Status = CLS_BookInfo.eStatus.Deshabilitado
                Dim MyTemplate As New CLS_Template
                MyTemplate.Description = BookName
                MyTemplate.Fields = GetFieldCollectionStructure()
                Return New CLS_BookStructure(AssemblyName, MyBookStructure, Description, MyTemplate)
            Catch ex As Exception
                ' Failures are written to the console and rethrown with the function name prefixed
                ' to the message; the original exception is not kept as the inner exception.
                Dim s = String.Format("CLS_AddendaArcelorMittal.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try
        End Function
    End Class
End Namespace
