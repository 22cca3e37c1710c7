' Defines the Wellario addenda for the eBook layer. GetFieldCollectionStructure builds nine
' template fields, and GetBookStructure combines them with book metadata into a CLS_BookStructure
' for the assembly name it receives. Two fields are hidden, optional references to the prefactura
' operation and its book. Two read-only fields come with defaults, and the rest are mandatory
' order data. Each call creates new objects, so no objects are shared between calls, and every
' failure is written to the console and rethrown with a class and method prefix.
Imports LORVAVEX.MINETRA.CoreFoundation


Namespace BusinessLayer.Addendas
    ''' <summary>
    ''' Defines the Wellario addenda: version, operation type, order number, dates and warehouse
    ''' codes, all in section "E".
    ''' </summary>
    Public Class CLS_AddendaWellarioBAL
        ''' <summary>
        ''' Serves as both the book Name and the template Description in GetBookStructure.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaWellario"
        Public Const AddendaTypeCode As String = "Wellario"


        ''' <summary>
        ''' Fields are added in TabIndex order 0, 0, 5, 10, 15, 20, 25, 30, 35. From Version onward
        ''' Coord_Y advances by 20, from 25 to 145, in one column at Coord_X 5. Width 170 is set
        ''' only on the visible TEXTO fields; the two FECHA fields and the hidden ones leave Width
        ''' unset.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection


            Try
                Dim oRet As New eBOOK.BusinessLayer.CLS_Template_Field_Collection


                ' Reused for each field, but every block assigns a new instance first. Dropping
                ' one of those New lines would add the same object to the collection twice and let
                ' later settings overwrite earlier ones.
                Dim otmpField As eBook.BusinessLayer.CLS_Template_Fields

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                'REFERENCIA A OPERACION ID 
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Id Operacion"
                    .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                    .FieldName = "OperacionId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    ' Hidden and not mandatory. This field and OperacionBookId share TabIndex 0.
                    .Hide = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oRet.Add(otmpField)
                'REFERENCIA A OPERACION BOOK ID
                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Id BookOperacion"
                    .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                    .FieldName = "OperacionBookId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "AA"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 25
                    ' Read-only with default "1", so every Wellario entry carries version 1. Length
                    ' 4 bounds the value.
                    .DefaultValue = "1"
                    .Description = "Versión utilizada"
                    .Documentation = "Versión del XML"
                    .FieldName = "Version"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 4
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 170
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' Like Version, this field is read-only with a default, so the operation type
                    ' starts as "INVOICE". Its Length is 100 rather than 4.
                    .DefaultValue = "INVOICE"
                    .Description = "Tipo Operacion"
                    .Documentation = "Se recibiran Notas de crédito/débito solo para servicios (se excluye materiales: PMT) FA = Factura Electrónica, NC = Nota de Crédito, ND = Nota de Débito"
                    .FieldName = "TipoOperacion"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 170
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "No. Pedido"
                    .Documentation = "Numero del Pedido que soporta la Factura"
                    ' Stored as TEXTO rather than NUMERO, unlike the Comex order number, and given
                    ' no Letter.
                    .FieldName = "NoPedido"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 170
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Fecha Pedido"
                    .Documentation = "Fecha en la cual se generó esta factura."
                    .FieldName = "FechaPedido"
                    ' FECHA fields use Length 50 and no Width, and FechaEntrega below follows the
                    ' same pattern.
                    .FieldType = "FECHA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Fecha Entrega"
                    .Documentation = "Fecha en la cual se entregará el Pedido."
                    .FieldName = "FechaEntrega"
                    .FieldType = "FECHA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Bodega Destino"
                    .Documentation = "Clave de la Bodega Destino"
                    ' The destination and receiving warehouse keys are both mandatory text of up
                    ' to 100 characters.
                    .FieldName = "BodegaDestino"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 170
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Bodega Receptora"
                    .Documentation = "Clave de la Bodega Receptora"
                    .FieldName = "BodegaReceptora"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                    .Width = 170
                End With
                oRet.Add(otmpField)

                ' The caller receives the hidden references first, then Version, TipoOperacion and
                ' the five order fields.
                Return oRet
            Catch ex As Exception
                ' Only this prefixed message reaches the caller, as a plain Exception, whatever
                ' the original type was.
                Dim sMsg As String = String.Format("CLS_AddendaWellarioBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Builds book info with folios starting at 1, ACTIVO status, BookName and the current
        ''' user's login. It then builds a template whose Fields come from
        ''' GetFieldCollectionStructure, and hands both, with AssemblyName, to the CLS_BookStructure
        ''' constructor.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim sBookDescription As String = "Book para almacenar la información de la addenda de Wellario."
                'Preparo la información del book
                Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With oBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Read at call time from the global user, so the login stored depends on who
                    ' is logged in when the structure is built.
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Addenda Wellario"
                    .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
                End With
                'Creo el template
                Dim oTemplate As New eBook.BusinessLayer.CLS_Template
                With oTemplate
                    .Description = BookName
                    ' A failure here is wrapped twice. For example:
                    ' "CLS_AddendaWellarioBAL.GetBookStructure:
                    ' CLS_AddendaWellarioBAL.GetFieldCollection: <original message>".
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, sBookDescription, oTemplate)
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_AddendaWellarioBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
    End Class
End Namespace
