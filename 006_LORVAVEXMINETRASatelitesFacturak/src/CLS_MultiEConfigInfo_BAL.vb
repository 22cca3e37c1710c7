' Thin business layer over CLS_MultiEConfigInfo_DAL. A constructor picks the default or a given
' file path, and every call forwards to that DAL.
Option Strict On
Option Explicit On
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities

Public Class CLS_MultiEConfigInfo_BAL

    Private _MultiEConfigInfoDAL As CLS_MultiEConfigInfo_DAL

    Public Sub New()

        _MultiEConfigInfoDAL = New CLS_MultiEConfigInfo_DAL()

    End Sub
    Public Sub New(ByVal pathFile As String)

        _MultiEConfigInfoDAL = New CLS_MultiEConfigInfo_DAL(pathFile)

    End Sub
    Public Function GetConfiguration() As CLS_COMPANIES_Info

        Return _MultiEConfigInfoDAL.GetConfiguration()

    End Function

    Public Sub SaveToFile(ByVal historicsConfiguration As CLS_COMPANIES_Info)

        Try
            _MultiEConfigInfoDAL.SaveToFile(historicsConfiguration)

        Catch ex As Exception

            ' Wraps the DAL error with the method name and keeps it as the inner exception.
            Throw New Exception(String.Format("SaveToFile: {0}", ex.Message), ex)

        End Try

    End Sub

    Public Function LoadFromFile() As CLS_COMPANIES_Info

        Return _MultiEConfigInfoDAL.LoadFromFile()

    End Function


End Class
