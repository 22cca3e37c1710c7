' Brings an invoice header/detail pair of SQL Server tables up to date and works on invoices that
' have been marked as editable. VerifyInterfaseFields looks up the connection for ProgramName and
' SectionName. It adds any header or detail columns that the cached schemas lack, chosen by the
' product version, and makes sure the dbInterfaseBitacora table exists. The other methods run on
' the ConnectionString property. They list headers flagged both editable and processed, load one
' of those headers with its detail rows, and clear the two flags once an edit is saved. Two
' lookups also return a row from a book-numbered dbENC table. Every value embedded in a quoted SQL
' literal first goes through EscapeSqlValue.
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Informix
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Namespace DataLayer.Interfaces
Partial Public Class CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' Doubles each single quote so the text stays inside a '...' SQL literal. For example, O'Brien
    ''' becomes O''Brien. Convert.ToString turns Nothing into an empty string, so a missing value
    ''' becomes ''. Only quoted literals are covered; numbers and identifiers spliced into SQL
    ''' elsewhere do not pass through here.
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns True only after the whole upgrade path has run. In every other case the function
    ''' ends without a Return, so VB gives back the default False. That covers no connection info, a
    ''' connection type other than SQL Server, a failed connection check, missing product info, or a
    ''' caught exception.
    ''' </summary>
    Public Function VerifyInterfaseFields() As Boolean
        Try
            Dim ConnectionDB As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_DatabaseConnection = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_DatabaseConnection
            ' The ALTER and CREATE statements below run on the connection string built from this
            ' entry, not on the instance's ConnectionString that the other methods use.
            Dim DBInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo = ConnectionDB.GetEntityObject(ProgramName, SectionName)
            ' Id > 0 is how a real entry is told apart from an empty object. Only SQL Server
            ' entries go on, because the DDL below uses T-SQL syntax.
            If DBInfo IsNot Nothing AndAlso DBInfo.Id > 0 AndAlso DBInfo.DatabaseType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.eDatabaseType.SQLServer Then
                Dim TempConnString = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_DatabaseConnection.GetConnectionString(DBInfo)

                ' The schema is left untouched unless SqlHelper reports that the connection string
                ' works.
                If SqlHelper.VerifyDatabaseConnection(TempConnString) Then
                    Dim ProductInfoBL As LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
                    Dim EstuderProductInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = ProductInfoBL.GetEntityObject
                    ' An empty EstuderVersion would make the version comparisons below
                    ' meaningless, so the method stops here and returns False.
                    If EstuderProductInfo IsNot Nothing AndAlso EstuderProductInfo.Id > 0 AndAlso Not String.IsNullOrEmpty(EstuderProductInfo.EstuderVersion) Then

                        'Interfase Fisica
                        Dim FieldsList As String = String.Empty

                        'Version 2.3.6.0
                        If EstuderProductInfo.EstuderVersion <= "2.3.6.0" Then

                            'Encabezado
                            If m_EncabezadoSchema IsNot Nothing Then
                                ' Each missing column is added to FieldsList as "name type", with
                                ' a comma before it when the list is not empty. If only
                                ' IepsImporte and esEditable are missing, the list becomes
                                ' "IepsImporte float,esEditable bit default(0)". A column that the
                                ' cached m_EncabezadoSchema already has is skipped, so running
                                ' this again adds nothing twice. When m_EncabezadoSchema is
                                ' Nothing, no header columns are considered at all.
                                If Not (m_EncabezadoSchema.Columns.Contains("IepsPorcentaje")) _
                                Then
                                    'Version 7.6.0

                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "IepsPorcentaje")
                                End If

                                If Not (m_EncabezadoSchema.Columns.Contains("IepsImporte")) _
                                Then
                                    'Version 7.6.0

                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "IepsImporte")
                                End If

                                ' default(0) gives rows that already exist a value of 0 for this
                                ' flag. The queries below still wrap flags in isnull(...,0),
                                ' because columns added without a default stay NULL.
                                If Not (m_EncabezadoSchema.Columns.Contains("esEditable")) _
                                Then
                                    'Version 6.8.0

                                    FieldsList = FieldsList & String.Format("{0}{1} bit default(0)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "esEditable")
                                End If

                                'Facturak
                                If Not (m_EncabezadoSchema.Columns.Contains("FacturakError")) _
                                Then
                                    ' FacturakError is one of the filters in
                                    ' GetEditableInvoicesToProcess, so the header must have it
                                    ' before that query can run.
                                    FieldsList = FieldsList & String.Format("{0}{1} bit default(0)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FacturakError")
                                End If

                                If Not (m_EncabezadoSchema.Columns.Contains("FacturakErrorMessage")) _
                                Then
                                    ' Error text can be up to 4000 characters, the largest size
                                    ' nvarchar(n) allows without max.
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(4000)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FacturakErrorMessage")
                                End If

                                If Not (m_EncabezadoSchema.Columns.Contains("FacturakFhaHoraCFD")) _
                                Then
                                    ' FacturakFhaHoraCFD is added as a plain datetime with no
                                    ' default, so existing rows get NULL.
                                    FieldsList = FieldsList & String.Format("{0}{1} datetime", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FacturakFhaHoraCFD")
                                End If

                                If Not (m_EncabezadoSchema.Columns.Contains("FacturakFileNameTXT")) _
                                Then
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(50)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FacturakFileNameTXT")
                                End If
                            End If

                        End If

                        If EstuderProductInfo.EstuderVersion <= "3.6.0.7" Then
                            'Encabezado
                            If m_EncabezadoSchema IsNot Nothing Then
                                ' NumCtaPago is one of the columns UpdateEditableInvoiceToProcess
                                ' writes to, so it is created here for products at or below
                                ' 3.6.0.7.
                                If Not (m_EncabezadoSchema.Columns.Contains("NumCtaPago")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "NumCtaPago")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("SerieFolioFiscalOriginal")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "SerieFolioFiscalOriginal")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("FolioFiscalOriginal")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FolioFiscalOriginal")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("MontoFolioFiscalOriginal")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "MontoFolioFiscalOriginal")
                                End If
                                ' Unlike the nvarchar columns around it, this date column says
                                ' null explicitly, so existing rows are given NULL.
                                If Not (m_EncabezadoSchema.Columns.Contains("FechaFolioFiscalOriginal")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} datetime null", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FechaFolioFiscalOriginal")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("Observaciones6")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones6")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("Observaciones7")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones7")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("Observaciones8")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones8")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("Observaciones9")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones9")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("Observaciones10")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones10")
                                End If
                                ' The ExtraNumerico columns are float, while the Observaciones
                                ' columns are nvarchar(500).
                                If Not (m_EncabezadoSchema.Columns.Contains("ExtraNumerico6")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico6")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("ExtraNumerico7")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico7")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("ExtraNumerico8")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico8")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("ExtraNumerico9")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico9")
                                End If
                                If Not (m_EncabezadoSchema.Columns.Contains("ExtraNumerico10")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico10")
                                End If
                            End If
                        End If

                        ' SQL Server accepts several columns after one ADD, so all missing header
                        ' columns go in through a single statement. When nothing is missing, no
                        ' statement is sent.
                        If Not String.IsNullOrEmpty(FieldsList) Then
                            ' Column names and types here are fixed literals from this method, not
                            ' outside input, so they are put into the SQL text as they are.
                            Dim SqlEnc As String = String.Format("alter table FacturaEncabezado add {0}", FieldsList)
                            SqlHelper.ExecuteNonQuery(SqlEnc, TempConnString)
                        End If

                        ' The list is cleared so the detail ALTER does not repeat the header
                        ' columns.
                        FieldsList = String.Empty

                        ' The detail blocks work like the header blocks: each is guarded by a
                        ' version test and by m_DetalleSchema being present, and each adds only
                        ' the columns that are missing.
                        If EstuderProductInfo.EstuderVersion <= "2.3.6.0" Then
                            'Detalle
                            If m_DetalleSchema IsNot Nothing Then

                                ' IepsImporte and IepsPorcentaje are added to the detail table as
                                ' well as the header. The same names can exist in both because
                                ' each table has its own ALTER.
                                If Not (m_DetalleSchema.Columns.Contains("IepsImporte")) _
                                Then
                                    'Version 7.6.0
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "IepsImporte")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("IepsPorcentaje")) _
                                Then
                                    'Version 7.6.0
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "IepsPorcentaje")
                                End If

                                ' The three columns Aduana, FhaPedimento and Pedimento are
                                ' nvarchar(max). So FhaPedimento holds text, unlike the datetime
                                ' columns on the header.
                                If Not (m_DetalleSchema.Columns.Contains("Aduana")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(max)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Aduana")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("FhaPedimento")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(max)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "FhaPedimento")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Pedimento")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(max)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Pedimento")
                                End If

                                ' ExtraNumerico1 to 5 and Observaciones2 to 5 are created here,
                                ' only for products at or below 2.3.6.0. The 6 to 10 sets come in
                                ' the next block.
                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico1")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico1")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico2")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico2")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico3")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico3")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico4")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico4")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico5")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico5")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones2")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones2")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones3")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones3")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones4")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones4")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones5")) _
                                Then
                                    'Version 3.6.0.2
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones5")
                                End If
                            End If
                        End If

                        If EstuderProductInfo.EstuderVersion <= "3.6.0.7" Then
                            If m_DetalleSchema IsNot Nothing Then

                                ' This list has Observaciones6 to 10 and ExtraNumerico6 to 10, the
                                ' same names and types as the header block, but checked against
                                ' the detail schema.
                                If Not (m_DetalleSchema.Columns.Contains("Observaciones6")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones6")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones7")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones7")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones8")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones8")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones9")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones9")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("Observaciones10")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "Observaciones10")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico6")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico6")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico7")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico7")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico8")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico8")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico9")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico9")
                                End If

                                If Not (m_DetalleSchema.Columns.Contains("ExtraNumerico10")) _
                                Then
                                    'Version 3.6.0.3
                                    FieldsList = FieldsList & String.Format("{0}{1} float", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "ExtraNumerico10")
                                End If

                            End If
                        End If

                        If EstuderProductInfo.EstuderVersion <= "3.6.3.6" Then
                            If m_DetalleSchema IsNot Nothing Then
                                If Not (m_DetalleSchema.Columns.Contains("CuentaPredial")) _
                                Then
                                    'Version 3.6.3.7
                                    FieldsList = FieldsList & String.Format("{0}{1} nvarchar(500)", CStr(IIf(String.IsNullOrEmpty(FieldsList), "", ",")), "CuentaPredial")
                                End If

                            End If
                        End If


                        ' One ALTER on FacturaDetalle carries every missing detail column from the
                        ' three blocks above. It is skipped when the list is empty.
                        If Not String.IsNullOrEmpty(FieldsList) Then
                            Dim SqlDet As String = String.Format("alter table FacturaDetalle add {0}", FieldsList)
                            SqlHelper.ExecuteNonQuery(SqlDet, TempConnString)
                        End If

                        ' Runs on every successful call, whether or not columns were added. The IF
                        ' NOT EXISTS check against sysobjects for a user table with this name
                        ' makes it a no-op once the table exists.
                        Dim strSql = New StringBuilder
                        strSql.AppendLine("if not exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[dbInterfaseBitacora]') and OBJECTPROPERTY(id, N'IsUserTable') = 1)")
                        strSql.AppendLine("create table dbInterfaseBitacora (Fecha datetime, Hora datetime, Origen nvarchar(100), Mensaje nvarchar(4000));")
                        SqlHelper.ExecuteNonQuery(strSql.ToString, TempConnString)
                        Return True
                    End If
                End If

            End If
        Catch ex As Exception
            ' The error is only written to the console and not rethrown, so callers see it as a
            ' False return. An ALTER that fails partway leaves any earlier statement applied.
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.VerifyInterfaseFields: {0}", ex.Message)
            Console.WriteLine(msg)
        End Try
    End Function

    ''' <summary>
    ''' Both parameters are untyped Objects and are turned into text by EscapeSqlValue.
    ''' </summary>
    Public Function UpdateEdiciones(ByVal NoDeControl, ByVal Serie) As Integer
        Try
            Dim strSql As String = ""

            ' Clears both flags only on rows where both are still 1, so calling it again or on a
            ' row already reset changes nothing. Here the flags are compared directly, without
            ' isnull, so NULL flags never match.
            strSql = "UPDATE FacturaEncabezado SET FacturakProcesado = 0, esEditable = 0 WHERE NoDeControl ='" & EscapeSqlValue(NoDeControl) & "' AND Serie='" & EscapeSqlValue(Serie) & _
            "' AND FacturakProcesado = 1 AND esEditable = 1"

            ' Returns the affected-row count from SqlHelper. 0 means no row with this control
            ' number and series was still marked editable and processed.
            Dim Result As Integer = SqlHelper.ExecuteNonQuery(strSql.ToString, ConnectionString)

            Return Result
        Catch ex As Exception
            Dim msg As String = String.Format("UpdateEdiciones: {0}", ex.Message)
            Console.WriteLine(msg)
            ' Callers get a new Exception that holds only the prefixed message text. The original
            ' exception object is not attached to it.
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Lists the headers that are waiting to have an edit processed: editable, already processed,
    ''' and not in error.
    ''' </summary>
    Public Function GetEditableInvoicesToProcess() As DataTable

        Try

            Dim SQLQuery As StringBuilder = New StringBuilder
            ' Each column goes on its own line; every column after Id starts with a comma, so the
            ' select list stays valid when a line is added or removed.
            SQLQuery.AppendLine(String.Format("select {0}", "Id"))
            SQLQuery.AppendLine(String.Format(",{0}", "ReceptorRFC"))
            SQLQuery.AppendLine(String.Format(",{0}", "ReceptorRazonSocial"))
            SQLQuery.AppendLine(String.Format(",{0}", "NoDeControl"))
            SQLQuery.AppendLine(String.Format(",{0}", "NoDeOrden"))
            SQLQuery.AppendLine(String.Format(",{0}", "NoDeRemision"))
            SQLQuery.AppendLine(String.Format(",{0}", "Serie"))
            SQLQuery.AppendLine(String.Format(",{0}", "Fecha"))
            SQLQuery.AppendLine(String.Format(",{0}", "Observaciones1"))
            SQLQuery.AppendLine(String.Format(",{0}", "Observaciones4"))
            ' isnull(...,0) counts a NULL flag as 0. So a row whose EsEditable or
            ' FacturakProcesado is NULL is left out, and a NULL FacturakError counts as no error.
            SQLQuery.AppendLine("from FacturaEncabezado where isnull(EsEditable,0)=1 and isnull(FacturakProcesado,0)=1 and isnull(FacturakError,0)=0;")

            ' The third argument, 350, is passed to SqlHelper only for this query; the other calls
            ' in the file use its two-argument form.
            Return SqlHelper.ExecuteDatatable(SQLQuery.ToString, ConnectionString, 350)
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetEditableInvoicesToProcess: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' Looks up the header by control number, series and invoice day, and returns a new operation
    ''' object built from it, with its detail rows. If no header matches, the object passed in comes
    ''' back unchanged, with nothing loaded. Nothing as input raises the exception below.
    ''' </summary>
    Public Function GetEditableGenericSQLOperation(ByVal SQLOperation As CLS_InterfaseGenericOperationInfo) As CLS_InterfaseGenericOperationInfo
        Try

            If SQLOperation IsNot Nothing Then

                Dim GenericSQLOperation = SQLOperation

                Dim SQLQuery As StringBuilder = New StringBuilder
                ' The series comes from GenericSQLOperation.Serie.Serie, so a Nothing Serie throws
                ' here and is reported through the Catch.
                SQLQuery.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", EscapeSqlValue(GenericSQLOperation.NumeroControl)))
                SQLQuery.AppendLine(String.Format("and {0} = '{1}' ", "Serie", EscapeSqlValue(GenericSQLOperation.Serie.Serie)))
                ' dateadd/datediff cuts Fecha to midnight, so a header stored with any time on
                ' that day matches. The yyyyMMdd literal is read the same under any server session
                ' date format, and has no culture-dependent separator.
                SQLQuery.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "Fecha", _
                                                  CDate(GenericSQLOperation.FechaFactura).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)))

                ' All three filters must match. If several headers match, only the first row is
                ' used below.
                Dim dtEncabezado As DataTable = SqlHelper.ExecuteDatatable(SQLQuery.ToString, ConnectionString)
                If dtEncabezado IsNot Nothing AndAlso dtEncabezado.Rows.Count > 0 Then

                    ' SQLOperation now points to a new object made by GetSQLOperationHeader from
                    ' the header row. The input was kept in GenericSQLOperation only to build the
                    ' query.
                    SQLOperation = GetSQLOperationHeader(dtEncabezado.Rows(0))
                    ' The whole header table is copied so the returned object keeps its own rows,
                    ' separate from dtEncabezado.
                    SQLOperation.dtFacturaEncabezado = dtEncabezado.Copy

                    'Recuperar los items

                    SQLQuery = New StringBuilder
                    ' The header Id is placed without quotes, because it is read from the database
                    ' and not passed in by the caller.
                    SQLQuery.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtEncabezado.Rows(0)("Id")))

                    Dim dtDetalle As DataTable = SqlHelper.ExecuteDatatable(SQLQuery.ToString, ConnectionString)
                    If dtDetalle IsNot Nothing AndAlso dtDetalle.Rows.Count > 0 Then

                        SQLOperation.dtFacturaDetalle = dtDetalle.Copy

                        For Each row As DataRow In dtDetalle.Rows
                            ' Each detail line is converted with the header's Moneda and its
                            ' Paridad as a Double, so header fields must be filled before details.
                            ' CDbl throws if Paridad cannot be converted, and that is reported
                            ' through the Catch.
                            SQLOperation.Detalle.Add(GetSQLOperationDetail(row, SQLOperation.Moneda, CDbl(SQLOperation.Paridad)))
                        Next
                    End If

                End If

                Return SQLOperation

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Reads from the table named dbENC followed by the book number; BookId 12 queries dbENC12.
    ''' BookId is an Integer, so only digits can reach the table name. Rows with Num_Doc of 0 or
    ''' less are ignored.
    ''' </summary>
    Public Function getFacturaRel(ByVal UUID As String, ByVal BookId As Integer, Optional ConnString As String = "") As DataRow
        Try
            Dim strSql As String = String.Format("select * from dbENC{0} where UUID = '{1}' And Num_Doc > 0", BookId, EscapeSqlValue(UUID))
            ' ConnString is passed through unchanged, so with the default "" no connection string
            ' is given. getFacturaRelByNoControl instead falls back to ConnectionString.
            Dim dtFact As DataTable = SqlHelper.ExecuteDatatable(strSql, ConnString)

            If dtFact IsNot Nothing AndAlso dtFact.Rows.Count > 0 Then
                Return dtFact.Rows(0)
            Else
                ' A lookup with no match raises this exception. The Catch below catches it too and
                ' rethrows it with the method-name prefix added, so callers never get Nothing.
                Throw New Exception("No se encontró Ningúna factura.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Works like getFacturaRel, but looks up by control number in the same book-numbered dbENC
    ''' table, and returns the first row with num_doc &gt; 0.
    ''' </summary>
    Public Function getFacturaRelByNoControl(ByVal NoControl As String, ByVal BookId As Integer, Optional ConnString As String = "") As DataRow
        Try
            Dim strSql As String = String.Format("select * from dbENC{0} where NoControl = '{1}' and num_doc > 0", BookId, EscapeSqlValue(NoControl))
            ' An empty, whitespace-only or Nothing ConnString makes the query use the instance's
            ' ConnectionString.
            Dim dtFact As DataTable = SqlHelper.ExecuteDatatable(strSql, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, Me.ConnectionString))

            If dtFact IsNot Nothing AndAlso dtFact.Rows.Count > 0 Then
                Return dtFact.Rows(0)
            Else
                Throw New Exception("No se encontró Ningúna factura.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_GenericSQLInterfaseDAO.getFacturaRelByNoControl: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Saves the edited payment fields and receiver email and clears both flags in one UPDATE. So a
    ''' header leaves GetEditableInvoicesToProcess once its edit has been written.
    ''' </summary>
    Public Function UpdateEditableInvoiceToProcess(ByVal SQLOperation As CLS_InterfaseGenericOperationInfo) As Integer
        Try
            Dim strSql = New StringBuilder
            strSql.AppendLine("UPDATE FacturaEncabezado")
            strSql.AppendLine("SET FacturakProcesado = 0")
            strSql.AppendLine("    ,EsEditable = 0")
            ' Each SET value goes through EscapeSqlValue, so a Nothing field is stored as an empty
            ' string, not NULL.
            strSql.AppendLine(String.Format("    ,{0}='{1}'", "FormaDePago", EscapeSqlValue(SQLOperation.FormaPago)))
            strSql.AppendLine(String.Format("    ,{0}='{1}'", "CondicionesDePago", EscapeSqlValue(SQLOperation.CondicionesPago)))
            strSql.AppendLine(String.Format("    ,{0}='{1}'", "MetodoDePago", EscapeSqlValue(SQLOperation.MetodoPago)))
            ' Unlike the other fields, NumCtaPago has ToString called on it directly, so a Nothing
            ' value throws here and the update does not run.
            strSql.AppendLine(String.Format("    ,{0}='{1}'", "NumCtaPago", EscapeSqlValue(SQLOperation.NumCtaPago.ToString)))
            strSql.AppendLine(String.Format("    ,{0}='{1}'", "ReceptorEmail", EscapeSqlValue(SQLOperation.Receptor.Email)))

            ' The AppendLine above ends the SET list with a line break, and the space at the end
            ' of this line separates it from the AND that follows. The series is matched against
            ' FolioSerie.
            strSql.Append(String.Format("WHERE NoDeControl = '{0}' AND Serie = '{1}' ", EscapeSqlValue(SQLOperation.NumeroControl), EscapeSqlValue(SQLOperation.FolioSerie)))
            ' As in UpdateEdiciones, only rows with both flags still at 1 are changed, so a header
            ' reset in the meantime is not overwritten.
            strSql.Append(String.Format("AND FacturakProcesado = 1 AND esEditable = 1", ""))

            Dim sql As String = strSql.ToString
            ' Returns the affected-row count. 0 means the header was not found or had already been
            ' reset.
            Dim Result As Integer = SqlHelper.ExecuteNonQuery(strSql.ToString, ConnectionString)

            Return Result
        Catch ex As Exception
            Dim msg As String = String.Format("UpdateEditableInvoiceToProcess: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function
End Class
End Namespace
