' Fills the CFDIAduana table from a DataTable of Clave and Descripcion rows and returns its list
' of Clave values. VerifyData's batch inserts only unseen Clave values, fills null num_doc from
' cve_enc, then sets fol_act in dbconf_bloq to one above the largest num_doc. GetCatalogo returns
' only rows whose num_doc is above zero.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIAduanaDAL
        ' ----------------------------------------------------------------------
        ' Propiedades
        ' ----------------------------------------------------------------------
        Private m_BookName As String = "CFDIAduana"

        Private _ConnectionString As String
        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

        Public Sub New()
            ' ConnectionString stays Nothing unless a non-empty global system connection string is
            ' available.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(value As Object) As String
            ' Doubles quotes; null and DBNull become an empty string.
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Guardar Datatable
        ''' </summary>
        ''' <param name="TablaAduana"></param>
        ''' <returns></returns>
        Public Function VerifyData(TablaAduana As DataTable) As Boolean
            Dim Statement As New System.Text.StringBuilder

            ' Column 0 is Clave and column 1 Descripcion. Null or empty input sends an empty
            ' batch.
            If TablaAduana IsNot Nothing AndAlso TablaAduana.Rows.Count > 0 Then

                For Each fila As DataRow In TablaAduana.Rows

                    ' Clave alone decides duplicates, and a Clave repeated in the input is
                    ' inserted only for its first row.
                    Statement.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ",
                                                      SqlText(fila.Item(0)), m_BookName))

                    Statement.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))

                    Statement.AppendLine(String.Format("values('{0}', '{1}', '{2}')",
                                                       SqlText([GLOBAL].gUsuario.Iniciales),
                                                       SqlText(fila.Item(0)),
                                                       SqlText(fila.Item(1))))
                Next

                Statement.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

                Statement.AppendLine("declare @NextFolio int")
                ' Example: a largest num_doc of 15 sets fol_act to 16.
                Statement.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))

                Statement.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))

            End If

            SqlHelper.ExecuteNonQuery(Statement.ToString, ConnectionString)

            ' True is returned on any run that does not throw.
            Return True
        End Function ' VerifyData

        ''' <summary>
        ''' Obtiene el catalogo
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCatalogo() As DataTable
            Dim Statement As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")

            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

    End Class
End Namespace
