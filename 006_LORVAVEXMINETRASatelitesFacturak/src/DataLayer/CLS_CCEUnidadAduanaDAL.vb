' Stores customs-unit codes with their descriptions in the CCEUnidadAduana table, lists the codes,
' and returns or creates the matching help entry. VerifyData builds one SQL batch of conditional
' inserts keyed on UnidadAduana. The batch then fills null num_doc from cve_enc and moves fol_act
' in dbconf_bloq to one past the largest num_doc. GetCatalogo lists only codes whose num_doc is
' above zero, so it sees new rows only once that fill has run.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_CCEUnidadAduanaDAL
        ' ----------------------------------------------------------------------
        ' Propiedades
        ' ----------------------------------------------------------------------
        Private m_BookName As String = "CCEUnidadAduana"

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
            ' Without a global configuration or a non-empty connection string, ConnectionString
            ' stays Nothing until a caller sets it.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(value As Object) As String
            ' Makes a value fit a quoted SQL literal by doubling quotes; null or DBNull yields ''.
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Guardar Datatable
        ''' </summary>
        ''' <param name="TablaUnidad"></param>
        ''' <returns></returns>
        Public Function VerifyData(TablaUnidad As DataTable) As Boolean
            Dim Statement As New System.Text.StringBuilder

            ' Column 0 must hold UnidadAduana and column 1 Descripcion. An empty or null table
            ' produces an empty batch.
            If TablaUnidad IsNot Nothing AndAlso TablaUnidad.Rows.Count > 0 Then

                For Each fila As DataRow In TablaUnidad.Rows

                    ' Existing codes are skipped, and because the statements run in sequence, a
                    ' code repeated in the input is inserted once.
                    Statement.AppendLine(String.Format("if not exists(select num_doc from {1} where UnidadAduana = '{0}') ",
                                                      SqlText(fila.Item(0)), m_BookName))

                    Statement.AppendLine(String.Format("insert into {0}(Usuario, UnidadAduana, Descripcion)", m_BookName))

                    Statement.AppendLine(String.Format("values('{0}', '{1}', '{2}')",
                                                       SqlText([GLOBAL].gUsuario.Iniciales),
                                                       SqlText(fila.Item(0)),
                                                       SqlText(fila.Item(1))))
                Next

                ' Gives num_doc to rows that still lack it, using cve_enc, before the folio is
                ' calculated.
                Statement.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

                Statement.AppendLine("declare @NextFolio int")
                Statement.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))

                ' Example: a largest num_doc of 120 leaves fol_act at 121 for CCEUnidadAduana.
                Statement.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))

            End If

            SqlHelper.ExecuteNonQuery(Statement.ToString, ConnectionString)

            ' True means only that no exception occurred.
            Return True
        End Function ' VerifyData

        ''' <summary>
        ''' Obtiene el catalogo
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCatalogo() As DataTable
            Dim Statement As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "UnidadAduana")

            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        ''' Obtiene la Ayuda de CCEUnidadAduana
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCCEUnidadAduanaHelp() As Integer
            ' Returned as 0 when the book is not found with a positive id.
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
                    ' A help stored under "AYUDA-CCEUnidadAduana" is reused, and creation is
                    ' skipped via Exit Try.
                    If helps IsNot Nothing AndAlso helps.Count > 0 Then
                        AyudaId = helps(0).Id
                        Exit Try
                    End If
                    ' Creates a two-column help (UnidadAduana, Descripcion) with code
                    ' "AF4-AYUDA-CCEUnidadAduana" and returns the id from Insert.
                    Dim MAESTRADal As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    helpInfo.Field1 = "UnidadAduana"
                    helpInfo.Field2 = "Descripcion"
                    helpInfo.Code = "AF4-" & codeHelp
                    helpInfo.Header1 = "UnidadAduana"
                    helpInfo.Header2 = "Descripcion"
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
