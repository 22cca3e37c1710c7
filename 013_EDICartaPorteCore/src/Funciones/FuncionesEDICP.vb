' Converts between EDICartaPorte objects and XML text through the CLS_Xml helper and adds a
' context prefix to any error. Deserialize accepts either a file path or an XDocument. Both
' overloads turn their input into one string and hand it to DeserializeXmlIntoObject. On failure
' they ask GetTextFromPosition for the text at the position named in the exception message and
' append that snippet to the rethrown error.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Funciones
Public Class FuncionesEDICP
    ''' <summary>
    ''' Returns an empty string for Nothing input; any exception is rethrown with a "Serialize: "
    ''' prefix and carries only the original message.
    ''' </summary>
    Public Shared Function Serialize(EDICartaPorte As EDICartaPorteCore.EDICartaPorte30.EDICartaPorte) As String
        Try
            Dim xmlText = ""
            If EDICartaPorte IsNot Nothing Then
                '' Serializar el objeto EDICartaPorte para generar el contenido del xml
                xmlText = LORVAVEX.PROCNASA.BusinessLayer.CLS_Xml.SerializeObjectIntoXml(EDICartaPorte)
            End If
            Return xmlText
        Catch ex As Exception
            Throw New Exception(String.Format("Serialize: {0}", ex.Message))
        End Try

    End Function

    Public Shared Function Deserialize(ByVal PathXML As String) As EDICartaPorteCore.EDICartaPorte30.EDICartaPorte
        Dim XmlText As String = Nothing
        Try
            XmlText = File.ReadAllText(PathXML)
            Using XmlReader As StringReader = New StringReader(XmlText)
                Using XDSet As DataSet = New DataSet
                    XDSet.ReadXml(XmlReader)
                End Using
            End Using

            Dim EDICartaPorte = LORVAVEX.PROCNASA.BusinessLayer.CLS_Xml.DeserializeXmlIntoObject(
                XmlText,
                GetType(EDICartaPorteCore.EDICartaPorte30.EDICartaPorte))
            Return EDICartaPorte

        Catch ex As Exception
            ' XmlText stays Nothing if reading the file failed; no snippet can be found then, so
            ' the plain prefixed message is thrown.
            Dim textError As String = GetTextFromPosition(XmlText, ex.Message, 100)
            If String.IsNullOrWhiteSpace(textError) Then
                Throw New Exception(String.Format("Deserialize: {0}", ex.Message), ex)
            Else
                Throw New Exception(String.Format("Deserialize: {0}.{2}{1}", ex.Message, textError, Environment.NewLine), ex)
            End If
        End Try
    End Function

    Public Shared Function Deserialize(doc as xml.linq.XDocument) As EDICartaPorteCore.EDICartaPorte30.EDICartaPorte
        Dim XmlText As String = Nothing
        Try
            ' Any line and column reported by deserialization refer to this ToString output, not
            ' to whatever text the document was first loaded from.
            XmlText = doc.ToString
            Using XmlReader As StringReader = New StringReader(XmlText)
                Using XDSet As DataSet = New DataSet
                    XDSet.ReadXml(XmlReader)
                End Using
            End Using

            Dim EDICartaPorte = LORVAVEX.PROCNASA.BusinessLayer.CLS_Xml.DeserializeXmlIntoObject(
                XmlText,
                GetType(EDICartaPorteCore.EDICartaPorte30.EDICartaPorte))
            Return EDICartaPorte

        Catch ex As Exception
            Dim textError As String = GetTextFromPosition(XmlText, ex.Message, 100)
            If String.IsNullOrWhiteSpace(textError) Then
                Throw New Exception(String.Format("Deserialize: {0}", ex.Message), ex)
            Else
                Throw New Exception(String.Format("Deserialize: {0}.{2}{1}", ex.Message, textError, Environment.NewLine), ex)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Any failure inside falls into the empty Catch and yields an empty string, for instance a
    ''' Nothing message, no (line,col) pair in the message, or a line index past the split text.
    ''' </summary>
    Private Shared Function GetTextFromPosition(str As String, pos_str As String, length As Integer)
        Try
            ' Spaces are stripped, so a message containing "(2, 10)" yields the pattern "(2,10)";
            ' the first such pair found is used.
            Dim pos As String = pos_str.Replace(" ", "")
            If Not String.IsNullOrWhiteSpace(str) AndAlso Not String.IsNullOrEmpty(pos) AndAlso length > 0 Then
                Dim posFilter = New Regex("\(\d+\,\d+\)")
                Dim pos_m = posFilter.Match(pos)
                If pos_m IsNot Nothing Then
                    Dim val = pos_m.Value.Replace("(", "").Replace(")", "").Split(","c)
                    ' The pair values are 1-based, and subtracting 1 turns them into indexes, so
                    ' (2,10) selects line index 1 and character index 9.
                    Dim lineNum = CInt(val(0) - 1)
                    Dim charNum = CInt(val(1) - 1)
                    Dim strLine = str.Split({Environment.NewLine}, StringSplitOptions.None)(lineNum)
                    ' Example: a 150-character line with charNum 9 leaves 141 characters, so the
                    ' result is the next 100 plus "..."; with only 60 left, all 60 are returned
                    ' without the marker.
                    Dim charEndNum = strLine.Length - charNum
                    Return strLine.Substring(charNum, Math.Min(length, charEndNum)) & If(charEndNum > length, "...", "")
                End If
            End If
        Catch
        End Try

        Return ""
    End Function
End Class
End Namespace
