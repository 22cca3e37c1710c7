Imports System.Text
Imports System.Data
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace DataLayer
''' <summary>
''' Data access for the CFDIClaveProdServ catalog. m_BookName is a public constant, so other code
''' can use the table name without an instance.
''' </summary>
Public Class CLS_CFDIClaveProdServDAL

    Public Const m_BookName As String = "CFDIClaveProdServ"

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

    ''' <summary>
    ''' Constructor de CFDIClaveProdServ
    ''' </summary>
    ''' <remarks>Cadena de conexion| Archivo de configuracion del sistema</remarks>
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    Public Function VerifyData(ByVal TablaClaveProdServ As DataTable) As Boolean
        Dim sbq As StringBuilder = New StringBuilder()
        ' Unlike the other catalogs, this table is emptied and every row is reinserted without an
        ' existence check. A key repeated in the input is stored twice, and folios assigned
        ' earlier are not kept by this method. Stored rows are removed only when the input has
        ' rows.
        If TablaClaveProdServ IsNot Nothing AndAlso TablaClaveProdServ.Rows.Count > 0 Then
            'vacia la tabla
            sbq.AppendLine(String.Format("truncate table {0}", m_BookName))
            'inserta los registros del xml al catalogo
            For Each registro As DataRow In TablaClaveProdServ.Rows
                sbq.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                sbq.AppendLine(String.Format("values('{0}', '{1}', '{2}')", [GLOBAL].gUsuario.Iniciales, registro(0).ToString().Replace("'", "''"), registro(1).ToString().Replace("'", "''")))
            Next
            'actualiza los folios
            sbq.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

            ' num_doc is set from cve_enc before the Max so every reinserted row counts. If the
            ' highest folio is 500, fol_act becomes 501.
            sbq.AppendLine("declare @NextFolio int")
            sbq.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sbq.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If
        DataAccess.SqlHelper.ExecuteNonQuery(sbq.ToString(), Me.ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Obtiene el catalogo de Claves de Prod y Serv
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        ' Rows without a positive folio are left out.
        Return DataAccess.SqlHelper.ExecuteDatatable($"select Clave from {m_BookName} where num_doc > 0", Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Devuleve el Id de la tabla de Ayudas de acuerdo a la Descripcion del Libro
    ''' </summary>
    Public Function GetClaveProdServHelp() As Integer
        Try
            Dim ClaveProdServHelp As Integer
            Dim BloqHeader As New eBOOK.DataLayer.CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
            Dim BookId As Integer = BloqHeader.GetBookId(m_BookName)
            ' The help entry is found by the description "AYUDA-CFDIClaveProdServ".
            Dim tabEstDescription As String = "AYUDA" & "-" & CLS_CFDIClaveProdServDAL.m_BookName
            ' If the book id is not positive, 0 is returned and no help entry is created.
            If BookId > 0 Then
                Dim tabEstDAL As New eBook.DataLayer.CLS_HELP

                Dim tab = New eBook.EntityObjects.CLS_TabEstInfo()
                tab.Description = tabEstDescription

                Dim res = tabEstDAL.FindBy(tab)
                If Not res Is Nothing AndAlso res.Count > 0 Then
                    ClaveProdServHelp = res(0).Id
                    Return ClaveProdServHelp
                Else
                    Dim tableDAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}

                    tab.Field1 = "Clave"
                    tab.Field2 = "Descripcion"
                    ' This help adds a third column, EstimuloFranjaFronteriza, after key and
                    ' description.
                    tab.Field3 = "EstimuloFranjaFronteriza"
                    ' For example, BookId 3 gives the code "AF4-3".
                    tab.Code = "AF4" & "-" & BookId
                    tab.Header1 = "Clave"
                    tab.Header2 = "Descripcion"
                    tab.Header3 = "EstimuloFranjaFronteriza"
                    tab.TableName = tableDAL.GetHeaderTableName(CLS_CFDIClaveProdServDAL.m_BookName)

                    ClaveProdServHelp = CType(tabEstDAL, eBook.DataLayer.CLS_TAB_EST).Insert(tab)
                End If
            End If
            Return ClaveProdServHelp
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
