' Keeps the CFDIMetodoPago catalog in the database. VerifyData merges incoming Clave/Descripcion
' rows into the book table and then realigns its folios, GetCatalogo and GetSimpleHelpTable read
' the stored rows back, and GetMetodoPagoHelp finds or registers the lookup help entry for the
' book. Every query runs against ConnectionString, which the constructor copies from the global
' configuration only when it has one, so otherwise it must be set by hand before any call.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIMetodoPagoDAL
        ''' <summary>
        ''' Book name used as the physical table name in the SQL built here, and as the key passed
        ''' to the book services that resolve the book id and header table.
        ''' </summary>
        Private m_BookName As String = "CFDIMetodoPago"
        Public Property ConnectionString As String
        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Expects column 0 to hold the Clave and column 1 the Descripcion. All statements reach
        ''' the server as one batch, so a Clave repeated in the input is inserted only once: its
        ''' second existence check already sees the first insert. Returns True whenever execution
        ''' reaches the end and carries no count of inserted rows.
        ''' </summary>
        Public Function VerifyData(TablaMetodoPago As DataTable) As Boolean
            Dim Query As New Text.StringBuilder
            'verificando tabla tipo
            If TablaMetodoPago IsNot Nothing AndAlso TablaMetodoPago.Rows.Count > 0 Then
                ' Prepare Query
                For Each DrMetodoPago As DataRow In TablaMetodoPago.Rows
                    ' Each text value has its single quotes doubled before it goes into a literal,
                    ' so O'X is written as 'O''X'.
                    Query.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", DrMetodoPago(0).ToString.Replace("'", "''"), m_BookName))
                    Query.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                    Query.AppendLine(String.Format("values('{0}', '{1}', '{2}')", Convert.ToString(CObj([GLOBAL].gUsuario.Iniciales)).Replace("'", "''"), DrMetodoPago(0).ToString.Replace("'", "''"), DrMetodoPago(1).ToString.Replace("'", "''")))
                Next
                ' Cerrar con el query de actualización de los folios
                Query.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                ' After the inserts, rows still lacking num_doc take it from cve_enc, and the
                ' book's fol_act in dbconf_bloq is set one past the highest num_doc; if the
                ' highest is 12, fol_act becomes 13.
                Query.AppendLine("declare @NextFolio int")
                Query.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                Query.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            ' The batch is sent whatever the input; with a null or empty table its text is empty.
            SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString)
            Return True
        End Function


        ''' <summary>
        ''' Returns only the Clave column, and leaves out rows whose num_doc is not above zero,
        ''' including rows where it is still null.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
        End Function

        ''' <summary>
        ''' Returns the id of the help entry described as AYUDA-CFDIMetodoPago, creating that entry
        ''' when the search finds none. When the book id is zero or less, nothing is searched or
        ''' created and 0 is returned.
        ''' </summary>
        Public Function GetMetodoPagoHelp() As Integer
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
                        ' With several matches, the first one returned by FindBy is used.
                        oHelparamId = osearchresults(0).Id
                    Else
                        Dim oEBookMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                        oEBookMaestra.ConnectionString = Me.ConnectionString
                        'LLena el objeto EntityInfo que se va a insertar
                        oTabInfo.Field1 = "Clave"
                        oTabInfo.Field2 = "Descripcion"
                        ' The new entry points at the book's header table, with Clave and
                        ' Descripcion as its two fields and headers; its Code joins the fixed
                        ' prefix with the book id.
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
        ''' Reads NUM_DOC, Clave and Descripcion from the header table resolved for the book, keeps
        ''' NUM_DOC above zero and sorts by Clave. Unlike GetCatalogo, it does not read the table
        ''' named by m_BookName directly, and it raises an exception when no header table name comes
        ''' back.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            GetSimpleHelpTable = Nothing
            Dim oEBookMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            oEBookMaestra.ConnectionString = Me.ConnectionString
            Dim TableName As String = oEBookMaestra.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                GetSimpleHelpTable = SqlHelper.ExecuteDatatable(String.Format("select {0}, {1}, {2} from {3} where {0} > 0 order by {1};", "NUM_DOC", "Clave", "Descripcion", TableName), Me.ConnectionString)
            Else
                Throw New Exception(String.Format("No encontré la talba de encabezado del book [{0}]", m_BookName))
            End If
        End Function

    End Class

End Namespace
