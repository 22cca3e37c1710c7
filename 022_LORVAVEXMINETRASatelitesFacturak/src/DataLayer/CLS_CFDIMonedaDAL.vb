' Keeps the CFDIMoneda currency book filled from an incoming DataTable and returns its rows as
' plain text or as CLS_CFDIMonedaInfo entities. VerifyData builds one batch that adds unseen keys,
' copies cve_enc into empty num_doc values and sets the book's folio in dbconf_bloq to one past
' the highest num_doc. GetMonedaHelp finds the help entry named AYUDA-CFDIMoneda or creates it for
' the registered book. GetMonedas resolves the header table through CLS_MAESTRA and maps each row
' through GetEntityObject.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDIMonedaDAL
    Inherits CLS_BaseDataObject

#Region " PROPIEDADES "
    ''' <summary>
    ''' The book name is used as the table in VerifyData and GetCatalogo, as the des_bloq key, and
    ''' to look up the header table and the help name.
    ''' </summary>
    Dim m_BookName As String = "CFDIMoneda"
    Property ConnectionString As String
#End Region

#Region " CONSTRUCTORES "
    ''' <summary>
    ''' ConnectionString is left Nothing when no system connection string is configured.
    ''' </summary>
    Sub New()
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
#End Region

    Public Function VerifyData(ByVal TablaMoneda As DataTable) As Boolean
        Dim sql As New StringBuilder
        'Insertar Monedas
        If TablaMoneda IsNot Nothing AndAlso TablaMoneda.Rows.Count > 0 Then
            For Each rowMoneda As DataRow In TablaMoneda.Rows
                ' Columns are read by position: 0 Clave, 1 Descripcion, 2 Decimales. Doubling each
                ' quote keeps an apostrophe in a value from ending the SQL literal, and the IF
                ' guards only the insert that follows it.
                sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", rowMoneda(0).ToString.Replace("'", "''"), m_BookName))
                sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Decimales)", m_BookName))
                sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, rowMoneda(0).ToString.Replace("'", "''"), rowMoneda(1).ToString.Replace("'", "''"), rowMoneda(2).ToString.Replace("'", "''")))
            Next

            ' Once all rows are queued, num_doc is taken from cve_enc, then fol_act becomes the
            ' maximum num_doc plus one, so a maximum of 15 sets the folio to 16.
            sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sql.AppendLine("declare @NextFolio int")
            sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If

        ' The batch is sent even when nothing was appended.
        SqlHelper.ExecuteNonQuery(sql.ToString, Me.ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable
        Dim sSQL As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
    End Function

    Public Function GetMonedaHelp() As Integer
        Try
            'Revisamos si tenemos definida la AYUDA
            Dim cBookDAL As New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            Dim lBookClave As Integer = cBookDAL.GetBookId(m_BookName)
            Dim HelpName As String = "AYUDA-" & m_BookName

            ' An unregistered book, meaning an id of 0 or less, skips both lookup and creation,
            ' and the Integer result falls back to 0.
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
                    ' The code is AF4- followed by the book id, such as AF4-3 for book 3.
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

    Public Function GetMonedas() As List(Of EntityObjects.CLS_CFDIMonedaInfo)
        Dim sSQL As String
        Dim dt As New DataTable
        Dim oList As New List(Of CLS_CFDIMonedaInfo)

        Try
            Dim masterDAL As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim headerName As String = masterDAL.GetHeaderTableName(m_BookName)
            ' If no header table is found, the query is skipped and an empty list is returned, not
            ' Nothing.
            If Not String.IsNullOrEmpty(headerName) Then
                ' Only rows with num_doc above zero are mapped, the same rule GetCatalogo applies.
                sSQL = String.Format("select * from {0} where num_doc > 0", headerName)
                dt = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        oList.Add(Me.GetEntityObject(row))

                    Next
                End If

            End If

            Return oList
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function GetEntityObject(ByVal row As DataRow) As CLS_CFDIMonedaInfo
        Dim oInfo As CLS_CFDIMonedaInfo = Nothing

        If row IsNot Nothing Then
            'Forzado forzado forzado hasta que se corrija la configuracion del libro en el ingreso!
            oInfo = New CLS_CFDIMonedaInfo
            oInfo.Clave = row.Item(CLS_CFDIMonedaInfo.DB_CVE_KEY)
            oInfo.Descripcion = row.Item(CLS_CFDIMonedaInfo.DB_DESC_KEY).ToString
            oInfo.Decimales = row.Item(CLS_CFDIMonedaInfo.DB_Decimales_Key)
        End If

        Return oInfo

    End Function

End Class
End Namespace
