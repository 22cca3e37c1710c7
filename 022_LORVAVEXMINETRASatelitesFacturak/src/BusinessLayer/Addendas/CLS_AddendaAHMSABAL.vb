' Fills an addenda XML template from visit data, merges it into the CFD document, and describes
' the eBook template that stores the addenda fields. ParseAddendaXml gets a data set from
' CLS_AddendaBAL and builds a table of distinct pedidos. It then fills the bracketed placeholders
' in the general part of the addenda, and finally expands the Pedidos section into one block per
' pedido. The DataSet is shared state: ParseXmlPedidos narrows its Pedidos and AddendaDetail
' tables to one pedido at a time and restores them at the end. MergeCfdAndAddenda reads the
' Addenda string that ParseAddendaXml rewrites, so calling it first merges the unfilled template.
' The shared functions GetFieldCollectionStructure and GetBookStructure only build the field
' layout and the book definition and touch no XML.
Imports System.IO
Imports System.Xml
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer.Addendas
''' <summary>
''' Holds no instance state besides two constants, so each method creates its own CLS_AddendaBAL
''' helper where it needs one.
''' </summary>
Public Class CLS_AddendaAHMSABAL
    ''' <summary>
    ''' Serves as both the book name and the template description in GetBookStructure.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaDRALANIX"
    Public Const AddendaTypeCode As String = "DRALANIX"

#Region "ADDENDAS"

    ''' <summary>
    ''' Fills the addenda in place: on success AddendaInfo.AddendaXml holds the parsed document and
    ''' AddendaInfo.Addenda holds the same document as text.
    ''' </summary>
    Public Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)
        Try
            Dim oBal As New CLS_AddendaBAL

            'Obtenemos la definición de la Tabla que contiene la definición de los campos a parsear, tambien los datos de las visitas que se ligaron a esta addenda
            Dim oData As DataSet = oBal.GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)
            ' Must run before either parse step, because ParseXmlPedidos does nothing without the
            ' Pedidos table. AddPedidosTable only creates that table when AddendaDetail has rows,
            ' so an addenda without detail rows keeps its Pedidos template node unexpanded.
            AddPedidosTable(oData)
            'Cargamos la addenda en un objeto xmlDocument para poder parsear más facilmente
            Dim oXmlAddenda As New XmlDocument()
            ' LoadXml throws on empty or malformed addenda text, and the exception reaches the
            ' caller through the catch.
            oXmlAddenda.LoadXml(AddendaInfo.Addenda)

            'Obtenemos los nodos del XML que utilizaremos para manejar los datos
            Dim nodeAddenda As XmlNode = oXmlAddenda.DocumentElement

            'Paseamos la Addenda general sin tomar en cuenta la lista de Pedidos
            Me.PaserXmlChilds(nodeAddenda, oData)

            'Parseamos los nodos que tienen a los Pedidos y los detalles de materiales
            Me.ParseXmlPedidos(nodeAddenda, oData)

            'retornamos la addenda general ya parseada
            AddendaInfo.AddendaXml = oXmlAddenda

            'Removemos el encoding del xml para que pueda ser procesada la cadena
            Dim stSourceStream As System.IO.StringWriter = New StringWriter
            ' Serialises the modified document back into the Addenda string, so the text and
            ' AddendaXml describe the same filled-in addenda.
            Dim xwSource As XmlTextWriter = New XmlTextWriter(stSourceStream)
            oXmlAddenda.WriteTo(xwSource)
            AddendaInfo.Addenda = stSourceStream.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a one-column Pedidos table holding each distinct trimmed Pedido value from
    ''' AddendaDetail, in order of first appearance. For detail rows A, A, B it holds A then B, and
    ''' null Pedido cells become an empty-string group.
    ''' </summary>
    Private Sub AddPedidosTable(ByVal ds As DataSet)
        Try
            Dim dtPedidos As New DataTable("Pedidos")
            dtPedidos.Columns.Add("Pedido", GetType(System.String))

            ' With no data set, no AddendaDetail table or no detail rows, no table is added, and
            ' ParseXmlPedidos later skips the expansion.
            If (Not ds Is Nothing) AndAlso _
            (ds.Tables.Contains("AddendaDetail")) AndAlso _
            (ds.Tables("AddendaDetail").Rows.Count > 0) Then
                For Each row As DataRow In ds.Tables("AddendaDetail").Rows
                    Dim sPedido As String = row("Pedido").ToString.Trim
                    ' Single quotes are doubled for the filter expression, so AB'1 becomes Pedido
                    ' = 'AB''1'. A table created outside a DataSet compares strings
                    ' case-insensitively by default, so values that differ only in case count as
                    ' one pedido.
                    Dim rowPedidos() As DataRow = _
                        dtPedidos.Select(String.Format("Pedido = '{0}'", sPedido.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                    If rowPedidos Is Nothing OrElse rowPedidos.Length = 0 Then
                        Dim rowNewPedido As DataRow = dtPedidos.NewRow
                        rowNewPedido("Pedido") = sPedido
                        dtPedidos.Rows.Add(rowNewPedido)
                    End If
                Next

                ' DataSet.Tables.Add throws if a Pedidos table already exists, so running this
                ' twice on the same data set fails.
                ds.Tables.Add(dtPedidos)
            End If
        Catch ex As Exception
            ' The console gets the message with the method name prefixed, and the caller gets a
            ' plain Exception carrying that same text.
            Dim sMessageException As String = String.Format("CLS_AddendaAHMSABAL.AddPedidosTable: {0}", ex.Message)
            Console.WriteLine(sMessageException)
            Throw New Exception(sMessageException)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the Pedidos element with one copy of its first child per row of the Pedidos table,
    ''' filling each copy from that pedido's data. Each copy is inserted just before the original
    ''' node, so the copies keep table order (A, B) before the template node is removed.
    ''' </summary>
    Public Sub ParseXmlPedidos(ByVal Node As XmlNode, ByVal Data As DataSet)
        Dim sTableCodeGroupedPedidos As String = "Pedidos"

        'Verificamos que existan las tablas requeridas para hacer el parseo
        If Data.Tables.Contains(sTableCodeGroupedPedidos) _
        AndAlso (Data.Tables(sTableCodeGroupedPedidos) IsNot Nothing) Then

            'Obtenemos el Nodo de Pedidos y lo clonamos en una variable auxiliar
            Dim nodePedidoCloned As XmlNode
            ' The // path searches the whole owner document, not only below Node, and only the
            ' first match is expanded.
            Dim nodePedido As XmlNode = Node.SelectSingleNode(String.Format("//{0}", "Pedidos"))
            If (nodePedido IsNot Nothing) Then
                ' The clone keeps an untouched template for every iteration. Its first child must
                ' exist, and any further children are dropped from the output when the original
                ' node is removed.
                nodePedidoCloned = nodePedido.Clone

                'Obtenemos el padre del Nodo de Pedidos
                Dim nodeParent As XmlNode = nodePedido.ParentNode

                'Clonamos la tabla de CodeGrouped y Detail y las completamos con los detalles de las visitas
                Dim dtCodeGrouped As DataTable = Data.Tables(sTableCodeGroupedPedidos)
                ' Copies are taken because the live tables are cleared and refilled for each
                ' pedido; the copies drive the loop and later restore the originals.
                Dim dtCodeGroupedCloned As DataTable = dtCodeGrouped.Copy
                Dim dtDetailCloned As DataTable = Data.Tables("AddendaDetail").Copy

                'Iteramos sobre cada renglón de la tabla de CodeGrouped y creamos un nodo de Pedidos por cada uno
                For Each rowPedido As DataRow In dtCodeGroupedCloned.Rows
                    'Completamos la tabla con los datos del renglón de CodeGrouped
                    Data.Tables(sTableCodeGroupedPedidos).Rows.Clear()
                    ' The live Pedidos table now holds only the current row, so placeholders
                    ' resolved from Data in this iteration see a single pedido.
                    Data.Tables(sTableCodeGroupedPedidos).ImportRow(rowPedido)

                    'Clonamos el nodo de Pedidos para crear el nodo actual
                    Dim nodeActualPedido As XmlNode = nodePedidoCloned.FirstChild.Clone

                    'Iteramos sobre los nodos del padre actual de los Pedidos para parsearlos
                    Me.PaserXmlChilds(nodeActualPedido, Data)

                    'Verificamos las últimas visitas y las completamos en la tabla de Detail
                    Dim sPedido As String = rowPedido("Pedido")
                    ' For detail rows with pedidos A, A, B, iteration A keeps two detail rows and
                    ' iteration B keeps one.
                    Dim rowDetailArray() As DataRow = dtDetailCloned.Select(String.Format("Pedido = '{0}'", sPedido.Replace("'", "''")), "", DataViewRowState.CurrentRows)
                    Data.Tables("AddendaDetail").Clear()
                    For Each detailRowCloned As DataRow In rowDetailArray
                        Data.Tables("AddendaDetail").ImportRow(detailRowCloned)
                    Next

                    '================================================================================================
                    'Actualizamos los Nodos para que puedan ser iterados a partir de la información
                    '================================================================================================
                    Dim oBal As New CLS_AddendaBAL
                    ' ParseXmlTable receives the narrowed AddendaDetail table and fills the
                    ' section that PaserXmlChilds skips by name.
                    oBal.ParseXmlTable(nodeActualPedido, Data, "AddendaDetail", "AddendaDetail")

                    'Agregamos el nodo actual de Pedidos al Nodo Padre de los Pedidos
                    nodeParent.InsertBefore(nodeActualPedido, nodePedido)
                Next

                'Removemos el valor inicial del Nodo Padre de los Pedidos
                nodeParent.RemoveChild(nodePedido)

                'Regresamos las tablas a su contenido original
                Data.Tables(sTableCodeGroupedPedidos).Rows.Clear()
                ' Refilling both tables from the copies leaves Data as it was on entry, with the
                ' full pedido list and every detail row, for later users of the data set.
                For Each rowPedido As DataRow In dtCodeGroupedCloned.Rows
                    Data.Tables(sTableCodeGroupedPedidos).ImportRow(rowPedido)
                Next

                Data.Tables("AddendaDetail").Rows.Clear()
                For Each rowDetail As DataRow In dtDetailCloned.Rows
                    Data.Tables("AddendaDetail").ImportRow(rowDetail)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks a node and its descendants depth-first. Any node value or attribute value containing
    ''' both [ and ] is replaced with the result of PaserStringData against Data.
    ''' </summary>
    Public Sub PaserXmlChilds(ByVal Node As XmlNode, ByVal Data As DataSet)
        Dim oAddendaBal As New CLS_AddendaBAL

        If (Not Node Is Nothing) Then
            'Revisamos si existen atributos con valores por parsear
            Dim value As String = Node.Value
            ' Element nodes have a null Value, so this branch acts on the text, CDATA and comment
            ' nodes reached by the recursion. Only the presence of both brackets is checked, so
            ' x]y[ also qualifies.
            If (Not value Is Nothing AndAlso value.Trim.Contains("[") AndAlso value.Trim.Contains("]")) Then
                Dim nuevoValor As String = oAddendaBal.PaserStringData(value, Data)
                Node.Value = nuevoValor
            End If

            'Agregamos los atributos de los valores
            If (Not Node.Attributes Is Nothing) Then
                Dim xmlAttr As XmlAttribute
                ' Attributes are edited in place while being enumerated; only their values change,
                ' never the collection itself.
                For Each xmlAttr In Node.Attributes
                    value = xmlAttr.Value
                    If (Not value Is Nothing AndAlso value.Trim.Contains("[") AndAlso value.Trim.Contains("]")) Then
                        Dim nuevoValor As String = oAddendaBal.PaserStringData(value, Data)
                        xmlAttr.Value = nuevoValor
                    End If
                Next
            End If

            'Agregamos los valores del Pedido
            Dim nodeChilds As XmlNodeList = Node.ChildNodes
            If Not nodeChilds Is Nothing AndAlso (nodeChilds.Count > 0) Then
                For Each NodeChild As XmlNode In nodeChilds
                    ' Names are compared in upper case, so details or Details are skipped as well;
                    ' these sections are filled row by row by ParseXmlPedidos and ParseXmlTable.
                    ' The check applies only to children, so a node passed in directly is parsed
                    ' even when it has one of these names.
                    If (NodeChild.Name.ToUpper <> "DETAILS" _
                    AndAlso NodeChild.Name.ToUpper <> "ORDERS" _
                    AndAlso NodeChild.Name.ToUpper <> "CAJA_TARIMAS" _
                    AndAlso NodeChild.Name.ToUpper <> "DETAILS_CODEGROUPED" _
                    AndAlso NodeChild.Name.ToUpper <> "ADDENDADETAIL" _
                    AndAlso NodeChild.Name.ToUpper <> "PEDIDOS") Then
                        PaserXmlChilds(NodeChild, Data)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the addenda XML to the CFD root, rewrites CfdInfo.CFDXML, and then adjusts the
    ''' Addenda tags by text replacement according to the CFD version. A blank addenda leaves the
    ''' CFD untouched, and a null Addenda string throws from Trim.
    ''' </summary>
    Public Sub MergeCfdAndAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal Addenda As CLS_AddendaInfo)
        Try
            'Si el string de la Addenda es vacio, entonces ya no hay nada que hacer
            If Addenda.Addenda.Trim <> String.Empty Then
                ''Ahora debemos mezclar ambos documentos
                ''Creamos el objeto y le cargamos el string que trae el CFD
                Dim oXmlCfd As New XmlDocument
                oXmlCfd.LoadXml(CfdInfo.CFDXML.Trim)

                ''Obtenemos el nodo raiz con los datos del CFD para poder hacer el Append de la Addenda
                Dim nodeCfd As XmlNode = oXmlCfd.DocumentElement

                ''Preparamos un Fragment para construir el documento de la addenda
                Dim nodeAddenda As XmlDocumentFragment = oXmlCfd.CreateDocumentFragment()
                ' A fragment lets the addenda text hold more than one top-level node; setting
                ' InnerXml throws if the text is not well-formed.
                nodeAddenda.InnerXml = Addenda.Addenda.Trim
                ' Appending a fragment moves its children into the root after every existing
                ' child.
                nodeCfd.AppendChild(nodeAddenda)

                'Removemos el encoding del xml para que pueda ser procesada la cadena
                Dim stSourceStream As System.IO.StringWriter = New StringWriter
                Dim xwSource As XmlTextWriter = New XmlTextWriter(stSourceStream)
                oXmlCfd.WriteTo(xwSource)
                ' The general configuration is a module-level value loaded once on first need; the
                ' version checks below depend on it.
                If (MOD_General.gGeneralConfig Is Nothing) Then
                    Dim oGeneralBAL As New CLS_GeneralConfigBAL
                    MOD_General.gGeneralConfig = oGeneralBAL.LoadGeneralConfiguracion()
                End If
                ' From here on the CFD is edited as text, so every pattern below must match the
                ' serializer's exact spacing and quoting.
                CfdInfo.CFDXML = stSourceStream.ToString

                ' For versions 2.0 and 2.2 the Addenda element keeps its unprefixed name and only
                ' gains xsi:schemaLocation. For any other version string, <Addenda
                ' xmlns:dralanix=…> also becomes <cfdi:Addenda xmlns:dralanix=… xsi:schemaLocation
                ' = …>.
                If CfdInfo.Version = "2.0" OrElse CfdInfo.Version = "2.2" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1""", _
                                                            "Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1"" xsi:schemaLocation = ""http://www.dralanix.example/xsd/AddendaAHM1 http://www.dralanix.example/xsd/AddendaAHM1/AddendaAHM.xsd""")

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1"" xmlns="""" ", _
                                                            "Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1"" xsi:schemaLocation = ""http://www.dralanix.example/xsd/AddendaAHM1 http://www.dralanix.example/xsd/AddendaAHM1/AddendaAHM.xsd""")
                Else
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1""", _
                                                            "cfdi:Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1"" xsi:schemaLocation = ""http://www.dralanix.example/xsd/AddendaAHM1 http://www.dralanix.example/xsd/AddendaAHM1/AddendaAHM.xsd""")

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1"" xmlns="""" ", _
                                                            "cfdi:Addenda xmlns:dralanix=""http://www.dralanix.example/xsd/AddendaAHM1"" xsi:schemaLocation = ""http://www.dralanix.example/xsd/AddendaAHM1 http://www.dralanix.example/xsd/AddendaAHM1/AddendaAHM.xsd""")

                    ' The closing tag is renamed only when an opening tag was actually rewritten,
                    ' keeping the pair balanced; the replacement applies to every </Addenda> in
                    ' the text.
                    If CfdInfo.CFDXML.Contains("<cfdi:Addenda xmlns:dralanix=") Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Addenda>", "</cfdi:Addenda>")
                    End If
                End If

                ' Every empty default-namespace declaration followed by a space is removed from
                ' the whole document, not only from the addenda.
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns="""" ", "")

                ' AndAlso binds tighter than OrElse, so this is true when the configured version
                ' is none of CFD, CFDI22, CFDI and CFDI32, or when it is CFDI33. It renames only
                ' bare <Addenda> tags that carry no attributes.
                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFD _
                AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI22 _
                AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda>", "<cfdi:Addenda>")
                End If
                ' Uses the same condition as the opening-tag check, so the tags renamed by both
                ' checks match.
                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFD _
                AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI22 _
                AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                  AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                  OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Addenda>", "</cfdi:Addenda>")
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Builds the ordered field list of the addenda template. It holds a hidden numeric
    ''' OperacionId, seven header text fields and two detail text fields, each a new
    ''' CLS_Template_Fields added to the collection.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As eBook.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim colFields As New eBook.BusinessLayer.CLS_Template_Field_Collection()

            '-------------------------------------------------------------------
            '-------------------- J: CABECERO VISITA ---------------------------
            '-------------------------------------------------------------------
            Dim oField As New eBook.BusinessLayer.CLS_Template_Fields()

            ' Header fields share X 5, with Y rising by 20 from 5 to 145 and TabIndex rising by 5
            ' from 10 to 40; OperacionId sits at TabIndex 0.
            oField.Coord_X = 5
            oField.Coord_Y = 5
            oField.Description = "Id Operacion"
            oField.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
            oField.FieldName = "OperacionId"
            oField.FieldType = "NUMERO"
            oField.isMandatory = False
            ' Only this field sets Letter and is hidden. From Tipo on, Hide is not set at all and
            ' keeps whatever CLS_Template_Fields starts with.
            oField.Hide = True
            oField.Length = 50
            oField.Letter = "A"
            oField.Read_Only = False
            oField.SectionType = "E"
            oField.TabIndex = 0
            colFields.Add(oField)


            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 25
                .DefaultValue = ""
                .Description = "Clase:"
                .Documentation = ""
                .FieldName = "Clase"
                .FieldType = "TEXTO"
                ' Every text field is mandatory except Division.
                .isMandatory = True
                .Hide = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
            End With
            colFields.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 45
                .DefaultValue = ""
                .Description = "Tipo:"
                .Documentation = ""
                .FieldName = "Tipo"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            colFields.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 65
                ' Moneda is the only field given a non-empty default value.
                .DefaultValue = "MXP"
                .Description = "Moneda:"
                .Documentation = ""
                .FieldName = "Moneda"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
            End With
            colFields.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = ""
                .Description = "Correo:"
                .Documentation = ""
                .FieldName = "Correo"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' Correo allows 100 characters, while every other field allows 50.
                .Length = 100
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
            End With
            colFields.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 105
                .DefaultValue = ""
                .Description = "Proveedor:"
                .Documentation = ""
                .FieldName = "Proveedor"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
            End With
            colFields.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 125
                .DefaultValue = ""
                .Description = "Division:"
                .Documentation = ""
                .FieldName = "Division"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
            End With
            colFields.Add(oField)

            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 145
                .DefaultValue = ""
                .Description = "Sociedad:"
                .Documentation = ""
                .FieldName = "Sociedad"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
            End With
            colFields.Add(oField)
            '----------------------------------------------------------------------------------


            '-------------------------------------------------------------------
            '-------------------------------------------------------------------
            'Pedido
            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                ' The detail fields use SectionType D and start at Y 505 and TabIndex 130, well
                ' apart from the header block. Pedido shares its name with the AddendaDetail
                ' column that AddPedidosTable groups on.
                .Coord_Y = 505
                .DefaultValue = ""
                .Description = "Pedido:"
                .Documentation = ""
                .FieldName = "Pedido"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 130
            End With
            colFields.Add(oField)

            'Recepcion
            oField = New eBook.BusinessLayer.CLS_Template_Fields()
            With oField
                .Coord_X = 5
                .Coord_Y = 525
                .DefaultValue = ""
                .Description = "Recepción:"
                .Documentation = ""
                .FieldName = "Recepcion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 135
            End With
            colFields.Add(oField)

            'Return Full
            Return colFields

        Catch ex As Exception
            ' Like the other helpers, writes the prefixed message to the console and rethrows it
            ' as a plain Exception.
            Dim sMessageException As String = String.Format("CLS_AddendaAHMSABAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(sMessageException)
            Throw New Exception(sMessageException)
        End Try
    End Function

    ''' <summary>
    ''' Assembles the book definition from BookName, a fixed description and the template from
    ''' GetFieldCollectionStructure. AssemblyName is passed to the CLS_BookStructure constructor
    ''' unchanged.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim sTemplateBookDesc As String = "Book para almacenar la información de la addenda de DRALANIX."

            Dim bookInfo As New eBook.EntityObjects.CLS_BookInfo
            With bookInfo
                .Name = BookName
                .Description = "Addenda DRALANIX"
            End With

            Dim oTemplate As New eBook.BusinessLayer.CLS_Template
            With oTemplate
                .Description = CLS_AddendaAHMSABAL.BookName
                .Fields = GetFieldCollectionStructure()
            End With

            ' Any failure in building the fields surfaces here already wrapped, and it is wrapped
            ' again with this method's prefix.
            Dim bookStructure As New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bookInfo, sTemplateBookDesc, oTemplate)

            Return bookStructure
        Catch ex As Exception
            Dim sMessageException As String = String.Format("CLS_AddendaAHMSABAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(sMessageException)
            Throw New Exception(sMessageException)
        End Try
    End Function
#End Region
End Class
End Namespace
