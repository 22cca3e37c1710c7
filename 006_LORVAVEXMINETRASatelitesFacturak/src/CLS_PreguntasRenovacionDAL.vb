' Builds the renewal-survey questions for one ticket and records each one as pending in dbENC852.
' GetPreguntas finds the ticket's active survey through dbenc169 and dbENC850, or falls back to
' the active 'Renovacion' survey. It then loads that survey's active questions from dbENC851 and
' their options from dbDET851, and passes each question to InsertPreguntasEncuesta, which uses
' GetObjectPregunta to skip questions already recorded. GetRespuestaPregunta reads the stored
' answer back, and DeleteEncuestaResp hides a ticket's rows by negating NUM_DOC, which takes them
' out of the NUM_DOC > 0 filters the dbENC852 queries apply. Failures are rethrown as a new
' Exception that keeps only a method prefix and the original message.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA

Public Class CLS_PreguntasRenovacionDAL

    ''' <summary>
    ''' Read only by InsertPreguntasEncuesta; when it is not blank, it sets the shared
    ''' [GLOBAL].gUsuario before each insert.
    ''' </summary>
    Public LoginUser As String = String.Empty

    ''' <summary>
    ''' One survey question as sent for a ticket: FolioPregunta is the question's NUM_DOC in
    ''' dbENC851, and Respuestas holds its dbDET851 option rows sorted by Orden.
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
    ''' Returns an empty list when the fallback path finds no dbenc169 row for the ticket, and
    ''' Nothing when it finds the ticket but no active 'Renovacion' survey. Otherwise it returns a
    ''' list, which is still empty if the survey key is blank or no question has options.
    ''' </summary>
    Function GetPreguntas(operationId As Integer) As List(Of CLS_PreguntasRenovacionInfo)
        Try

            Dim dtHeaderBook = SqlHelper.ExecuteDatatable(String.Format("select db1.*,db2.Clave as clave_encuesta,db2.Estado as estado_encuesta from dbenc169 as db1 left outer join dbENC850 as db2 on db1.TemadeAyuda = db2.Satelite where db1.NUM_DOC > 0 and db1.NUM_DOC = {0} and db2.Estado = 'Activo';", operationId), [GLOBAL].CONFIG.SystemConnectionString)
            ' No row means either the ticket is missing or no active survey matches its
            ' TemadeAyuda, so the active 'Renovacion' survey is used instead.
            If dtHeaderBook.Rows.Count = 0 Then
                dtHeaderBook = SqlHelper.ExecuteDatatable("select clave as clave_encuesta, Estado as estado_encuesta from dbenc850 where Estado='Activo' and CLAVE = 'Renovacion' ", [GLOBAL].CONFIG.SystemConnectionString)

                Dim dtNuevo = SqlHelper.ExecuteDatatable($"select * from dbenc169 where num_doc = {operationId}", [GLOBAL].CONFIG.SystemConnectionString)
                If dtNuevo.Rows.Count = 0 Then Return New List(Of CLS_PreguntasRenovacionInfo)

                ' The fallback query has no idUsuario column, so one is added with the ticket's
                ' idUsuario as its default; the existing row takes that value, and the Programador
                ' lookup below works on both paths.
                Dim dc As New DataColumn
                dc.ColumnName = "idUsuario"
                dc.DefaultValue = dtNuevo.Rows(0).Item("idUsuario").ToString
                dtHeaderBook.Columns.Add(dc)
            End If

            Dim ListPreguntasEncuesta As New List(Of CLS_PreguntasRenovacionInfo)


            If dtHeaderBook.Rows.Count > 0 Then
                If Not String.IsNullOrWhiteSpace(dtHeaderBook.Rows(0).Item("clave_encuesta")) Then
                    ' Single quotes in the survey key are doubled before the key is placed inside
                    ' the SQL literal.
                    Dim dtPreguntasEncuesta = SqlHelper.ExecuteDatatable(String.Format("select * from dbENC851 as db1 WHERE db1.NUM_DOC > 0 AND db1.Encuesta = '{0}' and Estado = 'Activo';", dtHeaderBook.Rows(0).Item("clave_encuesta").ToString.Replace("'", "''")), [GLOBAL].CONFIG.SystemConnectionString)
                    If dtPreguntasEncuesta.Rows.Count > 0 Then
                        Dim ProgramadorId As String = String.Empty
                        For Each item2 As DataRow In dtPreguntasEncuesta.Rows
                            ' This runs one query per question; a question with no option rows is
                            ' neither recorded nor returned.
                            Dim dtRespuesta = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM dbDET851 where NUM_DOC > 0 AND CVE_ENC = {0} ORDER BY Orden ASC; ", item2("NUM_DOC").ToString), [GLOBAL].CONFIG.SystemConnectionString)
                            If dtRespuesta.Rows.Count > 0 Then
                                Dim NewPreguntaRenovacion As New CLS_PreguntasRenovacionInfo
                                NewPreguntaRenovacion.Programador = dtHeaderBook.Rows(0).Item("IdUsuario").ToString
                                NewPreguntaRenovacion.Encuesta = dtHeaderBook.Rows(0).Item("clave_encuesta").ToString
                                NewPreguntaRenovacion.FolioTicket = operationId.ToString
                                NewPreguntaRenovacion.FolioPregunta = item2("NUM_DOC").ToString
                                NewPreguntaRenovacion.Respuestas = dtRespuesta
                                NewPreguntaRenovacion.Pregunta = item2("Pregunta").ToString

                                ' Recording happens before the question is added to the list, so
                                ' an insert failure aborts the whole call and no partial list is
                                ' returned.
                                InsertPreguntasEncuesta(NewPreguntaRenovacion)

                                ListPreguntasEncuesta.Add(NewPreguntaRenovacion)
                            End If
                        Next
                    End If

                End If

                Return ListPreguntasEncuesta
            End If



            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("getPreguntas:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the ticket's stored 'Renovacion' answer from dbENC852, or an empty string when the
    ''' helper returns Nothing.
    ''' </summary>
    Function GetRespuestaPregunta(operationId As Integer) As String
        Try
            Dim StrSql As New Text.StringBuilder
            StrSql.AppendLine("SELECT")
            ' The WHERE clause requires NUM_DOC > 0, so NUM_DOC is never NULL here and every NULL
            ' answer comes back as 'Sin Respuesta'.
            StrSql.AppendLine("CASE WHEN Respuesta IS NULL AND NUM_DOC IS NOT NULL THEN 'Sin Respuesta' ELSE Respuesta END AS Respuesta")
            StrSql.AppendLine("FROM dbENC852")
            StrSql.AppendLine("WHERE ")
            StrSql.AppendLine("NUM_DOC > 0 ")
            StrSql.AppendLine($"AND Folioticket = {operationId}")
            StrSql.AppendLine("AND Encuesta = 'Renovacion'")
            Dim res As String = SqlHelper.ExecuteScalar(StrSql.ToString, [GLOBAL].CONFIG.SystemConnectionString)
            Return IIf(res Is Nothing, "", res)

        Catch ex As Exception
            Throw New Exception(String.Format("GetObjectPregunta:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 without writing when GetObjectPregunta already counts a row; otherwise it returns
    ''' the InsertinBook result. FolioTicket and FolioPregunta must parse as Int32, or Convert
    ''' throws. The existence check filters on Encuesta = 'Renovacion', while the insert stores
    ''' Pregunta.Encuesta.
    ''' </summary>
    Function InsertPreguntasEncuesta(Pregunta As CLS_PreguntasRenovacionInfo) As Integer
        Try
            If GetObjectPregunta(Convert.ToInt32(Pregunta.FolioTicket.ToString), Convert.ToInt32(Pregunta.FolioPregunta.ToString)) = 0 Then
                Dim ListFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Folioticket", Pregunta.FolioTicket.ToString, 2))
                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Encuesta", Pregunta.Encuesta.ToString, 2))
                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Programador", Pregunta.Programador.ToString, 2))

                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Pregunta", Pregunta.FolioPregunta.ToString, 2))
                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaEnvio", Date.Now.ToString, 1))
                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaRespuesta", "0000-00-00", 1))
                ListFields.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", "0", 3))
                ' When LoginUser is blank, the current global user is left as it is.
                If Not String.IsNullOrWhiteSpace(LoginUser) Then [GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuaurioByLogin_(LoginUser)
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("LORVAVEX911_EncuestaResp", ListFields, Nothing, [GLOBAL].CONFIG.SystemConnectionString)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New Exception($"InsertPreguntasEncuesta: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Counts live 'Renovacion' rows in dbENC852 for this ticket and question;
    ''' InsertPreguntasEncuesta treats 0 as not yet recorded.
    ''' </summary>
    Public Function GetObjectPregunta(operationId As Integer, FolioPregunta As Integer) As Integer
        Try
            Dim StrSql As New Text.StringBuilder
            StrSql.AppendLine("SELECT ")
            StrSql.AppendLine("* ")
            StrSql.AppendLine("FROM dbENC852")
            StrSql.AppendLine("WHERE ")
            StrSql.AppendLine("NUM_DOC > 0 ")
            StrSql.AppendLine("AND Encuesta = 'Renovacion' ")
            StrSql.AppendFormat("AND Folioticket = {0} ", operationId)
            StrSql.AppendFormat("AND Pregunta = {0} ", FolioPregunta)
            Dim dt = SqlHelper.ExecuteDatatable(StrSql.ToString, [GLOBAL].CONFIG.SystemConnectionString)
            Return dt.Rows.Count

        Catch ex As Exception
            Throw New Exception(String.Format("GetObjectPregunta:{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' After this runs, GetObjectPregunta counts 0 for the ticket, so the next GetPreguntas call
    ''' records its questions again.
    ''' </summary>
    Sub DeleteEncuestaResp(operationId As Integer)
        Try

            ' Does nothing unless both LicenseSerial and ProjectName equal these literal values.
            If [GLOBAL].CONFIG.LicenseSerial = "EJEMPLO-1111-1111-1111" AndAlso [GLOBAL].CONFIG.ProjectName = "EMPRESA EJEMPLO [AZURE]" Then

                Dim StrSql As New Text.StringBuilder
                StrSql.AppendLine($"IF EXISTS(SELECT 1 FROM DBENC852 WHERE NUM_DOC > 0 AND Folioticket = {operationId} AND Encuesta = 'Renovacion')")
                ' Rows that are already negative fail NUM_DOC > 0, so a second call leaves them
                ' negative.
                StrSql.AppendLine($"BEGIN UPDATE DBENC852 SET NUM_DOC = NUM_DOC * (-1) WHERE NUM_DOC > 0 AND Folioticket = {operationId} AND Encuesta = 'Renovacion' END")
                SqlHelper.ExecuteNonQuery(StrSql.ToString, [GLOBAL].CONFIG.SystemConnectionString)

            End If

        Catch ex As Exception
            Throw New Exception($"DeleteEncuestaResp: {ex.Message}")
        End Try
    End Sub

End Class
