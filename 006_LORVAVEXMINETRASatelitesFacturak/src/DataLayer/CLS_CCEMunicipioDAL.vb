' Loads Municipio, Estado and Descripcion rows into the CCEMunicipio table, serves lists from it,
' and resolves its help id. VerifyData sends a single batch: a guarded insert for each input row,
' then a fill of null num_doc from cve_enc, then fol_act in dbconf_bloq set to the highest num_doc
' plus one. Both readers skip rows whose num_doc is not above zero, so rows become visible only
' after that fill. The help routine first looks up the book id, then an existing help, and creates
' one only when none is found.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_CCEMunicipioDAL
        ' ----------------------------------------------------------------------
        ' Propiedades
        ' ----------------------------------------------------------------------
        Private m_BookName As String = "CCEMunicipio"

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
            ' ConnectionString is only seeded when the global configuration exists and carries a
            ' non-empty system connection string; otherwise the caller must assign it.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(value As Object) As String
            ' Quotes are doubled for embedding in '...' literals, and null or DBNull turns into an
            ' empty string.
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Guardar Datatable
        ''' </summary>
        ''' <param name="TablaMunicipio"></param>
        ''' <returns></returns>
        Public Function VerifyData(TablaMunicipio As DataTable) As Boolean
            Dim Statement As New System.Text.StringBuilder

            ' The input is positional: column 0 is inserted as Municipio, 1 as Estado and 2 as
            ' Descripcion. When the table is null or has no rows, an empty command is executed.
            If TablaMunicipio IsNot Nothing AndAlso TablaMunicipio.Rows.Count > 0 Then

                For Each fila As DataRow In TablaMunicipio.Rows

                    ' Duplicate check is on Municipio and Estado. Because statements run in order, a
                    ' key repeated within the input is inserted once.
                    Statement.AppendLine(String.Format("if not exists(select num_doc from {1} where Municipio = '{0}' and Estado = '{2}') ",
                                                      SqlText(fila.Item(0)), m_BookName, SqlText(fila.Item(1))))

                    Statement.AppendLine(String.Format("insert into {0}(Usuario, Municipio, Estado, Descripcion)", m_BookName))

                    ' Usuario is the same for every row: the initials of the current global user.
                    Statement.AppendLine(String.Format("values('{0}', '{1}', '{2}','{3}')",
                                                       SqlText([GLOBAL].gUsuario.Iniciales),
                                                       SqlText(fila.Item(0)),
                                                       SqlText(fila.Item(1)),
                                                       SqlText(fila.Item(2))))
                Next

                ' Placed after all inserts so that rows still lacking num_doc are numbered in the
                ' same batch before the folio is computed from them.
                Statement.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

                Statement.AppendLine("declare @NextFolio int")
                ' Example: with num_doc values 3, 9 and 12, @NextFolio is 12 and fol_act becomes
                ' 13.
                Statement.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))

                Statement.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))

            End If

            SqlHelper.ExecuteNonQuery(Statement.ToString, ConnectionString)

            ' Returns True whenever execution does not throw; it does not report how many rows
            ' were added.
            Return True
        End Function ' VerifyData

        ''' <summary>
        ''' Obtiene el catalogo
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCatalogo() As DataTable
            Dim Statement As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Municipio")

            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        ''' Obtener DataTable de 2 columnas (Estado, Descripcion) de acuerdo al estado
        ''' </summary>
        ''' <param name="Estado"></param>
        ''' <returns></returns>
        Public Function GetCatalogoEstNDesc(Estado As String) As DataTable
            ' Both selected columns are Estado and Descripcion, and Estado is also the filter, so
            ' every returned Estado equals the argument. Rows with num_doc of zero or less are
            ' excluded.
            Dim Statement As String = String.Format("select {0}, {1} from {2} where num_doc > 0 and {3}='{4}';", "Estado", "Descripcion", m_BookName, "Estado", SqlText(Estado))
            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        ''' Obtiene la Ayuda de CCEMunicipio
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCCEMunicipioHelp() As Integer
            ' Defaults to 0, which is the result when the book id is not positive.
            Dim AyudaId As Integer
            Try
                Dim bookId As Integer
                Dim DALBloq As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                bookId = DALBloq.GetBookId(m_BookName)
                Dim codeHelp As String = "AYUDA-" & m_BookName
                If bookId > 0 Then
                    Dim helpDal As New CoreFoundation.eBook.DataLayer.CLS_HELP
                    Dim helpInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    helpInfo.Description = codeHelp
                    Dim helps As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = helpDal.FindBy(helpInfo)
                    ' Reuses the first help found under the description; Exit Try jumps to the
                    ' Return.
                    If helps IsNot Nothing AndAlso helps.Count > 0 Then
                        AyudaId = helps(0).Id
                        Exit Try
                    End If
                    ' Otherwise builds a three-column help (Municipio, Estado, Descripcion), codes
                    ' it "AF4-AYUDA-CCEMunicipio", ties it to the header table from CLS_MAESTRA,
                    ' and returns the new id.
                    Dim MAESTRADal As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    helpInfo.Field1 = "Municipio"
                    helpInfo.Field2 = "Estado"
                    helpInfo.Field3 = "Descripcion"
                    helpInfo.Code = "AF4-" & codeHelp
                    helpInfo.Header1 = "Municipio"
                    helpInfo.Header2 = "Estado"
                    helpInfo.Header3 = "Descripcion"
                    helpInfo.TableName = MAESTRADal.GetHeaderTableName(m_BookName)
                    AyudaId = helpDal.Insert(helpInfo)
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return AyudaId
        End Function

    End Class
End Namespace
