' Keeps several CFDI catalog tables in the database in step with rows supplied as DataTables, and
' reads them back. Each class is bound to one table through its book name and takes its connection
' string from global configuration when one is set. VerifyData builds one T-SQL batch. The batch
' inserts missing keys (or, for product/service keys, empties the table and reloads it), copies
' cve_enc into any null num_doc, then moves the dbconf_bloq folio counter past the highest
' num_doc. GetCatalogo reads back only rows with a positive num_doc. The Get...Help methods find
' or create a help definition for the same book.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace DataLayer

#Region "CFDI Tipo Factor"

    ''' <summary>
    ''' Data access for the CFDITipoFactor catalog. Every query goes through SqlHelper using the
    ''' ConnectionString property, so that property must hold a usable value before any method is
    ''' called.
    ''' </summary>
    Public Class CLS_CFDITipoFactorDAL

        ''' <summary>
        ''' Used in three ways: as the table name in every SQL statement, as the des_bloq key of the
        ''' counter row in dbconf_bloq, and as the suffix of the help description. Changing it
        ''' retargets all three together.
        ''' </summary>
        Private m_BookName As String = "CFDITipoFactor"

        Public Property ConnectionString As String

        ''' <summary>
        ''' The system connection string is copied only when the global configuration exists and its
        ''' string is non-empty. Otherwise ConnectionString stays Nothing, and callers must assign
        ''' it themselves.
        ''' </summary>
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Adds one conditional insert per input row, keyed on column 0, then appends the num_doc
        ''' and folio updates. The whole batch runs in a single ExecuteNonQuery call. Any path that
        ''' finishes returns True, and errors from SqlHelper propagate to the caller.
        ''' </summary>
        Public Function VerifyData(TablaTipoFactor As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaTipoFactor IsNot Nothing AndAlso TablaTipoFactor.Rows.Count > 0 Then
                For Each dr As DataRow In TablaTipoFactor.Rows
                    ' The IF NOT EXISTS guards only the insert statement that follows it, so
                    ' existing keys are left untouched and the updates after the loop run once.
                    ' Doubling apostrophes keeps the value inside its literal: a'b becomes 'a''b'.
                    ' If a Clave repeats within the input, the second check sees the first insert
                    ' and skips it.
                    strSQL.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", dr(0).ToString().Replace("'", "''"), m_BookName))
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave)", m_BookName))
                    ' Usuario receives the initials of the global current user. Only column 0 of
                    ' each row is read, so any extra columns are ignored.
                    strSQL.AppendLine(String.Format("values('{0}', '{1}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, dr(0).ToString().Replace("'", "''")))
                Next
                ' Freshly inserted rows get num_doc copied from cve_enc. Rows that already have a
                ' num_doc keep it, so existing folios are never renumbered.
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                ' Runs after the num_doc update, so the maximum includes the rows inserted in this
                ' batch.
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' Worked example: if the largest num_doc is 12, fol_act becomes 13 on the
                ' dbconf_bloq row whose des_bloq equals the book name.
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            ' With a null or empty table nothing is appended, yet this call is still made and True
            ' is still returned.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Returns the Id of the help definition described as AYUDA-CFDITipoFactor, creating it
        ''' first when the lookup finds none. A book id of zero or less skips both branches, so the
        ''' function ends without an explicit Return and yields the Integer default 0.
        ''' </summary>
        Public Function GetTipoFactorHelp() As Integer

            Try
                Dim oBookDal As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                Dim nBookid As Integer = oBookDal.GetBookId(m_BookName)
                Dim strBookDescHelp As String = "AYUDA-" + m_BookName
                Dim nHelpId As Integer

                If nBookid > 0 Then
                    Dim oTableHelp As New CLS_HELP()
                    Dim oTabEst As New CLS_TabEstInfo()
                    Dim oListHelp As List(Of CLS_TabEstInfo)

                    oTabEst.Description = strBookDescHelp
                    ' The search object carries only Description, so the match is by description.
                    ' When several definitions match, the first one in the list is used.
                    oListHelp = oTableHelp.FindBy(oTabEst)
                    If oListHelp IsNot Nothing AndAlso oListHelp.Count > 0 Then
                        Return oListHelp(0).Id
                    Else
                        ' The new definition lists the folio (NUM_DOC, headed Folio) and the key
                        ' (Clave).
                        Dim oBookDalMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        With oTabEst
                            .Field1 = "NUM_DOC"
                            .Field2 = "Clave"
                            ' The code combines a fixed prefix with the book id. For example, book
                            ' id 37 gives AF4-37.
                            .Code = "AF4-" & nBookid
                            .Header1 = "Folio"
                            .Header2 = "Clave"
                            ' The table name is resolved through CLS_MAESTRA for the same book,
                            ' rather than being taken directly from m_BookName.
                            .TableName = oBookDalMaestra.GetHeaderTableName(m_BookName)
                        End With

                        ' The value returned by Insert becomes the help id directly, with no
                        ' second lookup.
                        nHelpId = oTableHelp.Insert(oTabEst)
                        Return nHelpId
                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Returns only the Clave column. The num_doc &gt; 0 filter also drops rows whose num_doc
        ''' is still null, because a comparison with NULL is never true.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim strQuery As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

    End Class

#End Region 'CFDI Tipo Factor

#Region "CFDI Tipo Relacion"

    ''' <summary>
    ''' Same batch pattern as the tipo factor catalog, but with a Descripcion column and no help
    ''' method.
    ''' </summary>
    Public Class CLS_CFDITipoRelacionDAL

        Private m_BookName As String = "CFDITipoRelacion"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function VerifyData(TablaTipoRelacion As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaTipoRelacion IsNot Nothing AndAlso TablaTipoRelacion.Rows.Count > 0 Then
                For Each dr As DataRow In TablaTipoRelacion.Rows
                    ' Each input row must have at least two columns, because dr(1) is read for
                    ' Descripcion. Column 0 is still the only key tested for existence.
                    strSQL.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", dr(0).ToString().Replace("'", "''"), m_BookName))
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                    ' The key and description are escaped independently, so an apostrophe in
                    ' either one stays inside its own literal.
                    strSQL.AppendLine(String.Format("values('{0}', '{1}', '{2}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, dr(0).ToString().Replace("'", "''"), dr(1).ToString().Replace("'", "''")))
                Next
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            ' As above, an empty or null input still reaches this call, and the method reports
            ' True.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Lists keys only. Descripcion is stored by VerifyData but is not returned here.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim strQuery As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

    End Class

#End Region 'CFDI Tipo Relacion

#Region "CFDI Uso CFDI"

    ''' <summary>
    ''' Data access for the CFDIUsoCfdi catalog, whose rows carry Fisica and Moral values alongside
    ''' the key and description.
    ''' </summary>
    Public Class CLS_CFDIUsoCfdiDAL

        Private m_BookName As String = "CFDIUsoCfdi"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function VerifyData(TablaUsoCfdi As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaUsoCfdi IsNot Nothing AndAlso TablaUsoCfdi.Rows.Count > 0 Then
                For Each dr As DataRow In TablaUsoCfdi.Rows
                    strSQL.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", dr(0).ToString().Replace("'", "''"), m_BookName))
                    ' Input columns 0 to 3 map by position to Clave, Descripcion, Fisica and
                    ' Moral. The input table's column order must therefore match, and every value
                    ' is sent as quoted text.
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Fisica, Moral)", m_BookName))
                    strSQL.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, _
                                                    dr(0).ToString().Replace("'", "''"), dr(1).ToString().Replace("'", "''"), dr(2).ToString().Replace("'", "''"), dr(3).ToString().Replace("'", "''")))
                Next
                ' This num_doc fill is what makes the new rows visible to GetCatalogo, which
                ' filters on num_doc > 0.
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        Public Function GetCatalogo() As DataTable
            Dim strQuery As String = String.Format("select {1} from {0} where num_doc > 0",
                                                   m_BookName, "Clave")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

        ''' <summary>
        ''' Finds or creates the AYUDA-CFDIUsoCfdi help definition, showing Clave and Descripcion.
        ''' When the book id is not positive, the result is the default 0.
        ''' </summary>
        Public Function GetUsoCFDIHelp() As Integer
            Try
                Dim oBookDal As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                Dim nBookid As Integer = oBookDal.GetBookId(m_BookName)
                Dim strBookDescHelp As String = "AYUDA-" + m_BookName
                Dim nHelpId As Integer

                If nBookid > 0 Then
                    Dim oTableHelp As New CLS_HELP()
                    Dim oTabEst As New CLS_TabEstInfo()
                    Dim oListHelp As List(Of CLS_TabEstInfo)

                    oTabEst.Description = strBookDescHelp
                    oListHelp = oTableHelp.FindBy(oTabEst)
                    If oListHelp IsNot Nothing AndAlso oListHelp.Count > 0 Then
                        Return oListHelp(0).Id
                    Else
                        ' Only reached when no definition with this description exists, so
                        ' repeated calls reuse the first one inserted instead of creating
                        ' duplicates.
                        Dim oBookDalMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        With oTabEst
                            .Field1 = "Clave"
                            .Field2 = "Descripcion"
                            .Code = "AF4-" & nBookid
                            .Header1 = "Clave"
                            .Header2 = "Descripcion"
                            .TableName = oBookDalMaestra.GetHeaderTableName(m_BookName)
                        End With

                        nHelpId = oTableHelp.Insert(oTabEst)
                        Return nHelpId
                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

#End Region 'CFDI Uso CFDI

#Region "CFDI Clave Producto o Servicio"

    ''' <summary>
    ''' Data access for the CFDIClaveProdServ catalog. Unlike the other classes here, VerifyData
    ''' replaces the table's contents rather than adding missing keys.
    ''' </summary>
    Public Class CLS_CFDIClaveProdServDAL

        ''' <summary>
        ''' As a Public Const, this can be read as CLS_CFDIClaveProdServDAL.m_BookName without an
        ''' instance, and it cannot be changed at run time.
        ''' </summary>
        Public Const m_BookName As String = "CFDIClaveProdServ"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function VerifyData(TablaClaveProdServ As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaClaveProdServ IsNot Nothing AndAlso TablaClaveProdServ.Rows.Count > 0 Then
                ' Truncation runs first in the batch, so any key absent from the input is removed.
                ' With a null or empty input, this line is never added and the existing table is
                ' kept.
                strSQL.AppendLine(String.Format("truncate table {0}", m_BookName))
                For Each dr As DataRow In TablaClaveProdServ.Rows
                    ' There is no existence check, because the table was just emptied. Duplicate
                    ' keys in the input therefore produce duplicate rows.
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion)", m_BookName))
                    ' Each input row must have at least two columns: column 0 for Clave and column
                    ' 1 for Descripcion.
                    strSQL.AppendLine(String.Format("values('{0}', '{1}', '{2}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, dr(0).ToString().Replace("'", "''"), dr(1).ToString().Replace("'", "''")))
                Next
                ' After truncation every row has a null num_doc, so all reloaded rows take their
                ' num_doc from cve_enc.
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Returns only Clave, for rows whose num_doc was filled by the reload.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim strQuery As String = String.Format("select {1} from {0} where num_doc > 0",
                                                   m_BookName, "Clave")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

        ''' <summary>
        ''' Works like the other help methods, but the definition gets a third column,
        ''' EstimuloFranjaFronteriza, with a matching header.
        ''' </summary>
        Public Function GetClaveProdServHelp() As Integer
            Try
                Dim oBookDal As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                Dim nBookid As Integer = oBookDal.GetBookId(m_BookName)
                Dim strBookDescHelp As String = "AYUDA-" + m_BookName
                Dim nHelpId As Integer

                If nBookid > 0 Then
                    Dim oTableHelp As New CLS_HELP()
                    Dim oTabEst As New CLS_TabEstInfo()
                    Dim oListHelp As List(Of CLS_TabEstInfo)

                    oTabEst.Description = strBookDescHelp
                    oListHelp = oTableHelp.FindBy(oTabEst)
                    If oListHelp IsNot Nothing AndAlso oListHelp.Count > 0 Then
                        Return oListHelp(0).Id
                    Else
                        Dim oBookDalMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        With oTabEst
                            .Field1 = "Clave"
                            .Field2 = "Descripcion"
                            ' Field3 and Header3 are set only here. The other help definitions in
                            ' this file leave them unset.
                            .Field3 = "EstimuloFranjaFronteriza"
                            .Code = "AF4-" & nBookid
                            .Header1 = "Clave"
                            .Header2 = "Descripcion"
                            .Header3 = "EstimuloFranjaFronteriza"
                            .TableName = oBookDalMaestra.GetHeaderTableName(m_BookName)
                        End With

                        nHelpId = oTableHelp.Insert(oTabEst)
                        Return nHelpId
                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Function

    End Class

#End Region 'CFDI Clave Producto o Servicio

#Region "CFDI Clave de unidad"

    ''' <summary>
    ''' Data access for the CFDIClaveUnidad catalog, which stores a Nombre and Simbolo besides the
    ''' key and description.
    ''' </summary>
    Public Class CLS_CFDIClaveUnidadDAL

        Private m_BookName As String = "CFDIClaveUnidad"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function VerifyData(TablaClaveUnidad As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaClaveUnidad IsNot Nothing AndAlso TablaClaveUnidad.Rows.Count > 0 Then
                For Each dr As DataRow In TablaClaveUnidad.Rows
                    strSQL.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", dr(0).ToString().Replace("'", "''"), m_BookName))
                    ' Input columns 0 to 3 map by position to Clave, Nombre, Descripcion and
                    ' Simbolo, so the input table's column order must match.
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave, Nombre, Descripcion, Simbolo)", m_BookName))
                    strSQL.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, dr(0).ToString().Replace("'", "''"), dr(1).ToString().Replace("'", "''"), dr(2).ToString().Replace("'", "''"), dr(3).ToString().Replace("'", "''")))
                Next
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        Public Function GetCatalogo() As DataTable
            ' The only catalog query here that returns two columns, Clave and Nombre.
            Dim strQuery As String = String.Format("select {1},{2} from {0} where num_doc > 0",
                                                   m_BookName, "Clave", "Nombre")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

        ''' <summary>
        ''' Finds or creates the AYUDA-CFDIClaveUnidad help definition. Its second field is Nombre,
        ''' shown under the header Descripcion. When the book id is not positive, the result is the
        ''' default 0.
        ''' </summary>
        Public Function GetClaveUnidadHelp() As Integer
            Try
                Dim oBookDal As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                Dim nBookid As Integer = oBookDal.GetBookId(m_BookName)
                Dim strBookDescHelp As String = "AYUDA-" + m_BookName
                Dim nHelpId As Integer

                If nBookid > 0 Then
                    Dim oTableHelp As New CLS_HELP()
                    Dim oTabEst As New CLS_TabEstInfo()
                    Dim oListHelp As List(Of CLS_TabEstInfo)

                    oTabEst.Description = strBookDescHelp
                    oListHelp = oTableHelp.FindBy(oTabEst)
                    If oListHelp IsNot Nothing AndAlso oListHelp.Count > 0 Then
                        Return oListHelp(0).Id
                    Else
                        Dim oBookDalMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        With oTabEst
                            .Field1 = "Clave"
                            .Field2 = "Nombre"
                            .Code = "AF4-" & nBookid
                            .Header1 = "Clave"
                            .Header2 = "Descripcion"
                            .TableName = oBookDalMaestra.GetHeaderTableName(m_BookName)
                        End With

                        nHelpId = oTableHelp.Insert(oTabEst)
                        Return nHelpId
                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

#End Region 'CFDI Clave de unidad

#Region "CFDI Forma Pago"

    ''' <summary>
    ''' Data access for the CFDIFormaPago catalog, whose rows carry a Bancarizado value and two
    ''' account patterns.
    ''' </summary>
    Public Class CLS_CFDIFormaPagoDAL

        Private m_BookName As String = "CFDIFormaPago"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Input columns 0 to 4 map by position to Clave, Descripcion, Bancarizado,
        ''' PatronCuentaOrdenante and PatronCuentaBeneficiaria. Existing keys are skipped as in the
        ''' other incremental catalogs.
        ''' </summary>
        Public Function VerifyData(TablaFormaPago As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaFormaPago IsNot Nothing AndAlso TablaFormaPago.Rows.Count > 0 Then
                For Each dr As DataRow In TablaFormaPago.Rows
                    strSQL.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", dr(0).ToString().Replace("'", "''"), m_BookName))
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Bancarizado, PatronCuentaOrdenante, PatronCuentaBeneficiaria)", m_BookName))
                    ' Rows must have at least five columns, because indexes 0 to 4 are read
                    ' while the arguments are built.
                    strSQL.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}', '{5}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, dr(0).ToString().Replace("'", "''"), dr(1).ToString().Replace("'", "''"), dr(2).ToString().Replace("'", "''"), dr(3).ToString().Replace("'", "''"), dr(4).ToString().Replace("'", "''")))
                Next
                ' The fill and folio steps are the same as in the other catalogs and run once,
                ' after all the conditional inserts.
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        Public Function GetCatalogo() As DataTable
            ' Returns only Clave. The patterns and Bancarizado value stay in the table and are not
            ' returned here.
            Dim strQuery As String = String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

        ''' <summary>
        ''' Finds or creates the AYUDA-CFDIFormaPago help definition, showing Clave and Descripcion.
        ''' When the book id is not positive, the result is the default 0.
        ''' </summary>
        Public Function GetFormaPagoHelp() As Integer
            Try
                Dim oBookDal As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
                Dim nBookid As Integer = oBookDal.GetBookId(m_BookName)
                Dim strBookDescHelp As String = "AYUDA-" + m_BookName
                Dim nHelpId As Integer

                If nBookid > 0 Then
                    Dim oTableHelp As New CLS_HELP()
                    Dim oTabEst As New CLS_TabEstInfo()
                    Dim oListHelp As List(Of CLS_TabEstInfo)

                    oTabEst.Description = strBookDescHelp
                    oListHelp = oTableHelp.FindBy(oTabEst)
                    If oListHelp IsNot Nothing AndAlso oListHelp.Count > 0 Then
                        Return oListHelp(0).Id
                    Else
                        Dim oBookDalMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        With oTabEst
                            .Field1 = "Clave"
                            .Field2 = "Descripcion"
                            .Code = "AF4-" & nBookid
                            .Header1 = "Clave"
                            .Header2 = "Descripcion"
                            .TableName = oBookDalMaestra.GetHeaderTableName(m_BookName)
                        End With

                        nHelpId = oTableHelp.Insert(oTabEst)
                        Return nHelpId
                    End If

                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

#End Region 'CFDI Forma Pago

#Region "CFDI Num Pedimento Aduana"

    ''' <summary>
    ''' Data access for the CFDINumPedimentoAduana catalog. It has the same insert-if-missing batch
    ''' as the others, and no help method.
    ''' </summary>
    Public Class CLS_CFDINumPedimentoAduanaDAL

        Private m_BookName As String = "CFDINumPedimentoAduana"

        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function VerifyData(TablaNumPedimentoAduana As DataTable) As Boolean
            Dim strSQL As New StringBuilder()
            If TablaNumPedimentoAduana IsNot Nothing AndAlso TablaNumPedimentoAduana.Rows.Count > 0 Then
                For Each dr As DataRow In TablaNumPedimentoAduana.Rows
                    strSQL.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", dr(0).ToString().Replace("'", "''"), m_BookName))
                    ' Input columns 0 to 3 map by position to Clave, Patente, Ejercicio and
                    ' Cantidad. All of them, including Ejercicio and Cantidad, are written as
                    ' quoted literals.
                    strSQL.AppendLine(String.Format("insert into {0}(Usuario, Clave, Patente, Ejercicio, Cantidad)", m_BookName))
                    strSQL.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales, dr(0).ToString().Replace("'", "''"), dr(1).ToString().Replace("'", "''"), dr(2).ToString().Replace("'", "''"), dr(3).ToString().Replace("'", "''")))
                Next
                strSQL.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
                strSQL.AppendLine("declare @NextFolio int")
                strSQL.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
                ' Worked example: with existing folios 1 to 4 and one new row whose cve_enc is 9,
                ' the maximum becomes 9 and fol_act becomes 10.
                strSQL.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
            End If
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), ConnectionString)
            Return True
        End Function

        ''' <summary>
        ''' Returns only Clave, for rows whose num_doc is positive.
        ''' </summary>
        Public Function GetCatalogo() As DataTable
            Dim strQuery As String = String.Format("select {1} from {0} where num_doc > 0",
                                                   m_BookName, "Clave")
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
        End Function

    End Class

#End Region 'CFDI Num Pedimento Aduana

End Namespace
