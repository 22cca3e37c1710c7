' Keeps the CFDIRegimenFiscal tax-regime book filled from an incoming DataTable and queries it as
' CLS_CFDIRegimenFiscalInfo entities. The constructor needs the global connection string and
' resolves the book's header and detail table names up front. FindBy uses that header table name
' to build a filter from whichever fields differ from a new entity's defaults. VerifyData inserts
' only unseen keys, then sets num_doc and the dbconf_bloq folio in the same batch. GetEntityObject
' turns each result row into an entity and skips DBNull columns.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Text

Namespace DataLayer
Public Class CLS_CFDIRegimenFiscalDAL

#Region "Properties"
    Dim m_BookName As String = "CFDIRegimenFiscal"
    ''' <summary>
    ''' This field is filled by the constructor and used as the table in FindBy; it stays empty if
    ''' CLS_MAESTRA finds no header table for the book.
    ''' </summary>
    Public HeadertableName As String = String.Empty
    Public DetalTableName As String = String.Empty

    Property ConnectionString As String
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Unlike the sibling catalog classes, construction throws when no system connection string is
    ''' configured. As a result, every instance has a connection and the resolved table names.
    ''' </summary>
    Sub New()
        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

            If String.IsNullOrWhiteSpace(HeadertableName) Then
                Dim maestraDal As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                HeadertableName = maestraDal.GetHeaderTableName(m_BookName)
                DetalTableName = maestraDal.GetDetailTableName(m_BookName)
            End If

        Else
            Throw New Exception("No Recibí el String de Conexion")
        End If

    End Sub
#End Region


    Public Function VerifyData(ByVal TablaRegimenFiscal As DataTable) As Boolean
        Dim sql As New StringBuilder
        If TablaRegimenFiscal IsNot Nothing AndAlso TablaRegimenFiscal.Rows.Count > 0 Then
            For Each rowRegimenFiscal As DataRow In TablaRegimenFiscal.Rows
                sql.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", rowRegimenFiscal(0).ToString.Replace("'", "''"), m_BookName))
                sql.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Fisica, Moral)", m_BookName))
                ' Positions map as 0 Clave, 1 Descripcion, 2 Fisica, 3 Moral. Each value has its
                ' quotes doubled, and the IF covers only the insert that follows it.
                sql.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, rowRegimenFiscal(0).ToString.Replace("'", "''"), rowRegimenFiscal(1).ToString.Replace("'", "''"), rowRegimenFiscal(2).ToString.Replace("'", "''"), rowRegimenFiscal(3).ToString.Replace("'", "''")))

            Next

            ' After the inserts, rows without num_doc take cve_enc, and fol_act moves one past the
            ' highest num_doc; for example, 612 becomes 613.
            sql.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
            sql.AppendLine("declare @NextFolio int")
            sql.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
            sql.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
        End If

        ' The batch is executed even if no rows were appended.
        SqlHelper.ExecuteNonQuery(sql.ToString, Me.ConnectionString)
        Return True
    End Function

    Public Function GetCatalogo() As DataTable
        Dim sSQL As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
        Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
    End Function

#Region "CRUD"

    ''' <summary>
    ''' With a null criteria object, no Return is reached and the caller receives Nothing. Otherwise
    ''' the result is a list, empty when nothing matches.
    ''' </summary>
    Public Function FindBy(ByVal MessageInfo As CLS_CFDIRegimenFiscalInfo) As List(Of EntityObjects.CLS_CFDIRegimenFiscalInfo)
        Dim ListResult As List(Of CLS_CFDIRegimenFiscalInfo) = Nothing

        If MessageInfo IsNot Nothing Then
            Dim criteria As String = "(id > 0)"
            Dim defaultInfo As New CLS_CFDIRegimenFiscalInfo
            With MessageInfo
                ' A field adds a filter only when it differs, ignoring case, from the default
                ' entity's value. For example, Clave 601 with the other fields left at their
                ' defaults gives "(id > 0) and <clave column> = '601'". A field can therefore
                ' never be used to match its own default value.
                If String.Compare(.Clave, defaultInfo.Clave, True) <> 0 Then
                    criteria &= String.Format(" and {0} = '{1}'", CLS_CFDIRegimenFiscalInfo.DB_CVE_KEY, LORVAVEX.PROCNASA.Funciones.sqlEscape(.Clave))
                End If

                If String.Compare(.Descripcion, defaultInfo.Descripcion, True) <> 0 Then
                    criteria &= String.Format(" and {0} = '{1}'", CLS_CFDIRegimenFiscalInfo.DB_DESC_KEY, LORVAVEX.PROCNASA.Funciones.sqlEscape(.Descripcion))
                End If

                If String.Compare(.Fisica, defaultInfo.Fisica, True) <> 0 Then
                    criteria &= String.Format(" and {0} = '{1}'", CLS_CFDIRegimenFiscalInfo.DB_Fisica_Key, LORVAVEX.PROCNASA.Funciones.sqlEscape(.Fisica))
                End If

                If String.Compare(.Moral, defaultInfo.Moral, True) <> 0 Then
                    criteria &= String.Format(" and {0} = '{1}'", CLS_CFDIRegimenFiscalInfo.DB_Moral_Key, LORVAVEX.PROCNASA.Funciones.sqlEscape(.Moral))
                End If


            End With
            Dim sSQL As String = String.Format("select * from {0} where {1}", Me.HeadertableName, criteria)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString)
            ListResult = New List(Of CLS_CFDIRegimenFiscalInfo)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    ListResult.Add(Me.GetEntityObject(row))
                Next
            End If

            Return ListResult

        End If
    End Function

    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_CFDIRegimenFiscalInfo
        Try
            If Row IsNot Nothing Then
                Dim param4AttributesInfo As New CLS_CFDIRegimenFiscalInfo
                'Mapeamos los elementos básicos

                'Forzado forzado y forzado porque nomás no sale haciéndolo automaticamente :S
                With param4AttributesInfo
                    ' Each column is copied only when it is not DBNull, so missing values keep the
                    ' entity's defaults.
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                    If Not IsDBNull(Row(CLS_CFDIRegimenFiscalInfo.DB_CVE_KEY)) Then .Clave = Row(CLS_CFDIRegimenFiscalInfo.DB_CVE_KEY)
                    If Not IsDBNull(Row(CLS_CFDIRegimenFiscalInfo.DB_DESC_KEY)) Then .Descripcion = Row(CLS_CFDIRegimenFiscalInfo.DB_DESC_KEY)
                    If Not IsDBNull(Row(CLS_CFDIRegimenFiscalInfo.DB_Fisica_Key)) Then .Fisica = Row(CLS_CFDIRegimenFiscalInfo.DB_Fisica_Key)
                    If Not IsDBNull(Row(CLS_CFDIRegimenFiscalInfo.DB_Moral_Key)) Then .Moral = Row(CLS_CFDIRegimenFiscalInfo.DB_Moral_Key)
                End With


                Return param4AttributesInfo

            Else
                ' A null row is an error here, and the catch below rewraps it like any other
                ' failure.
                Throw New Exception("No recibó los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Every failure is written to the console and rethrown as a plain Exception whose
            ' message starts with "GetEntityObject: ".
            Dim msg As String = String.Format("GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region
End Class
End Namespace
