Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    Partial Public Class CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Inserts the invoice set read from the files (as Insert does) and records the exchange XML of its waybill in the
        ''' interface table EDICARTAPORTE under the new header (EncabezadoID, CCPID, EDICPXML: what GetCartaPorteId and
        ''' GetEdiCartaPorteXml read back). Returns the header's id.
        ''' </summary>
        Public Function Insert(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal EDICartaPorte As CartaPorteCore.EntityObjects.CLS_EDICartaPorte_Info) As Integer
            Dim EncabezadoId As Integer = Insert(SQLOperationInfo)
            If EDICartaPorte Is Nothing Then Return EncabezadoId
            Try
                Using cn As New SqlConnection(Me.ConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand("INSERT INTO EDICARTAPORTE (EncabezadoID, CCPID, EDICPXML) VALUES (@EncabezadoID, @CCPID, @EDICPXML)", cn)
                        cmd.Parameters.AddWithValue("@EncabezadoID", EncabezadoId)
                        cmd.Parameters.AddWithValue("@CCPID", Val(EDICartaPorte.CartaPorteId))
                        cmd.Parameters.AddWithValue("@EDICPXML", If(EDICartaPorte.EDICPXML, ""))
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
                Return EncabezadoId
            Catch ex As Exception
                Dim sMessage As String = String.Format("CLS_GenericSQLInterfaseDAO.Insert: {0}", ex.Message)
                Console.WriteLine(sMessage)
                Throw New Exception(sMessage)
            End Try
        End Function
    End Class
End Namespace
