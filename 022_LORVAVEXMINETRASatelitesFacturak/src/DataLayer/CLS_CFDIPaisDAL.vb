' Fills the CFDIPais country book from an incoming DataTable and reads its keys back. VerifyData
' builds a single batch that adds each unseen Clave with its postal-code and tax-identity formats,
' assigns num_doc from cve_enc and sets the folio in dbconf_bloq past the highest num_doc.
' GetPaisHelp returns the id of the book's help entry, creating it when it does not exist yet.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDIPaisDAL

    ''' <summary>
    ''' This name is used as the SQL table, as the dbconf_bloq des_bloq value and in the name
    ''' AYUDA-CFDIPais, so those three must stay in step.
    ''' </summary>
    Dim m_BookName As String = "CFDIPais"
    Property ConnectionString As String
    Sub New()
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Function VerifyData(ByVal TablaPais As DataTable) As Boolean
        Dim sql As New StringBuilder

        'Insertar Paises
        If TablaPais IsNot Nothing AndAlso TablaPais.Rows.Count > 0 Then
            For Each rowPais As DataRow In TablaPais.Rows
                sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", rowPais(0).ToString.Replace("'", "''"), m_BookName))
                sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, FormatoCP, FormatoIdentidadTributaria, ValidacionIdentidadTributaria)", m_BookName))
                ' Row columns are read by position: 0 Clave, 1 Descripcion, 2 FormatoCP, 3
                ' FormatoIdentidadTributaria, 4 ValidacionIdentidadTributaria. Any reordering of
                ' the source table changes what is stored.
                sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}', '{5}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, rowPais(0).ToString.Replace("'", "''"), rowPais(1).ToString.Replace("'", "''"), rowPais(2).ToString.Replace("'", "''"), rowPais(3).ToString.Replace("'", "''"), rowPais(4).ToString.Replace("'", "''")))
            Next

            ' This runs after every insert, so new rows have num_doc set before the maximum is
            ' taken; a maximum of 240 makes fol_act 241.
            sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sql.AppendLine("declare @NextFolio int")
            sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If

        ' Execution happens even when the input was null or empty, in which case the command text
        ' is empty.
        SqlHelper.ExecuteNonQuery(sql.ToString, Me.ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable
        Dim sSQL As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
    End Function

    Public Function GetPaisHelp() As Integer
        Try
            'Revisamos si tenemos definida la AYUDA
            Dim cBookDAL As New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            Dim lBookClave As Integer = cBookDAL.GetBookId(m_BookName)
            Dim HelpName As String = "AYUDA-" & m_BookName

            ' The book must have an id above zero; otherwise the function ends without a Return
            ' and yields 0.
            If lBookClave > 0 Then
                Dim cHelpBLL As New CLS_HELP
                Dim EntityHelpParameter As New CLS_TabEstInfo With {.Description = HelpName}
                Dim arHelp As List(Of CLS_TabEstInfo) = cHelpBLL.FindBy(EntityHelpParameter)
                If arHelp IsNot Nothing AndAlso arHelp.Count > 0 Then
                    'Regresamos el ID
                    Return arHelp(0).Id
                End If

                'REVISAMOS SI TENEMOS QUE DAR DE ALTA
                'la AYUDA
                Dim MaestraDAL As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                With EntityHelpParameter
                    .Field1 = "Clave"
                    .Field2 = "Descripcion"
                    ' For example, book id 9 gives the help code AF4-9.
                    .Code = "AF4-" & lBookClave
                    .Header1 = "Clave"
                    .Header2 = "Descripcion"
                    .TableName = MaestraDAL.GetHeaderTableName(Me.m_BookName)
                    Return cHelpBLL.Insert(EntityHelpParameter)
                End With

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
End Namespace
