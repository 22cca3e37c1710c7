' Keeps the CCELocalidad catalog table in step with rows from a DataTable and reads it back.
' VerifyData sends one batch of guarded inserts, then fills num_doc on new rows and moves this
' book's folio in dbconf_bloq past the highest num_doc. GetCatalogo lists the stored locality
' keys. GetCCELocalidadHelp finds or creates the help entry for the book. Every method uses
' ConnectionString, which the constructor takes from global configuration when it is present.
Imports System.Text
Imports LORVAVEX.PROCNASA

Namespace DataLayer
Public Class CLS_CCELocalidadDAL

    ''' <summary>
    ''' Serves as the table name in each statement, as the des_bloq key in dbconf_bloq and as the
    ''' suffix of the help code.
    ''' </summary>
    Private m_BookName As String = "CCELocalidad"
    Public Property ConnectionString As String

    ''' <summary>
    ''' If the global configuration or its connection string is missing, ConnectionString stays
    ''' Nothing and the caller must set it before calling any method.
    ''' </summary>
    Public Sub New()
        If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso
            Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value fits inside a T-SQL string literal, for example O'Neil
    ''' becomes O''Neil. Nothing and DBNull become empty text.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Expects columns in the order key, Estado, Descripcion. A row whose Localidad and Estado
    ''' already exist together is skipped, not updated, so reruns add only new entries. Returns
    ''' True whatever the batch changed.
    ''' </summary>
    Public Function VerifyData(ByVal TablaLocalidad As DataTable) As Boolean

        Dim sqlBuilder As New StringBuilder()

        If Not TablaLocalidad Is Nothing AndAlso TablaLocalidad.Rows.Count > 0 Then
            For Each row As DataRow In TablaLocalidad.Rows
                ' The IF covers only the one INSERT written on the next two lines, so no statement
                ' may be placed between them. A duplicate inside the same input table is skipped
                ' as well, because its check runs after the earlier insert in the same batch.
                sqlBuilder.AppendLine(String.Format("if not exists(select num_doc from {1} where Localidad = '{0}' and Estado = '{2}') ", SqlText(row(0)), m_BookName, SqlText(row(1))))
                sqlBuilder.AppendLine(String.Format("insert into {0}(Usuario, Localidad, Estado, Descripcion)", m_BookName))
                sqlBuilder.AppendLine(String.Format("values('{0}', '{1}', '{2}','{3}')", SqlText(PROCNASA.GLOBAL.gUsuario.Iniciales), SqlText(row(0)), SqlText(row(1)), SqlText(row(2))))
            Next
            ' New rows take num_doc from cve_enc. If the largest num_doc is then 41, fol_act
            ' becomes 42.
            sqlBuilder.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sqlBuilder.AppendLine("declare @NextFolio int")
            sqlBuilder.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sqlBuilder.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If

        ' With a null or empty table nothing is appended, yet this call still runs.
        DataAccess.SqlHelper.ExecuteNonQuery(sqlBuilder.ToString, ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable

        Dim sql As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Localidad")
        Return DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)

    End Function

    Public Function GetCCELocalidadHelp() As Integer
        Dim id_Help As Integer
        Try

            Dim BLL As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
            BLL.ConnectionString = ConnectionString
            ' If the book is not registered (id 0 or less), the method skips all help work and
            ' returns 0.
            Dim idLibro = BLL.GetBookId(m_BookName)
            Dim Code = "AYUDA-" & m_BookName

            If idLibro > 0 Then

                Dim Table_bll As New CoreFoundation.eBook.DataLayer.CLS_HELP
                Dim info As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                info.Description = Code

                ' Only the first match is used. When nothing matches, the same info object is
                ' filled and inserted, so the new entry keeps the AYUDA- Description that this
                ' search uses.
                Dim listaTab As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = Table_bll.FindBy(info)
                If Not listaTab Is Nothing AndAlso listaTab.Count > 0 Then
                    id_Help = listaTab(0).Id
                Else
                    Dim _MaestraBLL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    _MaestraBLL.ConnectionString = ConnectionString
                    With info
                        .Field1 = "Localidad"
                        .Field2 = "Estado"
                        .Field3 = "Descripcion"
                        .Code = "AF4-" & Code
                        .Header1 = "Localidad"
                        .Header2 = "Estado"
                        .Header3 = "Descripcion"
                        .TableName = _MaestraBLL.GetHeaderTableName(m_BookName)

                    End With

                    id_Help = Table_bll.Insert(info)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return id_Help
    End Function

End Class
End Namespace
