' Loads the CFDIMetodoPago catalog book from an incoming DataTable and reads it back as lookup
' data. VerifyData sends one SQL batch that adds missing keys, fills num_doc and moves the book's
' folio forward in dbconf_bloq. GetCatalogo and GetSimpleHelpTable read the stored rows.
' GetMetodoPagoHelp finds or creates the help entry named after the book.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDIMetodoPagoDAL

    ''' <summary>
    ''' The book name is used as the table name in the SQL, as the des_bloq key in dbconf_bloq and
    ''' as part of the help name, so all three must match.
    ''' </summary>
    Dim m_BookName As String = "CFDIMetodoPago"
    Property ConnectionString As String
    ''' <summary>
    ''' If the global configuration or its connection string is missing, ConnectionString stays
    ''' Nothing until a caller assigns it through the property.
    ''' </summary>
    Sub New()
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Function VerifyData(ByVal TablaMetodoPago As DataTable) As Boolean
        Dim sql As New StringBuilder
        'Insertar forma pago
        If TablaMetodoPago IsNot Nothing AndAlso TablaMetodoPago.Rows.Count > 0 Then
            For Each rowFormaPago As DataRow In TablaMetodoPago.Rows
                ' Input rows are read by position: column 0 is Clave and column 1 is Descripcion.
                ' A T-SQL IF covers only the next statement, so the insert must stay directly
                ' after this line. A Clave that is already stored is skipped.
                sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", rowFormaPago(0).ToString.Replace("'", "''"), m_BookName))
                sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                sql.AppendLine(String.Format("values('{0}', '{1}', '{2}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, rowFormaPago(0).ToString.Replace("'", "''"), rowFormaPago(1).ToString.Replace("'", "''")))

            Next

            ' This runs once, after all the inserts. New rows take num_doc from cve_enc, then
            ' fol_act is set to the highest num_doc plus one; for example, a maximum of 7 gives 8.
            sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sql.AppendLine("declare @NextFolio int")
            sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If

        ' If the table is null or empty, the builder stays empty and an empty command text is
        ' still passed to SqlHelper. The function returns True whenever no exception is raised.
        SqlHelper.ExecuteNonQuery(sql.ToString, Me.ConnectionString)
        Return True
    End Function


    Public Function GetCatalogo() As DataTable
        Dim sSQL As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
    End Function
    Public Function GetMetodoPagoHelp() As Integer
        Try
            'Revisamos si tenemos definida la AYUDA
            Dim cBookDAL As New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            Dim lBookClave As Integer = cBookDAL.GetBookId(m_BookName)
            Dim HelpName As String = "AYUDA-" & m_BookName

            ' When GetBookId returns 0 or less, no Return is reached, so the caller gets the
            ' Integer default 0.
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
                    ' The help code joins AF4- with the book id; for example, book 12 gives
                    ' AF4-12.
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

    Public Function GetSimpleHelpTable() As DataTable
        Dim MaestraDAL As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
        Dim headerTableName As String = MaestraDAL.GetHeaderTableName(Me.m_BookName)
        ' An empty header table name means the book could not be resolved, and the method throws
        ' rather than building a query with no table.
        If Not String.IsNullOrEmpty(headerTableName) Then
            Dim sSQL As String = String.Format("select {0}, {1}, {2} from {3} where {0} > 0 order by {1};", CLS_CFDIMetdoPagoInfo.DB_ID_KEY, CLS_CFDIMetdoPagoInfo.DB_CVE_KEY, CLS_CFDIMetdoPagoInfo.DB_DESC_KEY, headerTableName)
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
        Else
            Throw New Exception(String.Format("No encontré la talba de encabezado del book [{0}]", Me.m_BookName))
        End If
    End Function

End Class
End Namespace
