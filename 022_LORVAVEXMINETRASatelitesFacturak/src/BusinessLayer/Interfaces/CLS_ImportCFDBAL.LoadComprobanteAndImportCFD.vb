' Turns CFD XML documents into version-specific comprobante objects, either from a file path or
' from XML text, and offers a Boolean wrapper around ImportCfdEx. Both loaders pick a deserializer
' by the trimmed version text and return it as Object, so callers must cast to the matching
' version type. Any failure is logged to the console and rethrown with the method name prefixed.
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography
Imports System.Security
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports ICSharpCode
Imports System.Xml.XPath
Imports LorvavexPdfReader
Imports LORVAVEX.MINETRA.Satelites.CFDlibDotNetW.BusinessLayer.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports lorvavex.cryptografia
Imports ItextSharp
Imports ItextSharp.text.pdf
Imports CFDlibSerializer
Imports CFDlib

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

#Region "Metodos Privados"

#End Region

#Region "Metodos Públicos"


        ''' <summary>
        ''' The version is compared after trimming, so " 3.3 " selects 3.3. Any version outside the
        ''' six listed leaves comp as Nothing, which is returned without error. A Nothing Version
        ''' fails at Trim inside the Try, so it is reported through the same catch.
        ''' </summary>
        Public Function LoadComprobante(ByVal FileName As String, ByVal Version As String) As Object

            Dim comp As Object = Nothing

            Try
                Select Case (Version.Trim())
                    Case "2.0"
                        comp = cfdv2.Comprobante.LoadFromFile(FileName)
                    Case "2.2"
                        comp = cfdv2_2.Comprobante.LoadFromFile(FileName)
                    Case "3.0"
                        comp = cfdv3.Comprobante.LoadFromFile(FileName)
                    Case "3.2"
                        comp = cfdv3_2.Comprobante.LoadFromFile(FileName)
                    Case "3.3"
                        comp = cfdv3_3.Comprobante.LoadFromFile(FileName)
                    Case "4.0"
                        ' Only 4.0 goes through CFDlibSerializer instead of a cfdv Comprobante
                        ' type.
                        comp = CFDlibSerializer.Serializer.V40.DeserializeFromFile(FileName)
                End Select
            Catch ex As Exception
                ' The message carries the class and method name and is written to the console
                ' before a new plain Exception is thrown with it.
                Dim Msg = String.Format("CLS_ImportCFDBAL.LoadComprobante: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

            Return comp
        End Function

        ''' <summary>
        ''' This uses the same version dispatch as LoadComprobante, but xml holds the document text
        ''' itself, not a path.
        ''' </summary>
        Public Function LoadComprobante2(ByVal xml As String, ByVal Version As String) As Object

            Dim comp As Object = Nothing
            Try
                Select Case (Version.Trim())
                    Case "2.0"
                        comp = cfdv2.Comprobante.Deserialize(xml)
                    Case "2.2"
                        comp = cfdv2_2.Comprobante.Deserialize(xml)
                    Case "3.0"
                        comp = cfdv3.Comprobante.Deserialize(xml)
                    Case "3.2"
                        comp = cfdv3_2.Comprobante.Deserialize(xml)
                    Case "3.3"
                        comp = cfdv3_3.Comprobante.Deserialize(xml)
                    Case "4.0"
                        comp = CFDlibSerializer.Serializer.V40.Deserialize(xml)
                End Select
            Catch ex As Exception
                Dim Msg = String.Format("CLS_ImportCFDBAL.LoadComprobante2: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

            Return comp
        End Function

        Public Function ImportCFD(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow, Optional ByVal Sucursal As String = "1", Optional ByVal isForCFDExt2FE As Boolean = False, Optional ByVal FormForImportProcess As System.Windows.Forms.Form = Nothing) As Boolean
            ' A non-Nothing result from ImportCfdEx becomes True and Nothing becomes False. All
            ' arguments, including Sucursal with its default of "1", are passed through unchanged.
            Dim Comp = ImportCfdEx(XMLPath, Version, Row, Sucursal, isForCFDExt2FE, FormForImportProcess)
            Return IIf(Comp IsNot Nothing, True, False)
        End Function

#End Region

    End Class

End Namespace
