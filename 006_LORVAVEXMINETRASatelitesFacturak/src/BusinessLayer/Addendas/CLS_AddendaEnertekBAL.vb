' Adjusts addenda handling for Enertek on top of CLS_AddendaBAL. MergeCfdAndAddenda runs the base
' merge and then adds a schema location to the ecfd namespace declaration in the CFD XML.
' ParseAddendaXml loads the addenda configuration XML and fills it from the data set returned by
' GetDataForAddenda. It then stores the result on the addenda both as a document and as a string.
Imports System.Data.SqlClient
Imports CFDLib.Entities
Imports CFDLib.Business
Imports CFDLib.Utils
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Addendas
Partial Public Class CLS_AddendaEnertekBAL
    Inherits CLS_AddendaBAL

    Public Const AddendaTypeCode = "Enertek"

    Public Overrides Sub MergeCfdAndAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal Addenda As CLS_AddendaInfo)
        MyBase.MergeCfdAndAddenda(CfdInfo, Addenda)

        ' This is a literal text replace. Every exact match of the declaration gains the
        ' xsi:schemaLocation attribute, and if the text differs in quoting, spacing or order,
        ' nothing changes.
        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:ecfd=""http://www.southconsulting.com/schemas/strict""", "xmlns:ecfd=""http://www.southconsulting.com/schemas/strict"" xsi:schemaLocation=""http://www.southconsulting.com/schemas/strict http://www.southconsulting.com/schemas/strict/ecfd.xsd""")
    End Sub

    Public Overrides Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)
        Try
            Dim DataSource As DataSet
            Dim AddendaXml As XmlDocument
            Dim Node As XmlNode

            DataSource = GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)
            AddendaXml = New XmlDocument
            Try
                ' The configuration comes from AddendaInfo.Addenda. If loading fails, the thrown
                ' message includes the raw configuration text.
                AddendaXml.LoadXml(AddendaInfo.Addenda)
            Catch ex As Exception
                Throw New Exception(String.Format("No pudo cargarse el archivo de configuracion. {0}El error: {1}{0}La configuracion: {2}", vbCrLf, ex.Message, AddendaInfo.Addenda))
            End Try

            Node = AddendaXml.DocumentElement
            ' The root element goes first to PaserXmlChilds and then to ParseXmlTable once per
            ' listed name pair, in this order.
            PaserXmlChilds(Node, DataSource)
            ParseXmlTable(Node, DataSource, "ORDERS", "Orders")
            ParseXmlTable(Node, DataSource, "DETAILS_CODEGROUPED", "Details_CodeGrouped")
            ParseXmlTable(Node, DataSource, "DETAILS", "Details")
            ParseXmlTable(Node, DataSource, "DETAILS", "Details")
            ParseXmlTable(Node, DataSource, "AddendaDetail", "AddendaDetail")

            ' Both the document and the Addenda string are replaced only after every parsing pass
            ' has succeeded, so a failure leaves the original Addenda text unchanged.
            AddendaInfo.AddendaXml = AddendaXml

            Dim stringwriter As New System.IO.StringWriter
            Dim xmlwriter As XmlWriter = New XmlTextWriter(stringwriter)

            AddendaXml.WriteTo(xmlwriter)
            AddendaInfo.Addenda = stringwriter.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
End Namespace
