Imports System.Text
Imports System.Data
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Namespace DataLayer
''' <summary>
''' Data access for the CFDIFormaPago catalog. m_BookName is both the table name and the des_bloq
''' key in dbconf_bloq.
''' </summary>
Public Class CLS_CFDIFormaPagoDAL

#Region "Base"

    Private m_BookName As String = "CFDIFormaPago"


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
    ''' Constructor de CLS_CFDIFormaPagoDAL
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
    Public Function VerifyData(ByVal TablaFormaPago As DataTable) As Boolean
        Dim sbq As StringBuilder = New StringBuilder()
        If TablaFormaPago IsNot Nothing AndAlso TablaFormaPago.Rows.Count > 0 Then
            'inserta los registros del xml al catalogo
            For Each registro As DataRow In TablaFormaPago.Rows
                ' Keys already stored are skipped, not updated, so changed descriptions or account
                ' patterns in the input are not applied.
                sbq.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", registro(0).ToString().Replace("'", "''"), m_BookName))
                sbq.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Bancarizado, PatronCuentaOrdenante, PatronCuentaBeneficiaria)", m_BookName))
                ' Each input row must have at least five columns, because registro(0) through
                ' registro(4) are read. The statement takes key, description, Bancarizado and
                ' the two account patterns from the first five, each written as quoted text.
                sbq.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}', '{5}')", {
                                                                                                [GLOBAL].gUsuario.Iniciales,
                                                                                                registro(0).ToString().Replace("'", "''"),
                                                                                                registro(1).ToString().Replace("'", "''"),
                                                                                                registro(2).ToString().Replace("'", "''"),
                                                                                                registro(3).ToString().Replace("'", "''"),
                                                                                                registro(4).ToString().Replace("'", "''")
                                                                                            }
                                                                                         ))
            Next
            'actualiza los folios
            sbq.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

            ' num_doc is filled from cve_enc before the Max so new rows count. If the highest
            ' folio is 31, fol_act becomes 32.
            sbq.AppendLine("declare @NextFolio int")
            sbq.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sbq.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If
        DataAccess.SqlHelper.ExecuteNonQuery(sbq.ToString(), Me.ConnectionString)
        ' Returns True whenever the batch completes; a failure shows only as an exception.
        Return True
    End Function

    ''' <summary>
    ''' Obtiene el catalogo de la Formas de Pago
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        ' Rows without a positive folio are left out.
        Return DataAccess.SqlHelper.ExecuteDatatable($"select Clave from {m_BookName} where num_doc > 0", Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Devuleve el Id de la tabla de Ayudas de acuerdo a la Descripcion del Libro
    ''' </summary>
    Public Function GetFormaPagoHelp() As Integer
        Try
            Dim FormaPagoHelp As Integer
            Dim BloqHeader As New eBOOK.DataLayer.CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
            Dim BookId As Integer = BloqHeader.GetBookId(m_BookName)
            Dim tabEstDescription As String = "AYUDA" & "-" & m_BookName
            ' If the book id is not positive, 0 is returned and no help entry is created.
            If BookId > 0 Then
                Dim tabEstDAL As New eBook.DataLayer.CLS_HELP

                Dim tab = New eBook.EntityObjects.CLS_TabEstInfo()
                tab.Description = tabEstDescription

                ' The entry is matched by the description "AYUDA-CFDIFormaPago" and reused if
                ' found, so the insert happens only once per description.
                Dim res = tabEstDAL.FindBy(tab)
                If Not res Is Nothing AndAlso res.Count > 0 Then
                    FormaPagoHelp = res(0).Id
                    Return FormaPagoHelp
                Else
                    Dim tableDAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}

                    ' This help shows the key and its description.
                    tab.Field1 = "Clave"
                    tab.Field2 = "Descripcion"
                    ' For example, BookId 4 gives the code "AF4-4".
                    tab.Code = "AF4" & "-" & BookId
                    tab.Header1 = "Clave"
                    tab.Header2 = "Descripcion"
                    tab.TableName = tableDAL.GetHeaderTableName(m_BookName)

                    FormaPagoHelp = CType(tabEstDAL, eBook.DataLayer.CLS_TAB_EST).Insert(tab)
                End If
            End If
            Return FormaPagoHelp
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
End Class
End Namespace
