' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_EntityObject: entity objects kept outside the database; its EntityXml
' keeps an object's simple public properties as one node of an XML file.
Imports System.Xml.Linq

Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_EntityObject
        ''' <summary>The file {fileName}.xml in folder (the current directory when Nothing), root element rootName, holding the object
        ''' as element nodeName with one child a property.</summary>
        Public Class EntityXml
            Private ReadOnly File As String
            Private ReadOnly RootName As String
            Private ReadOnly NodeName As String

            Public Sub New(fileName As String, folder As String, rootName As String, nodeName As String)
                File = IO.Path.Combine(If(String.IsNullOrEmpty(folder), Environment.CurrentDirectory, folder), fileName & ".xml")
                Me.RootName = rootName
                Me.NodeName = nodeName
            End Sub

            Private Shared Function Props(entity As Object) As IEnumerable(Of Reflection.PropertyInfo)
                Return entity.GetType().GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso
                    (p.PropertyType.IsPrimitive OrElse p.PropertyType.IsEnum OrElse p.PropertyType Is GetType(String) OrElse p.PropertyType Is GetType(Decimal) OrElse p.PropertyType Is GetType(Date)))
            End Function

            ''' <summary>Fills the object's properties from the file's node; those the file lacks keep their value.</summary>
            Public Sub Load(entity As Object)
                If Not IO.File.Exists(File) Then Return
                Dim node = XDocument.Load(File).Root?.Element(NodeName)
                If node Is Nothing Then Return
                For Each p In Props(entity)
                    Dim e = node.Element(p.Name)
                    If e Is Nothing Then Continue For
                    p.SetValue(entity, If(p.PropertyType.IsEnum, [Enum].Parse(p.PropertyType, e.Value),
                        Convert.ChangeType(e.Value, p.PropertyType, Globalization.CultureInfo.InvariantCulture)))
                Next
            End Sub

            ''' <summary>Writes the object's properties as the file's node (the file is made when missing; its other nodes stay).</summary>
            Public Sub Save(entity As Object)
                Dim doc = If(IO.File.Exists(File), XDocument.Load(File), New XDocument(New XElement(RootName)))
                doc.Root.Element(NodeName)?.Remove()
                doc.Root.Add(New XElement(NodeName, Props(entity).Select(Function(p) New XElement(p.Name, Convert.ToString(p.GetValue(entity), Globalization.CultureInfo.InvariantCulture)))))
                doc.Save(File)
            End Sub
        End Class
    End Class
End Namespace
