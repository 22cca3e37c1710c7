' Reads configuration from the header table that CLS_MAESTRA resolves for the book name in
' BookName. Both public operations first resolve that table name and throw if it is empty. They
' then read the first row whose num_doc is above 0: one returns only its num_doc, the other copies
' its columns into a CLS_XMLNavisionInfo.
Option Strict On
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text

Namespace DataLayer.Interfaces
    Public Class CLS_XMLNavisionDAO
        Inherits CLS_BaseDataObject
        Public Const BookName As String = "NavisionCfg"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns the num_doc of a row with num_doc above 0, or 0 when there is none. The IF
        ''' EXISTS branch makes the batch always return a value, so CInt never receives a null
        ''' scalar.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim strTableName As String = objMaestra.GetHeaderTableName(BookName)
                If Not (String.IsNullOrEmpty(strTableName)) Then
                    Dim sbSQL As New StringBuilder
                    ' The table name is formatted into the SQL text, because a table name cannot
                    ' be passed as a parameter.
                    sbSQL.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", strTableName))
                    sbSQL.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", strTableName))
                    sbSQL.AppendLine("else")
                    sbSQL.AppendLine("select 0;")
                    Return CInt(SqlHelper.ExecuteScalar(sbSQL.ToString, ConnectionString))
                Else
                    ' This throw is inside the Try, so the caller gets it re-wrapped with the
                    ' method name prefixed.
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim strError As String = String.Format("CLS_XMLNavisionDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

        Public Function NavisionConfiguration() As CLS_XMLNavisionInfo
            Return Me.NavisionConfiguration(New CLS_XMLNavisionInfo)
        End Function

        ''' <summary>
        ''' Fills the given object and returns that same instance. Columns that are DBNull leave the
        ''' object's existing values in place. When no row matches, the object comes back unchanged.
        ''' </summary>
        Public Function NavisionConfiguration(NavisionConfigurationInfo As CLS_XMLNavisionInfo) As CLS_XMLNavisionInfo
            Try
                Dim dt As DataTable
                Dim dr As DataRow
                Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim strTableName As String = objMaestra.GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(strTableName) Then
                    Throw New Exception(String.Format("No existe book {0}...", BookName))
                End If
                dt = SqlHelper.ExecuteDatatable(String.Format("Select Top 1 * from {0} where (num_doc > 0);", strTableName), Me.ConnectionString)
                If (dt IsNot Nothing And dt.Rows.Count > 0) Then
                    dr = dt.Rows(0)
                    With NavisionConfigurationInfo
                        If (Not IsDBNull(dr.Item("CondicionesPago"))) Then .CondicionesPago = CStr(dr.Item("CondicionesPago"))
                        If (Not IsDBNull(dr.Item("MetodoPago"))) Then .MetodoPago = CStr(dr.Item("MetodoPago"))
                        If (Not IsDBNull(dr.Item("FormaPago"))) Then .FormaPago = CStr(dr.Item("FormaPago"))
                        If (Not IsDBNull(dr.Item("Serie"))) Then .Serie = CStr(dr.Item("Serie"))
                        ' ISHPorciento and Paridad are converted without a DBNull check, so a null
                        ' in either column makes CDbl throw.
                        .ISHPorciento = CDbl(dr.Item("ISHPorciento"))
                        .Paridad = CDbl(dr.Item("Paridad"))
                        If (Not IsDBNull(dr.Item("SucursalId"))) Then .Sucursal = CInt(dr.Item("SucursalId"))
                        If (Not IsDBNull(dr.Item("DirectorioDeEntrada"))) Then .DirectorioEntrada = CStr(dr.Item("DirectorioDeEntrada"))
                        If (Not IsDBNull(dr.Item("DirectorioDeSalida"))) Then .DirectorioSalida = CStr(dr.Item("DirectorioDeSalida"))
                    End With
                End If
                Return NavisionConfigurationInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
