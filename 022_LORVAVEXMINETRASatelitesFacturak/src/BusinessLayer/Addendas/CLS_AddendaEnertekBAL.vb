' Customizes addenda handling for Enertek by overriding two CLS_AddendaBAL steps. ParseAddendaXml
' reads AddendaInfo.Addenda as an XML template, fills it from the DataSet returned by
' GetDataForAddenda, and writes the result back into AddendaInfo. MergeCfdAndAddenda runs the base
' merge and then edits the resulting CFD XML text.
Imports CFDLib.Entities
Imports System.Xml
Imports System.IO

Namespace BusinessLayer.Addendas
    Public Class CLS_AddendaEnertekBAL
        Inherits CLS_AddendaBAL
        Public Const AddendaTypeCode As String = "Enertek"

        ''' <summary>
        ''' Integra el CFD y la addenda junto con las validaciones necesarias.
        ''' </summary>
        ''' <param name="CfdInfo">CFD antes de integrarse a la Addenda</param>
        ''' <param name="Addenda">Datos de la addenda</param>
        ''' <remarks></remarks>
        Public Overrides Sub MergeCfdAndAddenda(CfdInfo As CfdEntity, Addenda As CLS_AddendaInfo)
            Dim NewCFDXml As String

            ' The base merge runs first, so the replacement below edits the XML it produced. The
            ' match is literal: if the ecfd namespace declaration is not written exactly this way,
            ' CFDXML is left unchanged.
            MyBase.MergeCfdAndAddenda(CfdInfo, Addenda)

            NewCFDXml = CfdInfo.CFDXML.Replace("xmlns:ecfd=""http://www.southconsulting.com/schemas/strict""", "xmlns:ecfd=""http://www.southconsulting.com/schemas/strict"" xsi:schemaLocation=""http://www.southconsulting.com/schemas/strict http://www.southconsulting.com/schemas/strict/ecfd.xsd""")

            CfdInfo.CFDXML = NewCFDXml
        End Sub

        Public Overrides Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity, OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)
            Dim ds As DataSet
            Dim oXmlDoc As XmlDocument
            Dim oXmlNode As XmlNode


            Try
                ds = GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)
                oXmlDoc = New XmlDocument
                Try
                    ' AddendaInfo.Addenda is read here as the template and overwritten with the
                    ' filled document at the end, so a second call would parse the already filled
                    ' output.
                    oXmlDoc.LoadXml(AddendaInfo.Addenda)
                Catch ex As Exception
                    Throw New Exception($"No pudo cargarse el archivo de configuracion. {vbCrLf}El error: {ex.Message}{vbCrLf}La configuracion: {AddendaInfo.Addenda}")
                End Try

                oXmlNode = oXmlDoc.DocumentElement
                PaserXmlChilds(oXmlNode, ds)

                ParseXmlTable(oXmlNode, ds, "ORDERS", "Orders")
                ParseXmlTable(oXmlNode, ds, "DETAILS_CODEGROUPED", "Details_CodeGrouped")
                ParseXmlTable(oXmlNode, ds, "DETAILS", "Details")
                ParseXmlTable(oXmlNode, ds, "DETAILS", "Details")
                ParseXmlTable(oXmlNode, ds, "AddendaDetail", "AddendaDetail")
                ' AddendaXml and the serialized Addenda string are both taken from the same
                ' document.
                AddendaInfo.AddendaXml = oXmlDoc

                ' Serializamos el documento de la addenda
                Dim output As New StringWriter()
                Dim xw As XmlWriter = New XmlTextWriter(output)
                oXmlDoc.WriteTo(xw)
                AddendaInfo.Addenda = output.ToString


            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
