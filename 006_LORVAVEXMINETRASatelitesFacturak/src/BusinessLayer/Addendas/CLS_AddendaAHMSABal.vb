' Fills an addenda XML template with invoice data and attaches it to the CFD document. It also
' defines the book and template fields that store the addenda's captured data. ParseAddendaXml
' drives the fill: it fetches a DataSet, derives a table of distinct orders, replaces bracketed
' placeholders through PaserXmlChilds, then repeats the order section once per order with
' ParseXmlPedidos. Both parsers work on the shared DataSet, and ParseXmlPedidos narrows its tables
' while it works and restores them before returning. MergeCfdAndAddenda takes the finished addenda
' text, appends it to the CFD root and patches namespace and prefix text by string replacement.
Option Explicit On
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports System.Data.SqlClient
Imports CFDLib.Entities
Imports CFDLib.OnlineServices

Namespace BusinessLayer.Addendas
    ''' <summary>
    ''' Keeps no fields besides two constants; every helper object it needs is created locally
    ''' inside the method that uses it.
    ''' </summary>
    Public Class CLS_AddendaAHMSABAL
        ''' <summary>
        ''' GetBookStructure uses this as both the book name and the template description.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaAHMSA"
        Public Const AddendaTypeCode = "AHMSA"
        ''' <summary>
        ''' Expects AddendaInfo.Addenda to hold the template as well-formed XML. On return
        ''' AddendaInfo.AddendaXml holds the filled document and AddendaInfo.Addenda is overwritten
        ''' with its text, so a second call would start from filled output instead of the template.
        ''' </summary>
        Public Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity, _
                                   ByVal OperacionInfo As CLS_OperacionInfo, _
                                   ByVal AddendaInfo As CLS_AddendaInfo)
            Try

                Dim BAL As New CLS_AddendaBAL
                Dim ds As DataSet
                Dim xml As Xml.XmlDocument
                Dim xmlCfd As Xml.XmlNode

                'Obtener datos
                ds = BAL.GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)
                'Se crea una nueva tabla que contendrá los pedidos sin duplicados por cada documento(la tabla addendadetail contiene la misma orden de compra para diferentes CODEs)
                Me.AddPedidosTable(ds)
                xml = New Xml.XmlDocument
                xml.LoadXml(AddendaInfo.Addenda)

                xmlCfd = xml.DocumentElement

                'Parsear el nodo principal y sus hijos
                Me.PaserXmlChilds(xmlCfd, ds)

                'Parsear el nodo de pedidos y los detalles hijos
                Me.ParseXmlPedidos(xmlCfd, ds)
                AddendaInfo.AddendaXml = xml

                Dim cfdXmlAux As StringWriter = New StringWriter()
                Dim wr As XmlWriter = New XmlTextWriter(cfdXmlAux)
                xml.WriteTo(wr)
                AddendaInfo.Addenda = cfdXmlAux.ToString()

            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Builds a one-column Pedidos table holding each distinct trimmed Pedido value from
        ''' AddendaDetail, in first-seen order. Example: detail rows with Pedido 'A1', 'A1 ' and
        ''' 'B2' give two rows, 'A1' and 'B2'. When the DataSet is Nothing, lacks AddendaDetail or
        ''' has no detail rows, no table is added, and ParseXmlPedidos then exits without expanding
        ''' anything.
        ''' </summary>
        Private Sub AddPedidosTable(ds As DataSet)
            Try
                Dim dtPedidos As New DataTable("Pedidos")
                dtPedidos.Columns.Add("Pedido", GetType(String))
                If ds IsNot Nothing AndAlso ds.Tables.Contains("AddendaDetail") AndAlso ds.Tables("AddendaDetail").Rows.Count > 0 Then
                    For Each drOrigen As DataRow In ds.Tables("AddendaDetail").Rows
                        Dim StrPedido As String = drOrigen("Pedido").ToString.Trim
                        ' Single quotes are doubled so that an order value containing an
                        ' apostrophe stays a valid literal in the Select filter.
                        Dim drPedidos As DataRow() = dtPedidos.Select(String.Format("Pedido = '{0}'", StrPedido.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                        If drPedidos Is Nothing OrElse drPedidos.Length = 0 Then
                            Dim drPedido As DataRow = dtPedidos.NewRow()
                            drPedido("Pedido") = StrPedido
                            dtPedidos.Rows.Add(drPedido)
                        End If
                    Next
                    ' Adding throws if the DataSet already holds a Pedidos table, and the catch
                    ' below rewraps that error, so this runs once per DataSet.
                    ds.Tables.Add(dtPedidos)
                Else
                End If
            Catch ex As Exception

                Dim s = String.Format("CLS_AddendaAHMSABAL.AddPedidosTable: {0}", ex.Message)
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try
        End Sub
        ''' <summary>
        ''' Replaces the template's Pedidos element with one filled copy of its first child per row
        ''' of the Pedidos table, in table order. Example: orders 'A1' and 'B2' give two sibling
        ''' copies where Pedidos stood. Requires AddendaDetail whenever Pedidos exists, which
        ''' AddPedidosTable ensures.
        ''' </summary>
        Public Sub ParseXmlPedidos(ByVal Node As System.Xml.XmlNode, ByVal Data As DataSet)
            Dim dt As DataTable
            Dim strTableName As String = "Pedidos"
            Dim xmlField As Xml.XmlNode
            Dim xmlParent As Xml.XmlNode
            Dim xmlAux As Xml.XmlNode
            If Not (Data.Tables.Contains("Pedidos") AndAlso Data.Tables(strTableName) IsNot Nothing) Then
                Exit Sub
            End If
            ' The // path searches the whole owning document, not only below Node, and takes the
            ' first Pedidos element found.
            xmlField = Node.SelectSingleNode(String.Format("//{0}", "Pedidos"))
            If xmlField Is Nothing Then
                Exit Sub
            End If
            ' The clone keeps the template untouched, so each order fills a fresh copy and values
            ' from one order never carry into the next.
            Dim ClonedField As Xml.XmlNode = xmlField.Clone
            xmlParent = xmlField.ParentNode
            ' Full copies of both tables are saved because the live tables are narrowed to one
            ' order on each pass and rebuilt from these copies at the end.
            dt = Data.Tables(strTableName).Copy
            Dim dtDetail As DataTable = Data.Tables("AddendaDetail").Copy
            For Each dr As DataRow In dt.Rows
                ' The live Pedidos table is cut to this single row before the fill, so any lookup
                ' of Pedidos in the DataSet during this pass finds only the current order.
                Data.Tables(strTableName).Rows.Clear()
                Data.Tables(strTableName).ImportRow(dr)
                ' Only the first child is repeated; any other children of Pedidos disappear when
                ' the template is removed after the loop.
                xmlAux = ClonedField.FirstChild.Clone
                PaserXmlChilds(xmlAux, Data)

                Dim orden As String = CStr(dr("Pedido"))
                Dim drsDetail As DataRow() = dtDetail.Select(String.Format("Pedido = '{0}'", orden.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                Data.Tables("AddendaDetail").Clear()
                For Each drDetail As DataRow In drsDetail
                    Data.Tables("AddendaDetail").ImportRow(drDetail)
                Next

                Dim BAL As CLS_AddendaBAL = New CLS_AddendaBAL
                ' Fills the copy's table-driven part from AddendaDetail, which at this point holds
                ' only this order's rows.
                BAL.ParseXmlTable(xmlAux, Data, "AddendaDetail", "AddendaDetail")

                ' Inserting before the template keeps the copies in table order at the template's
                ' position; the template is removed only after the loop because it is the anchor
                ' for every insert.
                xmlParent.InsertBefore(xmlAux, xmlField)
            Next
            xmlParent.RemoveChild(xmlField)
            '----Actualiza los datasets-----------------
            Data.Tables(strTableName).Rows.Clear()
            For Each dr As DataRow In dt.Rows
                Data.Tables(strTableName).ImportRow(dr)
            Next

            Data.Tables("AddendaDetail").Rows.Clear()
            For Each dr As DataRow In dtDetail.Rows
                Data.Tables("AddendaDetail").ImportRow(dr)
            Next
        End Sub
        ''' <summary>
        ''' Walks Node and its descendants depth first and swaps any node or attribute value
        ''' containing both '[' and ']' for the text PaserStringData returns for the shared DataSet.
        ''' Values lacking either bracket pass through unchanged.
        ''' </summary>
        Public Sub PaserXmlChilds(Node As System.Xml.XmlNode, Data As DataSet)
            Dim BAL As CLS_AddendaBAL = New CLS_AddendaBAL
            If Node Is Nothing Then
                Exit Sub
            End If

            Dim value As String
            value = Node.Value
            ' Element nodes have a Nothing Value, so for elements the substitution happens on
            ' their text children, which the recursion below reaches.
            If value IsNot Nothing AndAlso value.Trim.Contains("[") AndAlso value.Trim.Contains("]") Then
                Dim BalValue As String = BAL.PaserStringData(value, Data)
                Node.Value = BalValue
            End If
            If Node.Attributes IsNot Nothing Then
                For Each xmlAttr As Xml.XmlAttribute In Node.Attributes
                    value = xmlAttr.Value
                    If value IsNot Nothing AndAlso value.Trim.Contains("[") AndAlso value.Trim.Contains("]") Then
                        Dim BalValue As String = BAL.PaserStringData(value, Data)
                        xmlAttr.Value = BalValue
                    End If
                Next
            End If

            Dim xmlChilds As XmlNodeList = Node.ChildNodes
            If xmlChilds Is Nothing Then
                Exit Sub
            End If
            If xmlChilds.Count > 0 Then
                For Each chieldNode As Xml.XmlNode In xmlChilds
                    ' Children named DETAILS, ORDERS, CAJA_TARIMAS, DETAILS_CODEGROUPED,
                    ' ADDENDADETAIL or PEDIDOS, compared case-insensitively through ToUpper, are
                    ' not descended into; PEDIDOS is filled by ParseXmlPedidos.
                    If chieldNode.Name.ToUpper <> "DETAILS" AndAlso
                        chieldNode.Name.ToUpper <> "ORDERS" AndAlso
                        chieldNode.Name.ToUpper <> "CAJA_TARIMAS" AndAlso
                        chieldNode.Name.ToUpper <> "DETAILS_CODEGROUPED" AndAlso
                        chieldNode.Name.ToUpper <> "ADDENDADETAIL" AndAlso
                        chieldNode.Name.ToUpper <> "PEDIDOS" Then
                        PaserXmlChilds(chieldNode, Data)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Appends the addenda as the last child of the CFD root and writes the result back to
        ''' CfdInfo.CFDXML; an addenda that is blank after trimming leaves the CFD untouched. The
        ''' fixes below edit the serialized string, so they depend on the exact text the writer
        ''' produces for the Addenda tags.
        ''' </summary>
        Public Sub MergeCfdAndAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal Addenda As CLS_AddendaInfo)
            Try

                If Addenda.Addenda.Trim() <> String.Empty Then
                    Dim xml As Xml.XmlDocument
                    Dim xmlFrag As Xml.XmlDocumentFragment
                    xml = New Xml.XmlDocument
                    xml.LoadXml(CfdInfo.CFDXML.Trim())
                    Dim xmlCfd As Xml.XmlNode = xml.DocumentElement
                    xmlFrag = xml.CreateDocumentFragment()

                    ' Elements parsed here without a namespace are written with xmlns="" when
                    ' placed under a root that declares a default namespace; the replacements
                    ' below strip those declarations.
                    xmlFrag.InnerXml = Addenda.Addenda.Trim()
                    xmlCfd.AppendChild(xmlFrag)

                    Dim cfdXmlAux As StringWriter = New StringWriter()
                    Dim wr As XmlWriter = New XmlTextWriter(cfdXmlAux)
                    xml.WriteTo(wr)

                    ' Loads the general configuration on first use; its CFD version decides below
                    ' whether plain Addenda tags get the cfdi prefix.
                    If gGeneralConfig Is Nothing Then
                        Dim Bal As New CLS_GeneralConfigBAL
                        gGeneralConfig = Bal.LoadGeneralConfiguracion()
                    End If


                    CfdInfo.CFDXML = cfdXmlAux.ToString()

                    ' For these two versions the start tag only gains a schemaLocation attribute;
                    ' for the others it is also renamed with the cfdi prefix. The added attribute
                    ' uses the xsi prefix, which must be declared on an enclosing element for the
                    ' text to stay well-formed XML.
                    If CfdInfo.Version = CFDVersion.V20 OrElse CfdInfo.Version = CFDVersion.V22 Then

                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1""",
                                                                "Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1"" " +
                                                                "xsi:schemaLocation = ""http://www.ahmsa.com/xsd/AddendaAHM1 http://www.ahmsa.com/xsd/AddendaAHM1/AddendaAHM.xsd""")

                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1"" xmlns=""""",
                                                                "Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1"" " +
                                                                "xsi:schemaLocation = ""http://www.ahmsa.com/xsd/AddendaAHM1 http://www.ahmsa.com/xsd/AddendaAHM1/AddendaAHM.xsd""")
                    Else

                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1""",
                                                                "cfdi:Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1"" " +
                                                                "xsi:schemaLocation = ""http://www.ahmsa.com/xsd/AddendaAHM1 http://www.ahmsa.com/xsd/AddendaAHM1/AddendaAHM.xsd""")

                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1"" xmlns=""""",
                                                                "cfdi:Addenda xmlns:ahmsa=""http://www.ahmsa.com/xsd/AddendaAHM1"" " +
                                                                "xsi:schemaLocation = ""http://www.ahmsa.com/xsd/AddendaAHM1 http://www.ahmsa.com/xsd/AddendaAHM1/AddendaAHM.xsd""")
                    End If

                    ' Removes every empty default-namespace declaration in the document, including
                    ' those on the addenda's child elements.
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns=""""", "")
                    ' Only bare <Addenda> tags without attributes are matched here, and they get
                    ' the cfdi prefix only under one of the four CFDI versions listed.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda>", "<cfdi:Addenda>")
                    End If
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI OrElse
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse
                        gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Addenda>", "</cfdi:Addenda>")
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Returns the template fields for this book. The header fields (SectionType E) are stacked
        ''' 20 units apart from Coord_Y 5 to 145, and the detail fields Pedido and Recepcion
        ''' (SectionType D) sit at 505 and 525. TabIndex rises through the list. OperacionId is
        ''' hidden and optional, and every visible header field except Division is mandatory.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try
                Dim Campos As New CLS_Template_Field_Collection
                Dim campo As CLS_Template_Fields
                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 5
                campo.Description = "Id Operacion"
                campo.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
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

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 25
                campo.DefaultValue = ""
                campo.Description = "Clase:"
                campo.Documentation = ""
                campo.FieldName = "Clase"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Hide = False
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 10

                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 45
                campo.DefaultValue = ""
                campo.Description = "Tipo:"
                campo.Documentation = ""
                campo.FieldName = "Tipo"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 15
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 65
                ' Moneda is the only field given a non-empty default value.
                campo.DefaultValue = "MXP"
                campo.Description = "Moneda:"
                campo.Documentation = ""
                campo.FieldName = "Moneda"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 20
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 85
                campo.DefaultValue = ""
                campo.Description = "Correo:"
                campo.Documentation = ""
                campo.FieldName = "Correo"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 100
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 25
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 105
                campo.DefaultValue = ""
                campo.Description = "Proveedor:"
                campo.Documentation = ""
                campo.FieldName = "Proveedor"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 30
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 125
                campo.DefaultValue = ""
                campo.Description = "Division:"
                campo.Documentation = ""
                campo.FieldName = "Division"
                campo.FieldType = "TEXTO"
                campo.isMandatory = False
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 35
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 145
                campo.DefaultValue = ""
                campo.Description = "Sociedad:"
                campo.Documentation = ""
                campo.FieldName = "Sociedad"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "E"
                campo.TabIndex = 40
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 505
                campo.DefaultValue = ""
                campo.Description = "Pedido:"
                campo.Documentation = ""
                ' Has the same name as the AddendaDetail column that AddPedidosTable and
                ' ParseXmlPedidos group and filter by.
                campo.FieldName = "Pedido"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 130
                Campos.Add(campo)

                campo = New CLS_Template_Fields
                campo.Coord_X = 5
                campo.Coord_Y = 525
                campo.DefaultValue = ""
                campo.Description = "Recepción:"
                campo.Documentation = ""
                campo.FieldName = "Recepcion"
                campo.FieldType = "TEXTO"
                campo.isMandatory = True
                campo.Length = 50
                campo.Letter = ""
                campo.Read_Only = False
                campo.SectionType = "D"
                campo.TabIndex = 135
                Campos.Add(campo)

                Return Campos
            Catch ex As Exception
                Dim s = String.Format("CLS_AddendaAHMSABAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try
        End Function

        ''' <summary>
        ''' Wraps the book info and a template built from GetFieldCollectionStructure for the named
        ''' assembly; BookName serves as both book name and template description. Folios, last user
        ''' and status are left at CLS_BookInfo's defaults.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try

                Dim Description As String = "Book para almacenar la información de la addenda de AHMSA."
                Dim MyBookStructure As New CLS_BookInfo
                MyBookStructure.Name = BookName
                MyBookStructure.Description = "Addenda AHMSA"
                Dim MyTemplate As New CLS_Template
                MyTemplate.Description = BookName
                MyTemplate.Fields = GetFieldCollectionStructure()
                Return New CLS_BookStructure(AssemblyName, MyBookStructure, Description, MyTemplate)
            Catch ex As Exception
                Dim s = String.Format("CLS_AddendaAHMSABAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(s)
                Throw New Exception(s)
            End Try
        End Function
    End Class
End Namespace
