' Builds the list of survey questions for one ticket, records each question as sent, and reads
' back or soft-deletes the stored answers. GetPreguntas finds the ticket's active survey, loads
' that survey's active questions and their answer options, and calls InsertPreguntasEncuesta for
' each question that has options. InsertPreguntasEncuesta first calls GetObjectPregunta, so a
' question already stored for the ticket is not inserted again. LoginUser is the only instance
' state, read at insert time. Every method rethrows errors as a new exception whose message starts
' with a method-name prefix.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation
Public Class CLS_PreguntasRenovacionDAL
    ''' <summary>
    ''' Read by InsertPreguntasEncuesta: when not blank, the shared gUsuario is reloaded from it
    ''' before each insert; the empty default leaves gUsuario untouched.
    ''' </summary>
    Public LoginUser As String = String.Empty

    ''' <summary>
    ''' One question sent for one ticket; Respuestas holds that question's dbDET851 rows sorted by
    ''' Orden, and FolioTicket and FolioPregunta must hold integer text because the insert path
    ''' converts them with Convert.ToInt32.
    ''' </summary>
    Public Class CLS_PreguntasRenovacionInfo
        Public Property Programador As String
        Public Property Encuesta As String
        Public Property FolioTicket As String
        Public Property FolioPregunta As String
        Public Property Pregunta As String
        Public Property Respuestas As DataTable
    End Class

    ''' <summary>
    ''' Returns a list that may be empty, or Nothing when the ticket exists but no active
    ''' 'Renovacion' survey row is found; reading the questions also writes a sent record for each
    ''' one.
    ''' </summary>
    Public Function GetPreguntas(ByVal operationId As Integer) As List(Of CLS_PreguntasRenovacionInfo)
        Try
            Dim StrQuery As String

            ' The WHERE test on db2.Estado discards ticket rows with no matching active survey, so
            ' such tickets go to the fallback path below; only rows with positive NUM_DOC are
            ' read.
            StrQuery = String.Format("select db1.*,db2.Clave as clave_encuesta,db2.Estado as estado_encuesta " &
                                     "from dbenc169 as db1 left outer join dbENC850 as db2 on db1.TemadeAyuda = db2.Satelite " &
                                     "where db1.NUM_DOC > 0 " &
                                     "and db1.NUM_DOC = {0} " &
                                     "and db2.Estado = 'Activo';", operationId)
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(StrQuery, CONFIG.SystemConnectionString)

            If dt.Rows.Count = 0 Then
                ' Fallback: use the active survey whose key is 'Renovacion' when the ticket's own
                ' help theme gave no active survey.
                StrQuery = "select clave as clave_encuesta, Estado as estado_encuesta from dbenc850 where Estado='Activo' and CLAVE = 'Renovacion' "

                dt = DataAccess.SqlHelper.ExecuteDatatable(StrQuery, CONFIG.SystemConnectionString)

                Dim QueryTickets As String = String.Format("select * from dbenc169 where num_doc = {0}", operationId)
                Dim dtTickets As DataTable = DataAccess.SqlHelper.ExecuteDatatable(QueryTickets, CONFIG.SystemConnectionString)
                ' An unknown ticket ends here with an empty list, before any question is read or
                ' inserted.
                If dtTickets.Rows.Count = 0 Then Return New List(Of CLS_PreguntasRenovacionInfo)

                ' The fallback query has no idUsuario column, so one is added with the ticket's
                ' idUsuario as its default, which fills the rows already loaded; the Programador
                ' assignment below reads that column from either path.
                Dim dc As New DataColumn
                dc.ColumnName = "idUsuario"
                dc.DefaultValue = dtTickets.Rows(0)("idUsuario").ToString
                dt.Columns.Add(dc)
            End If

            Dim data As List(Of CLS_PreguntasRenovacionInfo) = New List(Of CLS_PreguntasRenovacionInfo)

            If dt.Rows.Count > 0 Then
                ' Only the first row's survey key is used, even if the join returned several rows.
                If Not String.IsNullOrWhiteSpace(dt.Rows(0)("clave_encuesta")) Then
                    Dim StrQueryPreguntas As String = String.Format("select * " &
                                                                   "from dbENC851 as db1 " &
                                                                   "WHERE db1.NUM_DOC > 0 " &
                                                                   "AND db1.Encuesta = '{0}' and Estado = 'Activo';", dt.Rows(0)("clave_encuesta").ToString)

                    Dim dtPreguntas As DataTable = DataAccess.SqlHelper.ExecuteDatatable(StrQueryPreguntas, CONFIG.SystemConnectionString)

                    If dtPreguntas.Rows.Count > 0 Then
                        Dim StrQueryRespuestas As String = String.Empty

                        For Each dr As DataRow In dtPreguntas.Rows
                            ' Answer options link to a question through CVE_ENC = the question's
                            ' NUM_DOC; for example, question 12 loads the dbDET851 rows with
                            ' CVE_ENC 12 in Orden order.
                            StrQueryRespuestas = String.Format("SELECT * FROM dbDET851 where NUM_DOC > 0 " &
                                                               "AND CVE_ENC = {0} ORDER BY Orden ASC; ", dr("NUM_DOC").ToString)

                            Dim dtRespuestas As DataTable = DataAccess.SqlHelper.ExecuteDatatable(StrQueryRespuestas, CONFIG.SystemConnectionString)

                            ' A question with no answer options is neither recorded nor returned.
                            If dtRespuestas.Rows.Count > 0 Then
                                Dim obj As CLS_PreguntasRenovacionInfo = New CLS_PreguntasRenovacionInfo
                                obj.Programador = dt.Rows(0)("IdUsuario").ToString()
                                obj.Encuesta = dt.Rows(0)("clave_encuesta").ToString

                                obj.FolioTicket = operationId.ToString
                                obj.FolioPregunta = dr("NUM_DOC").ToString
                                obj.Respuestas = dtRespuestas
                                obj.Pregunta = dr("Pregunta").ToString

                                ' The insert happens during the read; because of the existence
                                ' check it returns 0 and adds nothing when the question is already
                                ' stored for this ticket.
                                InsertPreguntasEncuesta(obj)

                                data.Add(obj)
                            End If
                        Next
                    End If
                End If

                Return data
            End If

            Return Nothing
        Catch ex As Exception
            ' The new exception carries only the prefixed message text.
            Throw New Exception(String.Format("getPreguntas:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the Respuesta of the 'Renovacion' survey rows for the ticket, with a NULL answer
    ''' shown as 'Sin Respuesta' and an empty string when the scalar call yields Nothing.
    ''' </summary>
    Public Function GetRespuestaPregunta(ByVal operationId As Integer) As String
        Try
            Dim strQuery As Text.StringBuilder = New Text.StringBuilder

            strQuery.AppendLine("SELECT")
            ' With the NUM_DOC > 0 filter, NUM_DOC is never NULL here, so every NULL Respuesta
            ' becomes the text 'Sin Respuesta'.
            strQuery.AppendLine("CASE WHEN Respuesta IS NULL AND NUM_DOC IS NOT NULL THEN 'Sin Respuesta' ELSE Respuesta END AS Respuesta")
            strQuery.AppendLine("FROM dbENC852")
            strQuery.AppendLine("WHERE ")
            strQuery.AppendLine("NUM_DOC > 0 ")
            strQuery.AppendLine(String.Format("AND Folioticket = {0}", operationId))
            strQuery.AppendLine("AND Encuesta = 'Renovacion'")

            Dim Respuesta As String = DataAccess.SqlHelper.ExecuteScalar(strQuery.ToString, CONFIG.SystemConnectionString)

            Return IIf(Respuesta Is Nothing, "", Respuesta)
        Catch ex As Exception
            Throw New Exception(String.Format("GetObjectPregunta:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns InsertinBook's result when no matching row exists, otherwise 0; text in FolioTicket
    ''' or FolioPregunta that is not an integer makes Convert throw, and that error is rethrown with
    ''' this method's prefix.
    ''' </summary>
    Public Function InsertPreguntasEncuesta(ByVal Pregunta As CLS_PreguntasRenovacionInfo) As Integer
        Try
            If GetObjectPregunta(Convert.ToInt32(Pregunta.FolioTicket.ToString), Convert.ToInt32(Pregunta.FolioPregunta.ToString)) = 0 Then
                Dim ControlDel As List(Of Common.DataLayer.CLS_FieldValues) = New List(Of Common.DataLayer.CLS_FieldValues)
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("Folioticket", Pregunta.FolioTicket.ToString, eBOOK.DataLayer.ModEnums.FieldType.clsIdentity))
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("Encuesta", Pregunta.Encuesta.ToString, eBOOK.DataLayer.ModEnums.FieldType.clsIdentity))
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("Programador", Pregunta.Programador.ToString, eBOOK.DataLayer.ModEnums.FieldType.clsIdentity))
                ' The column Pregunta stores the question's folio number, not its text.
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("Pregunta", Pregunta.FolioPregunta.ToString, eBOOK.DataLayer.ModEnums.FieldType.clsIdentity))
                ' FechaEnvio is the local time formatted by the current culture's ToString.
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("FechaEnvio", DateTime.Now.ToString, eBOOK.DataLayer.ModEnums.FieldType.clsDate))
                ' A new sent record starts with FechaRespuesta as the literal '0000-00-00' and
                ' Estado 0.
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("FechaRespuesta", "0000-00-00", eBOOK.DataLayer.ModEnums.FieldType.clsDate))
                ControlDel.Add(New Common.DataLayer.CLS_FieldValues("Estado", "0", eBOOK.DataLayer.ModEnums.FieldType.clsNumeric))

                ' When LoginUser is not blank, the shared gUsuario is replaced before the insert
                ' call.
                If Not String.IsNullOrWhiteSpace(LoginUser) Then gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(LoginUser)

                Return eBOOK.DataLayer.Functions.InsertinBook("LORVAVEX911_EncuestaResp", ControlDel, Nothing, CONFIG.SystemConnectionString)
            End If

            Return 0
        Catch ex As Exception
            Throw New Exception(String.Format("InsertPreguntasEncuesta: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the row count for the ticket and question, so 0 means not yet recorded; only rows
    ''' with Encuesta 'Renovacion' and positive NUM_DOC count, so rows negated by DeleteEncuestaResp
    ''' no longer block a new insert.
    ''' </summary>
    Public Function GetObjectPregunta(ByVal operationId As Integer, ByVal FolioPregunta As Integer) As Integer
        Try
            Dim strQuery As Text.StringBuilder = New Text.StringBuilder

            strQuery.AppendLine("SELECT ")
            strQuery.AppendLine("* ")
            strQuery.AppendLine("FROM dbENC852")
            strQuery.AppendLine("WHERE ")
            strQuery.AppendLine("NUM_DOC > 0 ")
            strQuery.AppendLine("AND Encuesta = 'Renovacion' ")
            strQuery.AppendFormat("AND Folioticket = {0} ", operationId)
            strQuery.AppendFormat("AND Pregunta = {0} ", FolioPregunta)

            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(strQuery.ToString, CONFIG.SystemConnectionString)

            Return dt.Rows.Count
        Catch ex As Exception
            Throw New Exception(String.Format("GetObjectPregunta:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Soft-deletes the ticket's 'Renovacion' answers by negating NUM_DOC, for example 42 becomes
    ''' -42, which the NUM_DOC &gt; 0 filters in the methods above then skip.
    ''' </summary>
    Public Sub DeleteEncuestaResp(ByVal operationId As Integer)
        Try
            ' Runs only when both the license serial and the project name equal these exact
            ' literals; under any other configuration the call returns without touching the
            ' database.
            If CONFIG.LicenseSerial = "LORVAVEX-1111-1111-1111" AndAlso CONFIG.ProjectName = "LORVAVEX TECNOLOGIA [AZURE]" Then
                Dim strQuery As Text.StringBuilder = New Text.StringBuilder

                strQuery.AppendLine(String.Format("IF EXISTS(SELECT 1 FROM DBENC852 WHERE NUM_DOC > 0 AND Folioticket = {0} AND Encuesta = 'Renovacion')", operationId))
                strQuery.AppendLine(String.Format("BEGIN UPDATE DBENC852 SET NUM_DOC = NUM_DOC * (-1) WHERE NUM_DOC > 0 AND Folioticket = {0} AND Encuesta = 'Renovacion' END", operationId))

                DataAccess.SqlHelper.ExecuteNonQuery(strQuery.ToString, CONFIG.SystemConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("DeleteEncuestaResp: {0}", ex.Message))
        End Try
    End Sub
End Class
