' Maintains the CFDIImpuesto tax catalog from a five-column DataTable, lists its Clave values, and
' supplies a help id. VerifyData sends a single batch of inserts guarded on Clave, then fills null
' num_doc from cve_enc and writes the largest num_doc plus one into fol_act of dbconf_bloq.
' GetOrCreateHelp finds the book through CLS_Book rather than CLS_Conf_Bloq, and searches under a
' fixed description. When it finds nothing, it creates a help whose code carries the numeric book
' id.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer
    Public Class CLS_CFDIImpuestoDAL
        ' ----------------------------------------------------------------------
        ' Propiedades
        ' ----------------------------------------------------------------------
        Private m_BookName As String = "CFDIImpuesto"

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
            ' If the global configuration is missing or its connection string is empty, the caller
            ' must set ConnectionString.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Private Shared Function SqlText(value As Object) As String
            ' Escapes single quotes for a SQL literal; null or DBNull becomes ''.
            Return Convert.ToString(value).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Guardar Datatable
        ''' </summary>
        ''' <param name="TablaImpuesto"></param>
        ''' <returns></returns>
        Public Function VerifyData(TablaImpuesto As DataTable) As Boolean
            Dim Statement As New System.Text.StringBuilder

            ' The columns map by position to Clave, Descripcion, Retencion, Traslado and
            ' LocalFederal, so the input needs at least five columns in that order. All five are
            ' written as quoted text.
            If TablaImpuesto IsNot Nothing AndAlso TablaImpuesto.Rows.Count > 0 Then

                For Each fila As DataRow In TablaImpuesto.Rows

                    ' Only the Clave is checked. A Clave already present, or one repeated earlier
                    ' in the same input, is not inserted again.
                    Statement.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ",
                                                      SqlText(fila.Item(0)), m_BookName))

                    Statement.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Retencion, Traslado, LocalFederal)", m_BookName))

                    Statement.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}', '{5}')",
                                                       SqlText([GLOBAL].gUsuario.Iniciales),
                                                       SqlText(fila.Item(0)),
                                                       SqlText(fila.Item(1)),
                                                       SqlText(fila.Item(2)),
                                                       SqlText(fila.Item(3)),
                                                       SqlText(fila.Item(4))))
                Next

                ' Numbers rows still lacking num_doc before the folio is read, so new rows count
                ' toward it and appear in GetCatalogo.
                Statement.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))

                Statement.AppendLine("declare @NextFolio int")
                Statement.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))

                ' Example: a largest num_doc of 30 sets fol_act to 31 for CFDIImpuesto.
                Statement.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))

            End If

            SqlHelper.ExecuteNonQuery(Statement.ToString, ConnectionString)

            ' True whenever no exception occurs.
            Return True
        End Function ' VerifyData

        ''' <summary>
        ''' Obtiene el catalogo
        ''' </summary>
        ''' <returns></returns>
        Public Function GetCatalogo() As DataTable
            Dim Statement As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")

            Return SqlHelper.ExecuteDatatable(Statement, ConnectionString)
        End Function

        ''' <summary>
        '''  Obtener el numero de la ayuda si no existe crearla
        ''' </summary>
        ''' <returns></returns>
        Public Function GetOrCreateHelp() As Integer
            ' The book id and the header table name are both fetched before checking whether the
            ' book exists; a book id of zero or less yields 0.
            Dim BookBLL = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim MaestraDAL = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim BookId As Integer = BookBLL.GetId(m_BookName)
            Dim TableHelpName = MaestraDAL.GetHeaderTableName(m_BookName)

            Dim HelpId As Integer = 0
            If BookId > 0 Then
                Dim helpDal As New CoreFoundation.eBook.DataLayer.CLS_HELP
                ' The search key is the fixed description "AYUDA-CFDIIMPUESTOS", and the first
                ' match's Id is returned when one exists.
                Dim helpInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-CFDIIMPUESTOS"}
                Dim helps As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = helpDal.FindBy(helpInfo)
                If helps IsNot Nothing AndAlso helps.Count > 0 Then
                    HelpId = helps(0).Id
                Else
                    helpInfo.Field1 = "Clave"
                    helpInfo.Field2 = "Descripcion"
                    ' The code uses the numeric book id, e.g. book 17 gives "AF4-17". The headers
                    ' read Codigo and Descripción over the Clave and Descripcion fields.
                    helpInfo.Code = String.Format("AF4-{0}", BookId)
                    helpInfo.Header1 = "Codigo"
                    helpInfo.Header2 = "Descripción"
                    helpInfo.TableName = TableHelpName
                    ' The id from Insert is kept on helpInfo and then returned.
                    helpInfo.Id = helpDal.Insert(helpInfo)
                    HelpId = helpInfo.Id
                End If
            End If

            Return HelpId

        End Function

    End Class
End Namespace
