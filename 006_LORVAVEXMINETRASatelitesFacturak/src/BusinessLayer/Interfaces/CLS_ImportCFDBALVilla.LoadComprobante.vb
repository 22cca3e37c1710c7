' Turns a CFD comprobante, read either from a file or from an XML string, into an object of the
' class matching its version. The trimmed version text selects which deserializer runs. Any
' deserialization error is logged to the console and rethrown under a message naming the method.
' ImportCFD reduces ImportCfdEx's result to a success flag.
Imports System.Xml.Serialization
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Cls.Tools
Imports LORVAVEX.MINETRA.Satelites.Facturak.Cls
Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBALVilla

#Region "Load XML Transform to Class"

        ''' <summary>
        ''' Returns Object because each version yields a different class. A version outside the six
        ''' listed falls through the Select, so the result is Nothing and no error is raised; for
        ''' example, "3.1" returns Nothing.
        ''' </summary>
        Public Function LoadComprobante(ByVal FileName As String, ByVal Version As String) As Object

            Dim oResult As Object = Nothing
            Try

                ' Trim lets " 3.3 " match "3.3". A Nothing Version throws inside the Try and is
                ' rethrown with the wrapped message.
                Select Case Version.Trim

                    Case "2.0"
                        oResult = EntityObjects.cfdv2.Comprobante.LoadFromFile(FileName)

                    Case "2.2"
                        oResult = EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FileName)

                    Case "3.0"
                        oResult = EntityObjects.cfdv3.Comprobante.LoadFromFile(FileName)

                    Case "3.2"
                        oResult = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName)

                    Case "3.3"
                        oResult = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)

                    Case "4.0"
                        ' Version 4.0 is read by CFDlibSerializer rather than by a Comprobante
                        ' class under EntityObjects.
                        oResult = CFDlibSerializer.Serializer.V40.DeserializeFromFile(FileName)

                End Select

            Catch ex As Exception

                Dim MsgError As String = String.Format("CLS_ImportCFDBALVilla.LoadComprobante: {0}", ex.Message)
                Console.WriteLine(MsgError)

                ' The new exception carries only the message text. The original exception type and
                ' stack trace are not attached as an inner exception.
                Throw New Exception(MsgError)

            End Try

            Return oResult

        End Function

        ''' <summary>
        ''' Uses the same version mapping as LoadComprobante, but parses XML text already held in
        ''' memory instead of reading a path.
        ''' </summary>
        Public Function LoadComprobante2(ByVal xml As String, ByVal Version As String) As Object

            Dim oResult As Object = Nothing
            Try

                Select Case Version.Trim

                    Case "2.0"
                        oResult = EntityObjects.cfdv2.Comprobante.Deserialize(xml)

                    Case "2.2"
                        oResult = EntityObjects.cfdv2_2.Comprobante.Deserialize(xml)

                    Case "3.0"
                        oResult = EntityObjects.cfdv3.Comprobante.Deserialize(xml)

                    Case "3.2"
                        oResult = EntityObjects.cfdv3_2.Comprobante.Deserialize(xml)

                    Case "3.3"
                        oResult = EntityObjects.cfdv3_3.Comprobante.Deserialize(xml)

                    Case "4.0"
                        oResult = CFDlibSerializer.Serializer.V40.Deserialize(xml)

                End Select

            Catch ex As Exception

                Dim MsgError As String = String.Format("CLS_ImportCFDBALVilla.LoadComprobante2: {0}", ex.Message)
                Console.WriteLine(MsgError)

                Throw New Exception(MsgError)

            End Try

            Return oResult

        End Function

#End Region

#Region "Importar"


        Function ImportCFD(ByVal XMLPath As String, _
                            ByVal Version As String, _
                            ByVal Row As DataRow, _
                           Optional ByVal Sucursal As String = "1", _
                           Optional ByVal isForCFDExt2FE As Boolean = False, _
                           Optional ByVal FormForImportProcess As Windows.Forms.Form = Nothing) As Boolean

            ' True exactly when ImportCfdEx returns something other than Nothing. The Object
            ' returned by IIf is converted to Boolean for the return.
            Return IIf(ImportCfdEx(XMLPath, Version, Row, Sucursal, isForCFDExt2FE, FormForImportProcess) IsNot Nothing, True, False)

        End Function

#End Region

    End Class
End Namespace
