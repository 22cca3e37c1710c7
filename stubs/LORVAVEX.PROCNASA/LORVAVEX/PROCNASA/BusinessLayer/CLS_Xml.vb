' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Xml: XmlSerializer (de)serialization and XML text helpers.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Xml
        ''' <summary>The object as UTF-8, indented XML text.</summary>
        Public Shared Function SerializeObjectIntoXml(Obj As Object) As String
            Using ms As New MemoryStream()
                Using w = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .Indent = True})
                    Call New XmlSerializer(Obj.GetType()).Serialize(w, Obj)
                End Using
                Return Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Function

        ''' <summary>The object of type ObjType read from XML text; XmlSerializer's errors (with line and position) pass on.</summary>
        Public Shared Function DeserializeXmlIntoObject(XmlText As String, ObjType As Type) As Object
            Using r As New StringReader(XmlText)
                Return New XmlSerializer(ObjType).Deserialize(r)
            End Using
        End Function

        ''' <summary>The text of an XML file (UTF-8 unless EncodingName names another).</summary>
        Public Shared Function GetXMLString(FileName As String, Optional EncodingName As String = "") As String
            Return File.ReadAllText(FileName, If(String.IsNullOrEmpty(EncodingName), Encoding.UTF8, Encoding.GetEncoding(EncodingName)))
        End Function

        ''' <summary>Escapes &amp; &lt; &gt; " ' for XML text and attributes.</summary>
        Public Shared Function XMLScape(Value As String) As String
            Return Security.SecurityElement.Escape(If(Value, ""))
        End Function

        ''' <summary>The attribute of the document's root element with this qualified name (e.g. xsi:schemaLocation), Nothing when absent.</summary>
        Public Function GetDocumentAttribute(Document As XmlDocument, AttributeName As String) As XmlAttribute
            If Document Is Nothing OrElse Document.DocumentElement Is Nothing Then Return Nothing
            Return Document.DocumentElement.Attributes(AttributeName)
        End Function
    End Class
End Namespace
