' Turns CFD/CFDI documents into version-specific comprobante objects, either from a file path or
' from XML text, and returns them typed as Object. Callers must cast the result to the type that
' matches the version they passed. Both loaders wrap any failure in a new Exception whose message
' is prefixed with the method name. ImportCFD hands its arguments to ImportCfdEx and reduces that
' result to a Boolean.
Imports System.Web.UI.WebControls
Imports System.Resources
Imports CFDLib
Imports cfdiV40 = CFDlibSerializer.Serializer.V40
Imports MinetraCore
Imports MinetraLogic
Imports MinetraCore.ProcesosMinetra
Imports MinetraData
Imports System.Data.OracleClient
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Namespace BusinessLayer.Interfaces

    Partial Public Class CLS_ImportCFDBAL

#Region "****** LOAD COMPROBANTE (RETORNAN DIFERENTE TIPO DE COMPROBANTE SEGÚN LA VERSIÓN) ******"

        ''' <summary>
        ''' Picks the loader from the version string: versions 2.0 through 3.3 use each entity
        ''' type's LoadFromFile, and 4.0 uses the serializer's DeserializeFromFile. Any other
        ''' version, such as "3.1" or an empty string, matches no case and returns Nothing without
        ''' raising an error.
        ''' </summary>
        Public Function LoadComprobante(ByVal FileName As String,
                                        ByVal Version As String) As Object ' -> Retorna diferentes tipos de comprobantes

            Dim ReturnValue As Object = Nothing

            Try
                ' Trim lets " 3.3 " match "3.3". Because this call sits inside the Try, a Nothing
                ' Version fails here and is rewrapped below like any other error.
                Select Case Version.Trim
                    Case "2.0"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2.Comprobante.LoadFromFile(FileName)
                    Case "2.2"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FileName)
                    Case "3.0"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3.Comprobante.LoadFromFile(FileName)
                    Case "3.2"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName)
                    Case "3.3"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)
                    Case "4.0"
                        ReturnValue = cfdiV40.DeserializeFromFile(FileName)
                End Select
            Catch ex As Exception
                ' The new exception keeps only the message text and does not carry the original
                ' exception as its inner exception.
                Dim mMsg As String = String.Format("CLS_ImportCFDBAL.LoadComprobante: {0}", ex.Message)
                Console.WriteLine(mMsg)
                Throw New Exception(mMsg)
            End Try

            Return ReturnValue

        End Function


        ''' <summary>
        ''' Uses the same version dispatch as LoadComprobante, but takes the XML content itself
        ''' rather than a path and calls Deserialize on it. An unmatched version likewise returns
        ''' Nothing.
        ''' </summary>
        Public Function LoadComprobante2(ByVal xml As String,
                                        ByVal Version As String) As Object ' -> Retorna diferentes tipos de comprobantes

            Dim ReturnValue As Object = Nothing

            Try
                Select Case Version.Trim
                    Case "2.0"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2.Comprobante.Deserialize(xml)
                    Case "2.2"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante.Deserialize(xml)
                    Case "3.0"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3.Comprobante.Deserialize(xml)
                    Case "3.2"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.Deserialize(xml)
                    Case "3.3"
                        ReturnValue = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.Deserialize(xml)
                    Case "4.0"
                        ReturnValue = cfdiV40.Deserialize(xml)
                End Select
            Catch ex As Exception
                Dim mMsg As String = String.Format("CLS_ImportCFDBAL.LoadComprobante2: {0}", ex.Message)
                Console.WriteLine(mMsg)
                Throw New Exception(mMsg)
            End Try

            Return ReturnValue

        End Function

#End Region

        ''' <summary>
        ''' Returns True exactly when ImportCfdEx returns a non-Nothing object. If Sucursal is
        ''' omitted, "1" is used.
        ''' </summary>
        Public Function ImportCFD(ByVal XMLPath As String,
                                  ByVal Version As String,
                                  ByVal Row As DataRow,
                                  Optional ByVal Sucursal As String = "1",
                                  Optional isForCFDExt2FE As Boolean = False,
                                  Optional FormForImportProcess As Form = Nothing) As Boolean

            Dim RetVal As Boolean = False

            ' Passes every argument through unchanged, so the optional defaults above are what
            ' ImportCfdEx receives.
            If ImportCfdEx(XMLPath, Version, Row, Sucursal, isForCFDExt2FE, FormForImportProcess) IsNot Nothing Then
                RetVal = True
            End If

            Return RetVal

        End Function


    End Class

End Namespace
