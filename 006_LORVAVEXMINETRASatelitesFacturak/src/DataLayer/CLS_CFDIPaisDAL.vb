' Keeps the CFDIPais catalog. VerifyData merges incoming country rows and realigns the folios,
' GetCatalogo and GetCatalogocveNdesc read the stored rows, and GetPaisHelp finds or registers the
' lookup help entry for the book. All of it reads and writes the table named by m_BookName, using
' the ConnectionString that the constructor copies from the global configuration when one is
' present.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
Public Class CLS_CFDIPaisDAL
    Private m_BookName As String = "CFDIPais"
    Public Property ConnectionString As String
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Columns 0 to 4 map in order to Clave, Descripcion, FormatoCP, FormatoIdentidadTributaria and
    ''' ValidacionIdentidadTributaria, and each value is quoted with its single quotes doubled.
    ''' Because the checks and inserts run as one script, a Clave repeated in the input is inserted
    ''' only once. Returns True whenever the end is reached.
    ''' </summary>
    Public Function VerifyData(TablaPais As DataTable) As Boolean
        Dim Query As New Text.StringBuilder
        'verificando tabla tipo
        If TablaPais IsNot Nothing AndAlso TablaPais.Rows.Count > 0 Then
            ' Prepare Query
            For Each DR As DataRow In TablaPais.Rows
                Query.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", DR(0).ToString.Replace("'", "''"), m_BookName))
                Query.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, FormatoCP, FormatoIdentidadTributaria, ValidacionIdentidadTributaria)", m_BookName))
                Query.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}', '{5}')", Convert.ToString(CObj([GLOBAL].gUsuario.Iniciales)).Replace("'", "''"), DR(0).ToString.Replace("'", "''"), DR(1).ToString.Replace("'", "''"), DR(2).ToString.Replace("'", "''"), DR(3).ToString.Replace("'", "''"), DR(4).ToString.Replace("'", "''")))
            Next
            ' Cerrar con el query de actualización de los folios
            Query.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            ' If the highest num_doc is 40 after backfilling from cve_enc, fol_act for the book
            ' becomes 41.
            Query.AppendLine("declare @NextFolio int")
            Query.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            Query.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If
        ' Sent whatever the input; with a null or empty table the batch text is empty.
        SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable
        Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Returns the id of the AYUDA-CFDIPais help entry, creating it over the book's header table
    ''' when the search finds nothing; returns 0 when the book id is not positive.
    ''' </summary>
    Public Function GetPaisHelp() As Integer
        Dim oHelparamId As Integer
        Try
            'Obtenemos el bookid del book
            Dim Bloq As New CoreFoundation.eBOOK.DataLayer.CLS_Conf_Bloq
            Bloq.ConnectionString = ConnectionString
            Dim BookId As Integer = Bloq.GetBookId(m_BookName)
            'Prepara el Helpmaster para creación
            Dim HelpMatserName As String = "AYUDA-" & m_BookName

            'if book id > 0  then
            If BookId > 0 Then
                'Verificamos si existe HELP
                Dim ohelp As New CoreFoundation.eBook.DataLayer.CLS_HELP
                Dim oTabInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                oTabInfo.Description = HelpMatserName
                Dim osearchresults As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = ohelp.FindBy(oTabInfo)

                'Si no hay un HELP se crea en blanco
                If osearchresults IsNot Nothing AndAlso osearchresults.Count > 0 Then
                    oHelparamId = osearchresults(0).Id
                Else
                    Dim oEBookMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                    oEBookMaestra.ConnectionString = Me.ConnectionString
                    'LLena el objeto EntityInfo que se va a insertar
                    oTabInfo.Field1 = "Clave"
                    oTabInfo.Field2 = "Descripcion"
                    oTabInfo.Code = "AF4-" & BookId
                    oTabInfo.Header1 = "Clave"
                    oTabInfo.Header2 = "Descripcion"
                    oTabInfo.TableName = oEBookMaestra.GetHeaderTableName(m_BookName)
                    'Crea el help en TAB_EST
                    oHelparamId = ohelp.Insert(oTabInfo)  'Agrega el Help:
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return oHelparamId
    End Function


    ''' <summary>
    ''' Like GetCatalogo, but also returns Descripcion; both skip rows whose num_doc is not above
    ''' zero.
    ''' </summary>
    Public Function GetCatalogocveNdesc() As DataTable
        Return SqlHelper.ExecuteDatatable(String.Format("select {0}, {1} from {2} where num_doc > 0", "Clave", "Descripcion", m_BookName), Me.ConnectionString)
    End Function
End Class
End Namespace
