' Writes edits back to invoice header rows and reads the carta porte record linked to a header,
' all through SqlHelper with the class's ConnectionString. The update only touches a header that
' is still marked processed and editable, and clears both flags in the same statement. The
' EDICARTAPORTE readers each take the first row matching the given EncabezadoID. The public
' methods log failures to the console and rethrow a new Exception whose message is prefixed with a
' method label; the original exception is not attached as the inner exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_AduanaInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_ComercioExteriorInfo
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.CFDLib
Imports System.Text

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Rewrites the payment fields and the receiver email from SQLOperation, and sets
        ''' FacturakProcesado and EsEditable to 0, so the row leaves the editable state and is
        ''' queued for processing again.
        ''' </summary>
        Public Function UpdateEditableInvoiceToProcess(ByVal SQLOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As Integer
            Try
                Dim Sql As New StringBuilder
                Sql.AppendLine("UPDATE FacturaEncabezado")
                Sql.AppendLine("SET FacturakProcesado = 0")
                Sql.AppendLine("    ,EsEditable = 0")

                ' Each text value has its single quotes doubled so that it stays inside the quoted
                ' SQL literal; for example, O'Brien is written as 'O''Brien'.
                Sql.AppendLine(String.Format("    ,{0}='{1}'", "FormaDePago", Replace(SQLOperation.FormaPago, "'", "''")))
                Sql.AppendLine(String.Format("    ,{0}='{1}'", "CondicionesDePago", Replace(SQLOperation.CondicionesPago, "'", "''")))
                Sql.AppendLine(String.Format("    ,{0}='{1}'", "MetodoDePago", Replace(SQLOperation.MetodoPago, "'", "''")))
                Sql.AppendLine(String.Format("    ,{0}='{1}'", "NumCtaPago", Replace(SQLOperation.NumCtaPago.ToString, "'", "''")))
                Sql.AppendLine(String.Format("    ,{0}='{1}'", "ReceptorEmail", Replace(SQLOperation.Receptor.Email, "'", "''")))

                ' The row is found by control number plus series, and both flags must still be 1,
                ' so a header that was already reset or was never editable is not changed.
                Sql.Append(String.Format("WHERE NoDeControl = '{0}' AND Serie = '{1}' ", Replace(SQLOperation.NumeroControl, "'", "''"), Replace(SQLOperation.FolioSerie, "'", "''")))
                Sql.Append(String.Format("AND FacturakProcesado = 1 AND esEditable = 1", ""))

                Dim strSql As String = Sql.ToString
                ' Returns whatever SqlHelper.ExecuteNonQuery reports, which the caller can use to
                ' see whether any header matched the conditions.
                Return SqlHelper.ExecuteNonQuery(Sql.ToString, Me.ConnectionString)
            Catch ex As Exception
                Dim rMsg As String = String.Format("UpdateEditableInvoiceToProcess: {0}", ex.Message)
                Console.WriteLine(rMsg)
                Throw New Exception(rMsg)
            End Try
        End Function


        ''' <summary>
        ''' Fills SQLOperation.Complemento with the used-vehicle and foreign-trade complements found
        ''' for SQLOperation.Id, creating the container if it is missing. Returns 1 on completion,
        ''' including when SQLOperation is Nothing, in which case nothing is loaded.
        ''' </summary>
        Private Function GetGenericSQLOperationComplementos(ByVal SQLOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As Integer
            Try
                GetGenericSQLOperationComplementos = 0

                If SQLOperation IsNot Nothing Then
                    ' Both complement DAOs are given this instance's connection string, so they
                    ' read from the same database as the caller.
                    Dim VehiculosUsadosDAO As New CLS_VehiculosUsadosDAO With {
                        .ConnectionString = Me.ConnectionString
                    }

                    Dim ComericioExteriorDAO As New CLS_ComercioExteriorDAO With {
                        .ConnectionString = Me.ConnectionString
                    }

                    If SQLOperation.Complemento Is Nothing Then SQLOperation.Complemento = New CLS_ComplementoInfo
                    SQLOperation.Complemento.VehiculoUsado = VehiculosUsadosDAO.GetComplementoByGenericId(SQLOperation.Id)
                    SQLOperation.Complemento.CCE = ComericioExteriorDAO.GetComplementoByGenericId(SQLOperation.Id)
                End If

                GetGenericSQLOperationComplementos = 1

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetCartaPorteId(ByVal EncabezadoId As Integer) As Integer
            Try
                ' With no ORDER BY, TOP 1 returns an unspecified row when several carta porte rows
                ' share an EncabezadoID.
                Dim sql As String = String.Format("SELECT top 1 CCPID FROM EDICARTAPORTE WHERE EncabezadoID = {0}", EncabezadoId).ToString
                Dim result As Integer = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
                Return result
            Catch ex As Exception

                Dim rMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetCartaPorteId: {0}", ex.Message)
                Console.WriteLine(rMsg)
                Throw New Exception(rMsg)
            End Try
        End Function

        Public Function GetEdiCartaPorteXml(ByVal EncabezadoId As Integer) As String
            Try
                Dim sql As String = String.Format("SELECT top 1 EDICPXML FROM EDICARTAPORTE WHERE EncabezadoID = {0}", EncabezadoId).ToString
                Dim result = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
                ' Convert.ToString turns a Nothing or DBNull scalar into an empty string, so a
                ' header without a carta porte XML yields "" rather than Nothing.
                Return Convert.ToString(result)
            Catch ex As Exception

                Dim rMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetEdiCartaPorte: {0}", ex.Message)
                Console.WriteLine(rMsg)
                Throw New Exception(rMsg)
            End Try
        End Function

        Public Function GetTableEdiCartaPorte(ByVal EncabezadoId As Integer) As DataTable
            Try
                Dim sql As String = String.Format("SELECT top 1 * FROM EDICARTAPORTE WHERE EncabezadoID = {0}", EncabezadoId).ToString
                Return SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Catch ex As Exception

                Dim rMsg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetEdiCartaPorte: {0}", ex.Message)
                Console.WriteLine(rMsg)
                Throw New Exception(rMsg)
            End Try
        End Function

    End Class

End Namespace
