Imports System.Text
Imports System.Data
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace DataLayer
''' <summary>
''' Data access for the CFDITipoFactor catalog table. m_BookName is used both as the table name in
''' every query and as the des_bloq key in dbconf_bloq.
''' </summary>
Public Class CLS_CFDITipoFactorDAL

#Region "Base"

    Private m_BookName As String = "CFDITipoFactor"


    Private _ConnectionString As String
    ''' <summary>
    ''' Propiedad que almacena la cadena de conexion
    ''' </summary>
    ''' <value>Retorna o establece el valor de la cadena de conexion</value>
    ''' <returns>Cadena de conexion a la base de datos</returns>
    ''' <remarks>
    ''' Cadena de conexion a la base de datos
    ''' </remarks>
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            _ConnectionString = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Constructor de CLS_CFDITipoFactorDAL
    ''' </summary>
    ''' <remarks>Cadena de conexion| Archivo de configuracion del sistema</remarks>
    Public Sub New()
        ' If there is no system configuration or connection string, ConnectionString stays Nothing
        ' and the caller must set it before any query runs.
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

#End Region

#Region "Metodos"
    Public Function VerifyData(ByVal TablaTipoFactor As DataTable) As Boolean
        Dim sbq As StringBuilder = New StringBuilder()
        If TablaTipoFactor IsNot Nothing AndAlso TablaTipoFactor.Rows.Count > 0 Then
            'inserta los registros del xml al catalogo
            For Each registro As DataRow In TablaTipoFactor.Rows
                ' The existence check lets the load be run again: keys already stored are skipped,
                ' not updated. A key repeated in the input is inserted only once, because each
                ' statement in the batch sees the rows inserted before it.
                sbq.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", registro(0).ToString().Replace("'", "''"), m_BookName))
                sbq.AppendLine(String.Format("insert into {0}(Usuario, Clave)", m_BookName))
                sbq.AppendLine(String.Format("values('{0}', '{1}')", [GLOBAL].gUsuario.Iniciales, registro(0).ToString().Replace("'", "''")))
            Next
            'actualiza los folios
            sbq.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

            ' New rows arrive with num_doc null and get cve_enc just above. That step must come
            ' before the Max so new rows are counted. If the highest num_doc is 40, fol_act
            ' becomes 41.
            sbq.AppendLine("declare @NextFolio int")
            sbq.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sbq.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If
        DataAccess.SqlHelper.ExecuteNonQuery(sbq.ToString(), Me.ConnectionString)
        ' Returns True whenever the batch completes; a failure shows only as an exception from
        ' ExecuteNonQuery.
        Return True
    End Function

    ''' <summary>
    ''' Devuleve el Id de la tabla de Ayudas de acuerdo a la Descripcion del Libro
    ''' </summary>
    Public Function GetTipoFactorHelp() As Integer
        Try
            Dim TipoFactorHelp As Integer
            Dim BloqHeader As New eBOOK.DataLayer.CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
            ' If the book id is not positive, nothing is looked up or created and 0 is returned.
            Dim BookId As Integer = BloqHeader.GetBookId(m_BookName)
            Dim tabEstDescription As String = "AYUDA" & "-" & m_BookName
            If BookId > 0 Then
                Dim tabEstDAL As New eBook.DataLayer.CLS_HELP

                Dim tab = New eBook.EntityObjects.CLS_TabEstInfo()
                tab.Description = tabEstDescription

                ' The help entry is matched by its description, "AYUDA-CFDITipoFactor". An
                ' existing entry is reused, so the insert runs only when none is found.
                Dim res = tabEstDAL.FindBy(tab)
                If Not res Is Nothing AndAlso res.Count > 0 Then
                    TipoFactorHelp = res(0).Id
                    Return TipoFactorHelp
                Else
                    Dim tableDAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}

                    ' This help shows folio and key, while the other catalogs show key and
                    ' description.
                    tab.Field1 = "NUM_DOC"
                    tab.Field2 = "Clave"
                    ' The code joins a fixed prefix to the book id; for example, BookId 7 gives
                    ' "AF4-7".
                    tab.Code = "AF4" & "-" & BookId
                    tab.Header1 = "Folio"
                    tab.Header2 = "Clave"
                    tab.TableName = tableDAL.GetHeaderTableName(m_BookName)

                    TipoFactorHelp = CType(tabEstDAL, eBook.DataLayer.CLS_TAB_EST).Insert(tab)
                End If
            End If
            Return TipoFactorHelp
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el catalogo de Tipo de Factor
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        ' Only rows with a positive folio are listed, so rows with num_doc still unset are left
        ' out.
        Return DataAccess.SqlHelper.ExecuteDatatable($"select Clave from {m_BookName} where num_doc > 0", Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Devuleve el Id de Bloq de acuerdo a una Clave
    ''' </summary>
    Public Function GetIdByClave(ByVal Clave As String) As Integer
        Dim IdBloq As Integer = 0
        Try
            ' A null Clave is searched as an empty string. Quotes are doubled so the value stays
            ' inside the SQL literal.
            Dim resultData As Object = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar($"select top 1 num_doc from {m_BookName} where Clave = '{If(Clave, String.Empty).Replace("'", "''")}' and num_doc > 0", Me.ConnectionString)
            ' When no row matches, the result is Nothing and the method returns 0.
            If Not String.IsNullOrEmpty(resultData) Then
                IdBloq = CType(resultData, Integer)
            End If
        Catch ex As Exception
            ' Failures are rethrown with the method name added in front of the message.
            Throw New Exception($"GetIdByClave: {ex.Message}")
        End Try
        Return IdBloq
    End Function

    ''' <summary>
    ''' Devuleve el Clave de Bloq de acuerdo a una Id
    ''' </summary>
    Public Function GetClaveById(ByVal Id As Integer) As String
        Dim Clave As String = String.Empty
        Try
            ' An Id of zero or below never matches, so the method returns an empty string.
            Dim resultData As Object = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar($"select top 1 Clave from {m_BookName} where num_doc = {Id} and num_doc > 0", Me.ConnectionString)
            If Not String.IsNullOrEmpty(resultData) Then
                Clave = CType(resultData, String)
            End If
        Catch ex As Exception
            Throw New Exception($"GetClaveById: {ex.Message}")
        End Try
        Return Clave
    End Function
#End Region
End Class
End Namespace
