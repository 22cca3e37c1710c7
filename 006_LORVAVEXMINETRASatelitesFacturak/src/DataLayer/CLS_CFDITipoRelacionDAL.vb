Imports System.Text
Imports System.Data
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer
''' <summary>
''' Data access for the CFDITipoRelacion catalog. m_BookName is both the table name and the des_bloq
''' key in dbconf_bloq.
''' </summary>
Public Class CLS_CFDITipoRelacionDAL

#Region "Base"

    Private m_BookName As String = "CFDITipoRelacion"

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
    ''' Constructor de CLS_CFDITipoRelacionDAL
    ''' </summary>
    ''' <remarks>Cadena de conexion| Archivo de configuracion del sistema</remarks>
    Public Sub New()
        ' Without a system connection string, ConnectionString stays Nothing and must be set by
        ' the caller.
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

#End Region

#Region "Metodos"
    Public Function VerifyData(ByVal TablaTipoRelacion As DataTable) As Boolean
        Dim sbq As StringBuilder = New StringBuilder()
        If TablaTipoRelacion IsNot Nothing AndAlso TablaTipoRelacion.Rows.Count > 0 Then
            'inserta los registros del xml al catalogo
            For Each registro As DataRow In TablaTipoRelacion.Rows
                ' Keys already stored are skipped, not updated, so a changed Descripcion in the
                ' input is not applied. Each row needs at least two columns: key, then
                ' description.
                sbq.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", registro(0).ToString().Replace("'", "''"), m_BookName))
                sbq.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                sbq.AppendLine(String.Format("values('{0}', '{1}', '{2}')", [GLOBAL].gUsuario.Iniciales, registro(0).ToString().Replace("'", "''"), registro(1).ToString().Replace("'", "''")))
            Next
            'actualiza los folios
            sbq.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

            ' num_doc must be filled from cve_enc before taking the Max, or new rows are not
            ' counted. If the highest folio is 8, fol_act becomes 9.
            sbq.AppendLine("declare @NextFolio int")
            sbq.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sbq.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If
        DataAccess.SqlHelper.ExecuteNonQuery(sbq.ToString(), Me.ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Obtiene el catalogo de Tipo de Relacion
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        ' Rows without a positive folio are left out.
        Return DataAccess.SqlHelper.ExecuteDatatable($"select Clave from {m_BookName} where num_doc > 0", Me.ConnectionString)
    End Function

#End Region
End Class
End Namespace
