' Converts EDICartaPorte objects to and from XML text through SerializeObjectIntoXml and
' DeserializeXmlIntoObject from the imported CLS_Xml. Reading starts from a file path or an
' XmlDocument, and both overloads reduce the input to a string first. The methods are shared and
' keep no state, and each rethrows failures as a new Exception prefixed with the method name.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Xml

Namespace Funciones
Public Class FuncionesEDICP

    Public Shared Function Serialize(EDICartaPorte As EDICartaPorte) As String
        Try
            Dim EDICartaPorteXML As String = ""

            ' A Nothing input is not an error, and the method returns an empty string for it.
            If Not EDICartaPorte Is Nothing Then

                EDICartaPorteXML = SerializeObjectIntoXml(EDICartaPorte)
            End If

            Return EDICartaPorteXML

        Catch ex As Exception
            Throw New Exception(String.Format("Serialize: {0}", ex.Message))
        End Try


    End Function
    Public Shared Function Deserialize(PathXML As String) As EDICartaPorte
        Try


            Dim text As String = System.IO.File.ReadAllText(PathXML)
            Dim reader As StringReader = New StringReader(text)


            Dim dtsCartasPorte As New DataSet()
            Dim NuevoEDICartaPorte As EDICartaPorte

            dtsCartasPorte.ReadXml(reader)

            NuevoEDICartaPorte = DeserializeXmlIntoObject(text, GetType(EDICartaPorte))

            Return NuevoEDICartaPorte

        Catch ex As Exception
            ' The message adds PathXML so the failing file can be found, and the original
            ' exception is not attached.
            Throw New Exception(String.Format("Deserialize: {0} xml:{1} ", ex.Message, PathXML))
        End Try


    End Function


    Public Shared Function Deserialize(doc As XmlDocument) As EDICartaPorte
        Try

            Dim text As String = doc.InnerXml


            Using reader As StringReader = New StringReader(text)
                Using dtsCartasPorte As New DataSet()

                    dtsCartasPorte.ReadXml(reader)
                End Using

                Dim EDICartaPorte As EDICartaPorte = DeserializeXmlIntoObject(text, GetType(EDICartaPorteCore.EDICartaPorte))
                Return EDICartaPorte
            End Using

        Catch ex As Exception
            ' Unlike the file overload, this keeps the original exception as InnerException.
            Throw New Exception(String.Format("Deserialize: {0}", ex.Message), ex)
        End Try


    End Function

End Class
End Namespace
