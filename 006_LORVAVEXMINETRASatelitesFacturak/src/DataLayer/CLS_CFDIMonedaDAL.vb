' Keeps the CFDIMoneda catalog. VerifyData merges incoming Clave, Descripcion and Decimales rows
' and realigns the folios, GetCatalogo returns the stored keys, GetMonedaHelp finds or creates the
' book's lookup help entry, and GetMonedas turns the header table rows into entity objects through
' GetEntityObject. The class derives from CLS_BaseDataObject but keeps its own ConnectionString,
' which the constructor fills only when the global configuration provides one.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
Public Class CLS_CFDIMonedaDAL
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Used as the table name in the SQL built here and as the book key for the book id and header
    ''' table lookups.
    ''' </summary>
    Private m_BookName As String = "CFDIMoneda"
    Public Property ConnectionString As String
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Column 0 is Clave, column 1 Descripcion and column 2 Decimales; Decimales is written as a
    ''' quoted literal, just like the text columns, after its single quotes are doubled. The
    ''' statements run in one batch, so a Clave repeated in the input is inserted only once. Returns
    ''' True whenever the end is reached.
    ''' </summary>
    Public Function VerifyData(TablaMoneda As DataTable) As Boolean
        Dim Query As New Text.StringBuilder
        'verificando tabla tipo
        If TablaMoneda IsNot Nothing AndAlso TablaMoneda.Rows.Count > 0 Then
            ' Prepare Query
            For Each DRU As DataRow In TablaMoneda.Rows
                Query.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", DRU(0).ToString.Replace("'", "''"), m_BookName))
                Query.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Decimales)", m_BookName))
                Query.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}')", Convert.ToString(CObj([GLOBAL].gUsuario.Iniciales)).Replace("'", "''"), DRU(0).ToString.Replace("'", "''"), DRU(1).ToString.Replace("'", "''"), DRU(2).ToString.Replace("'", "''")))
            Next
            ' Cerrar con el query de actualización de los folios
            Query.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            ' Rows without num_doc take cve_enc, and then fol_act for the book in dbconf_bloq
            ' becomes the highest num_doc plus one, so a highest of 7 gives 8.
            Query.AppendLine("declare @NextFolio int")
            Query.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            Query.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If
        ' Sent whatever the input; with a null or empty table the batch text is empty.
        SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Returns only Clave, and only for rows whose num_doc is above zero.
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
    End Function

    ''' <summary>
    ''' Same find-or-create sequence as the other catalog helps: it looks up the help by the
    ''' description AYUDA-CFDIMoneda and returns the first match's Id. Otherwise it inserts a new
    ''' entry over the header table and returns that entry's id. Returns 0 when the book id is not
    ''' positive.
    ''' </summary>
    Public Function GetMonedaHelp() As Integer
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

    Public Function GetMonedas() As List(Of EntityObjects.CLS_CFDIMonedaInfo)
        Dim oTable As New DataTable
        Dim TableName As String
        Dim Monedas As New List(Of EntityObjects.CLS_CFDIMonedaInfo)
        Try
            ' The header table name comes from the book service rather than from m_BookName; when
            ' that name is null or empty, the method returns an empty list.
            TableName = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(Me.m_BookName)
            'Si hay TableName, recupera datos para el objeto
            If Not String.IsNullOrEmpty(TableName) Then
                ' Reads every column, so the header table must expose Clave, Descripcion and
                ' Decimales for GetEntityObject.
                oTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where num_doc > 0", TableName), Me.ConnectionString)

                If oTable IsNot Nothing AndAlso oTable.Rows.Count > 0 Then
                    For Each aRow As DataRow In oTable.Rows
                        Monedas.Add(GetEntityObject(aRow))
                    Next
                End If
            End If
            Return Monedas
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for a null row. Descripcion goes through ToString, so a database null
    ''' becomes an empty string, while Clave and Decimales are assigned from the row value as it
    ''' stands.
    ''' </summary>
    Private Function GetEntityObject(row As DataRow) As EntityObjects.CLS_CFDIMonedaInfo
        Dim oEntity As EntityObjects.CLS_CFDIMonedaInfo = Nothing
        If row IsNot Nothing Then
            oEntity = New EntityObjects.CLS_CFDIMonedaInfo
            oEntity.Clave = row("Clave")
            oEntity.Descripcion = row("Descripcion").ToString
            oEntity.Decimales = row("Decimales")
        End If
        Return oEntity

    End Function

End Class
End Namespace
