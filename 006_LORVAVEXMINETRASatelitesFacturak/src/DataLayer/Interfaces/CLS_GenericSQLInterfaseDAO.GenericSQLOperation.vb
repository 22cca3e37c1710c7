' Loads one invoice by building SQL text that reads a header row from FacturaEncabezado and its
' rows from FacturaDetalle, then maps them into a CLS_InterfaseGenericOperationInfo through
' GetSQLOperationHeader and GetSQLOperationDetail. The first overload matches on control number
' alone, and only takes headers still pending processing (or in the retry state) whose Estatus is
' not 'C'; it also keeps copies of both raw tables and loads complements. The second matches on
' control number plus series with no status filter. Both return Nothing when no header matches.
Imports System.Text

Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects


Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO


        Public Function GetGenericSQLOperation(ByVal NoControl As String) As CLS_InterfaseGenericOperationInfo
            Try
                ' Extra OR clause that also admits headers with FacturakError 0 and no folio (null
                ' or 0), even when FacturakProcesado is already set.
                Dim strFiltroError As String = "OR (FacturakError=0 AND ISNULL(FacturakFolio,0)=0)"
                Dim objResult As CLS_InterfaseGenericOperationInfo = Nothing
                Dim Comando As New System.Text.StringBuilder

                ' Single quotes are doubled so the value stays inside its SQL literal, e.g. A'B
                ' becomes A''B.
                Comando.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(NoControl, "'", "''")))
                Comando.AppendLine(String.Format("AND (FacturakProcesado = 0 OR FacturakProcesado is NULL {0})and Estatus<>'C'", strFiltroError))

                Dim dtFacturaEncabezado As DataTable = SqlHelper.ExecuteDatatable(Comando.ToString(), ConnectionString)
                If dtFacturaEncabezado IsNot Nothing AndAlso dtFacturaEncabezado.Rows.Count > 0 Then
                    ' Only the first matching header row is mapped; any further matches are
                    ' ignored.
                    objResult = GetSQLOperationHeader(dtFacturaEncabezado.Rows(0))
                    objResult.dtFacturaEncabezado = dtFacturaEncabezado.Copy
                    Dim Comando_Detalle As New System.Text.StringBuilder
                    ' Id is inserted without quotes, so it is written into the SQL as a bare
                    ' value.
                    Comando_Detalle.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtFacturaEncabezado.Rows(0).Item("Id")))

                    Dim dtFacturaDetalle As DataTable = SqlHelper.ExecuteDatatable(Comando_Detalle.ToString(), ConnectionString)
                    If dtFacturaDetalle IsNot Nothing AndAlso dtFacturaDetalle.Rows.Count > 0 Then
                        objResult.dtFacturaDetalle = dtFacturaDetalle.Copy
                        For Each Fila_det As DataRow In dtFacturaDetalle.Rows
                            ' Every detail row gets the header's currency and exchange rate; a
                            ' Paridad that CDbl cannot convert raises an error caught below.
                            objResult.Detalle.Add(GetSQLOperationDetail(Fila_det, objResult.Moneda, CDbl(objResult.Paridad)))
                        Next

                    End If
                    ' Complements are loaded only when a header was found, after the details are
                    ' filled.
                    GetGenericSQLOperationComplementos(objResult)
                End If

                Return objResult
            Catch ex As Exception
                Dim MSG As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(MSG)
                ' The new exception carries only the message text, so the original stack trace and
                ' inner exception are lost.
                Throw New Exception(MSG)
            End Try
        End Function


        Public Function GetGenericSQLOperation(ByVal NoControl As String, ByVal Serie As String) As CLS_InterfaseGenericOperationInfo
            Try
                Dim objResult As CLS_InterfaseGenericOperationInfo = Nothing
                ' A null or empty control number or series throws, and the Catch rewraps that
                ' message with the method prefix.
                If (Not String.IsNullOrEmpty(NoControl)) AndAlso (Not String.IsNullOrEmpty(Serie)) Then
                    Dim Comando As New System.Text.StringBuilder
                    Comando.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(NoControl, "'", "''")))
                    Comando.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(Serie, "'", "''")))

                    Dim dtFacturaEncabezado As DataTable = SqlHelper.ExecuteDatatable(Comando.ToString(), ConnectionString)
                    If dtFacturaEncabezado IsNot Nothing AndAlso dtFacturaEncabezado.Rows.Count > 0 Then
                        objResult = GetSQLOperationHeader(dtFacturaEncabezado.Rows(0))
                        Dim Comando_Detalle As New System.Text.StringBuilder
                        Comando_Detalle.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtFacturaEncabezado.Rows(0).Item("Id")))

                        ' The header table variable is reused for the detail rows; the header is
                        ' already mapped, and this overload stores no raw tables and loads no
                        ' complements.
                        dtFacturaEncabezado = SqlHelper.ExecuteDatatable(Comando_Detalle.ToString(), ConnectionString)
                        If dtFacturaEncabezado IsNot Nothing AndAlso dtFacturaEncabezado.Rows.Count > 0 Then
                            For Each Fila_det As DataRow In dtFacturaEncabezado.Rows
                                objResult.Detalle.Add(GetSQLOperationDetail(Fila_det, objResult.Moneda, CDbl(objResult.Paridad)))
                            Next

                        End If
                    End If

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
                Return objResult
            Catch ex As Exception
                Dim MSG As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(MSG)
                Throw New Exception(MSG)
            End Try
        End Function


    End Class



End Namespace
