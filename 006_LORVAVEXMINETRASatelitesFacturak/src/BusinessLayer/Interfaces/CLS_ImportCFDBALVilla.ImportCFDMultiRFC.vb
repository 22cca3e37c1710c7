' Builds the import folder path for the current company by reading EmpresasVILLAConfig.xml from
' the working directory, finding the row whose RFC matches the company's RFC, and appending a
' project and RFC suffix. It also reports a multi-RFC import's outcome as a Boolean.
Imports System.data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Library.Reflection
Imports LORVAVEX.MINETRA.Library.Utilities
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces


Imports System.xml.serialization
Imports System.IO
Imports System.Xml

Namespace BusinessLayer.Interfaces
    Partial Public Class CLS_ImportCFDBALVilla

#Region "Method"


        ''' <summary>
        ''' Returns Nothing when the table or a matching row is missing, or when any exception is
        ''' caught, and "" when the file holds no tables.
        ''' </summary>
        Private Function getRuta() As String
            getRuta = Nothing
            Dim dt As New System.Data.DataTable
            Dim ds As System.Data.DataSet
            Dim configFile As String = String.Empty
            Try
                configFile = $"{Environment.CurrentDirectory}\EmpresasVILLAConfig.xml"

                ' Creates an empty config file when none exists, so the read below has a file to
                ' open.
                If Not File.Exists(configFile) Then
                    Dim wr As New StreamWriter(configFile)
                    wr.Close()

                End If

                Dim TrxBAL As New CLS_CompaniaBAL


                Dim TrxI As New CLS_CompaniaInfo
                TrxI = TrxBAL.GetCompaniaInfo

                ds = New DataSet()
                ds.ReadXml(configFile)

                Dim CodeProyect As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    If ds.Tables.Contains("ImportacionVillaCeroValidaNet") Then
                        ' Doubles single quotes so the RFC stays a valid string literal in the
                        ' Select filter; a Nothing RFC becomes "".
                        Dim rfcFilter As String = If(TrxI.Rfc, "").Replace("'", "''")
                        Dim dr As System.Data.DataRow() = ds.Tables("ImportacionVillaCeroValidaNet").Select($"RFC ='{rfcFilter}'")
                        If dr.Count > 0 Then
                            ' Only the first matching row is used; RutaFolder "C:\Imp", project
                            ' "P1" and RFC "ABC" give "C:\Imp\Proyecto-P1-ABC".
                            Return $"{dr(0)("RutaFolder").ToString}\Proyecto-{CodeProyect}-{TrxI.Rfc}"
                        End If
                    End If

                Else
                    MessageBox.Show("El archivo no tiene registros en EmpresasVILLAConfig.xml ")
                    Return ""
                End If
            Catch ex As Exception

            End Try

        End Function


        Public Function ImportCFD_MultiRFC(ByVal XMLPath As String, Version As String, ByVal Row As DataRow) As Boolean
            ' Succeeds whenever ImportCfdEx_MultiRFC returns any non-Nothing result.
            Return IIf(ImportCfdEx_MultiRFC(XMLPath, Version, Row) IsNot Nothing, True, False)
        End Function


#End Region
    End Class
End Namespace
