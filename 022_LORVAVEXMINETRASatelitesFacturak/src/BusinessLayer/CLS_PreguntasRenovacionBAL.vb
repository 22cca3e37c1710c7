' Business wrapper for renewal questions and their survey responses. Every method forwards its
' arguments to one CLS_PreguntasRenovacionDAL created in the constructor and returns its result
' unchanged, adding no checks.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer


Namespace BusinessLayer

    Public Class CLS_PreguntasRenovacionBAL
        Protected PreguntasRenovacionDAL As CLS_PreguntasRenovacionDAL
        ''' <summary>
        ''' The base address ends in "?", so callers can append query parameters directly.
        ''' </summary>
        Public LinkResponse As String = "https://www.empresa.example/respuestas/Respuesta.aspx?"

        Sub New()

            ' A single data-layer instance is created per object and shared by all methods.
            PreguntasRenovacionDAL = New CLS_PreguntasRenovacionDAL()
        End Sub
        Public Function GetPreguntas(ByVal operationId As Integer) As List(Of CLS_PreguntasRenovacionDAL.CLS_PreguntasRenovacionInfo)
            Return PreguntasRenovacionDAL.GetPreguntas(operationId)
        End Function


        Public Function InsertPreguntasEncuesta(ByVal Pregunta As CLS_PreguntasRenovacionDAL.CLS_PreguntasRenovacionInfo) As Integer
            Return PreguntasRenovacionDAL.InsertPreguntasEncuesta(Pregunta)
        End Function

        Public Function GetObjectPregunta(ByVal operationId As Integer, ByVal FolioPregunta As Integer) As Integer
            Return PreguntasRenovacionDAL.GetObjectPregunta(operationId, FolioPregunta)
        End Function

        Public Function GetRespuestaPregunta(ByVal operationId As Integer) As String
            Return PreguntasRenovacionDAL.GetRespuestaPregunta(operationId)
        End Function

        Public Sub DeleteEncuestaResp(ByVal operationId As Integer)
            PreguntasRenovacionDAL.DeleteEncuestaResp(operationId)
        End Sub

    End Class
End Namespace
