' Passes renewal-survey question calls straight through to CLS_PreguntasRenovacionDAL, adding no
' checks, conversions or error handling of its own.
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_PreguntasRenovacionDAL

Namespace BusinessLayer
    Public Class CLS_PreguntasRenovacionBAL

        ''' <summary>
        ''' Public and mutable base address that ends with the query separator "?".
        ''' </summary>
        Public LinkResponse As String = "https://www.renovaciones.example/respuestas/Respuesta.aspx?"
        ''' <summary>
        ''' Created once per BAL in the constructor and shared by every method; Protected, so
        ''' derived classes can reach it.
        ''' </summary>
        Protected PreguntasRenovacionDAL As CLS_PreguntasRenovacionDAL

        Sub New()
            PreguntasRenovacionDAL = New CLS_PreguntasRenovacionDAL()
        End Sub

        Public Function GetPreguntas(ByVal operationId As Integer) As List(Of CLS_PreguntasRenovacionInfo)
            Return PreguntasRenovacionDAL.GetPreguntas(operationId)
        End Function
        Public Function InsertPreguntasEncuesta(ByVal Pregunta As CLS_PreguntasRenovacionInfo) As Integer
            Return PreguntasRenovacionDAL.InsertPreguntasEncuesta(Pregunta)
        End Function

        ''' <summary>
        ''' Returns the DAL's integer for the given operation and question folio unchanged.
        ''' </summary>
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
