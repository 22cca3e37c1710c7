' Keeps the CCELocalidad table in step with an incoming DataTable, reads it back as lookup lists,
' and finds or registers a help entry for it. VerifyData sends one SQL batch that inserts missing
' Localidad/Estado pairs, fills num_doc from cve_enc where it is null, then writes the highest
' num_doc plus one into dbconf_bloq. The catalog readers only return rows whose num_doc is above
' zero. Every query runs against ConnectionString, which the constructor may take from the global
' configuration.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_CCELocalidadDAL
        ' ----------------------------------------------------------------------
        ' Propiedades
        ' ----------------------------------------------------------------------
        Private m_BookName As String = "CCELocalidad"

        Private _ConnectionString As String
        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The connection string is copied only when a global configuration exists and its
        ''' SystemConnectionString is non-empty. Otherwise it stays Nothing, and the caller must set
        ''' ConnectionString before calling any query method.
        ''' </summary>
        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Doubles single quotes so the value can sit inside a '...' SQL literal, e.g. O'Brien
        ''' becomes O''Brien. Convert.ToString turns Nothing and DBNull into an empty string, so a
        ''' missing cell is stored as ''.
        ''' </summary>
        Private Shared Function SqlText(value As Object) As String
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Guardar Datatable
        ''' </summary>
        ''' <param name="TablaLocalidad"></param>
        ''' <returns></returns>
        Public Function VerifyData(TablaLocalidad As DataTable) As Boolean
            Dim Statement As New System.Text.StringBuilder

            ' Columns are read by position: 0 goes to Localidad, 1 to Estado and 2 to Descripcion,
            ' so the caller's table must keep that order. A null or empty table appends nothing
            ' and leaves the batch empty.
            If TablaLocalidad IsNot Nothing AndAlso TablaLocalidad.Rows.Count > 0 Then

                For Each fila As DataRow In TablaLocalidad.Rows

                    ' Rows whose Localidad and Estado already exist together are skipped. Statements
                    ' run in order, so a pair repeated inside the same table is also inserted only once.
                    Statement.AppendLine(String.Format("if not exists(select num_doc from {1} where Localidad = '{0}' and Estado = '{2}') ",
                                                      SqlText(fila.Item(0)), m_BookName, SqlText(fila.Item(1))))

                    Statement.AppendLine(String.Format("insert into {0}(Usuario, Localidad, Estado, Descripcion)", m_BookName))

                    Statement.AppendLine(String.Format("values('{0}', '{1}', '{2}','{3}')",
                                                       SqlText([GLOBAL].gUsuario.Iniciales),
                                                       SqlText(fila.Item(0)),
                                                       SqlText(fila.Item(1)),
                                                       SqlText(fila.Item(2))))
                Next

                ' Runs once, after every insert, so rows left with num_doc null take cve_enc and
                ' can pass the num_doc > 0 filter of the readers.
                Statement.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

                Statement.AppendLine("declare @NextFolio int")
                ' Example: if the highest num_doc after the fill is 41, the CCELocalidad row of
                ' dbconf_bloq gets fol_act 42.
                Statement.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))

                Statement.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))

            End If

            ' The whole batch goes in one call, even when it is empty. Nothing here catches
            ' errors, and True is returned whether or not any row was inserted.
            SqlHelper.ExecuteNonQuery(Statement.ToString, ConnectionString)

            Return True
        End Function ' VerifyData

        ''' <summary>
        ''' Obtiene el catalogo
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCatalogo() As DataTable
            Dim Statement As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Localidad")

            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        ''' Obtener Datatable de 2 columnas (Localidad, Descripcion) de acuerdo al estado
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCatalogoLocalNDesc(Estado As String) As DataTable
            ' Returns the Localidad and Descripcion columns for the given Estado, which is escaped
            ' through SqlText.
            Dim Statement As String = String.Format("select {0}, {1} from {2} where num_doc > 0 and {3} = '{4}';", "Localidad", "Descripcion", m_BookName, "Estado", SqlText(Estado))

            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        ''' Obtiene la Ayuda de CCELocalidad
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCCELocalidadHelp() As Integer
            ' Remains 0 when the book id is not positive, and that 0 is what the caller receives.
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
                    ' An existing help with this description wins: the first match's Id is kept,
                    ' and Exit Try jumps to the Return, so no second help is inserted.
                    If helps IsNot Nothing AndAlso helps.Count > 0 Then
                        AyudaId = helps(0).Id
                        Exit Try
                    End If
                    ' With no match, a three-column help over Localidad, Estado and Descripcion is
                    ' built, with code "AF4-AYUDA-CCELocalidad" and the header table name
                    ' CLS_MAESTRA reports. The id returned by Insert is used.
                    Dim MAESTRADal As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    helpInfo.Field1 = "Localidad"
                    helpInfo.Field2 = "Estado"
                    helpInfo.Field3 = "Descripcion"
                    helpInfo.Code = "AF4-" & codeHelp
                    helpInfo.Header1 = "Localidad"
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
