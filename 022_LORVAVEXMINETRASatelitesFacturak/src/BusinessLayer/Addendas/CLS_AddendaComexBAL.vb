' Describes the Comex addenda for the eBook layer. GetFieldCollectionStructure returns five
' template fields, all in section "E", and GetBookStructure places them in a template next to book
' info and returns a CLS_BookStructure for the caller's assembly name. Two hidden, optional fields
' hold the prefactura operation id and its book id. The three visible ones capture the order
' number, the currency and its exchange rate. Each call builds new objects, and errors are logged
' to the console and rethrown with a class and method prefix.
Imports LORVAVEX.MINETRA.CoreFoundation


Namespace BusinessLayer.Addendas
    Public Class CLS_AddendaComexBAL
        Public Const BookName As String = "eFact_AddendaComex"
        Public Const AddendaTypeCode As String = "Comex"


        Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection


            Try
                Dim oRet As New eBOOK.BusinessLayer.CLS_Template_Field_Collection


                Dim otmpField As eBook.BusinessLayer.CLS_Template_Fields

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                'REFERENCIA A OPERACION ID 
                With otmpField
                    ' The hidden reference fields sit at Coord_X 305, apart from the visible
                    ' fields, which all use Coord_X 5 and start again at Coord_Y 5.
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Id Operacion"
                    .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta ."
                    .FieldName = "OperacionId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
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
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Id Book Operacion"
                    .Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta ."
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

                ' The order number is NUMERO, mandatory, capped at Length 50 and drawn with Width
                ' 100.
                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Número Pedido"
                    .Documentation = "Número de Pedido a mandar para COMEX"
                    .FieldName = "nodepedido"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 100
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 25
                    ' Defaults to MXN, and Length 3 fits exactly the three-letter codes the
                    ' Documentation lists, such as USD or EUR.
                    .DefaultValue = "MXN"
                    .Description = "Moneda"
                    .Documentation = "Identificador de la moneda.(MXN:Moneda Nacional, USD:Dólar Americano, CAD:Dólar Canadiense, EUR:Euro, CHE:Franco Suizo, GBP:Libra Esterlina)"
                    .FieldName = "moneda"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 3
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 300
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' The default "1" matches the MXN default of moneda, so the two fields start
                    ' out consistent. For any other currency this value has to be changed to that
                    ' currency's rate.
                    .DefaultValue = "1"
                    .Description = "Tipo de Cambio"
                    .Documentation = "Paridad, valor de la moneda. En caso de ser peso mexicano poner valor 1"
                    .FieldName = "paridad"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                oRet.Add(otmpField)

                ' The returned order is the two hidden reference fields, then order number,
                ' currency and exchange rate, matching TabIndex 0, 0, 10, 15, 20.
                Return oRet
            Catch ex As Exception
                ' Only this prefixed message is kept, so callers get a plain Exception regardless
                ' of the original type.
                Dim sMsg As String = String.Format("CLS_AddendaComexBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the book the same way as the other addenda classes. The book info is named
        ''' BookName, with folios starting at 1, ACTIVO status and the current user's login. The
        ''' template is described by BookName and its fields come from GetFieldCollectionStructure.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim sBookDescription As String = "Book para almacenar la información de la addenda de Comex."
                'Preparo la información del book
                Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With oBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Addenda Comex"
                    .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
                End With
                'Creo el template
                Dim oTemplate As New eBook.BusinessLayer.CLS_Template
                With oTemplate
                    .Description = BookName
                    ' Errors raised while building the fields arrive here already prefixed, so the
                    ' final message carries both method labels.
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, sBookDescription, oTemplate)
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_AddendaComexBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
    End Class
End Namespace
