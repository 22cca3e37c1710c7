' Keeps the SQL Server invoice interface tables in step with the product version and reads them
' for the invoice-editing workflow. VerifyInterfaseFields checks the configured connection and the
' product version. It then adds any columns missing from the cached header and detail schemas and
' creates the log table if needed. The other queries filter on columns such as esEditable and
' FacturakError, which that method may add. GetEditableInvoicesToProcess lists headers flagged as
' editable and processed, GetEditableGenericSQLOperation loads one such invoice with its detail
' rows, and UpdateEdiciones resets both flags for one invoice. The two getFacturaRel lookups read
' an issued document from a per-book dbENC table, by UUID or by control number.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.SystemCore.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Namespace DataLayer.Interfaces
    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Returns True only when all of these hold: the connection record is a SQL Server one with
        ''' a positive Id, the server answers, the product record has a version, and every ALTER and
        ''' the log-table statement ran without error. Any other path ends without a Return, so the
        ''' Boolean default False comes back. Exceptions are written to the console and also end in
        ''' False.
        ''' </summary>
        Public Function VerifyInterfaseFields() As Boolean
            Try
                ' Connection settings are looked up by ProgramName and SectionName. The same
                ' connection string is used for every statement below, not the class
                ' ConnectionString.
                Dim DatabaseConnectionInfo As CLS_DatabaseConnectionInfo = New CLS_DatabaseConnection().GetEntityObject(ProgramName, SectionName)
                If DatabaseConnectionInfo IsNot Nothing AndAlso DatabaseConnectionInfo.Id > 0 AndAlso DatabaseConnectionInfo.DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.SQLServer Then
                    Dim ConnStr = CLS_DatabaseConnection.GetConnectionString(DatabaseConnectionInfo)
                    If SqlHelper.VerifyDatabaseConnection(ConnStr) Then
                        ' The product version read here decides which column tiers are checked for
                        ' both tables.
                        Dim ProductInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo().GetEntityObject
                        If ProductInfo IsNot Nothing AndAlso ProductInfo.Id > 0 AndAlso Not String.IsNullOrEmpty(ProductInfo.EstuderVersion) Then
                            ' Consulta gathers a comma-separated column list, so all missing
                            ' header columns are added by a single ALTER TABLE statement.
                            Dim Consulta = ""
                            If ProductInfo.EstuderVersion <= "2.3.6.0" AndAlso m_EncabezadoSchema IsNot Nothing Then
                                ' Each line adds a column only when the cached schema lacks it,
                                ' and adds a leading comma only when Consulta already has text. If
                                ' only IepsPorcentaje and esEditable are missing, Consulta becomes
                                ' "IepsPorcentaje float,esEditable bit default(0)".
                                If Not m_EncabezadoSchema.Columns.Contains("IepsPorcentaje") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "IepsPorcentaje")
                                If Not m_EncabezadoSchema.Columns.Contains("IepsImporte") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "IepsImporte")
                                If Not m_EncabezadoSchema.Columns.Contains("esEditable") Then Consulta &= String.Format("{0}{1} bit default(0)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "esEditable")
                                If Not m_EncabezadoSchema.Columns.Contains("FacturakError") Then Consulta &= String.Format("{0}{1} bit default(0)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FacturakError")
                                If Not m_EncabezadoSchema.Columns.Contains("FacturakErrorMessage") Then Consulta &= String.Format("{0}{1} nvarchar(4000)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FacturakErrorMessage")
                                If Not m_EncabezadoSchema.Columns.Contains("FacturakFhaHoraCFD") Then Consulta &= String.Format("{0}{1} datetime", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FacturakFhaHoraCFD")
                                If Not m_EncabezadoSchema.Columns.Contains("FacturakFileNameTXT") Then Consulta &= String.Format("{0}{1} nvarchar(50)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FacturakFileNameTXT")
                            End If
                            ' Second header tier: the original-fiscal-folio fields plus
                            ' Observaciones6 to 10 and ExtraNumerico6 to 10.
                            If ProductInfo.EstuderVersion <= "3.6.0.7" AndAlso m_EncabezadoSchema IsNot Nothing Then
                                If Not m_EncabezadoSchema.Columns.Contains("NumCtaPago") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "NumCtaPago")
                                If Not m_EncabezadoSchema.Columns.Contains("SerieFolioFiscalOriginal") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "SerieFolioFiscalOriginal")
                                If Not m_EncabezadoSchema.Columns.Contains("FolioFiscalOriginal") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FolioFiscalOriginal")
                                If Not m_EncabezadoSchema.Columns.Contains("MontoFolioFiscalOriginal") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "MontoFolioFiscalOriginal")
                                If Not m_EncabezadoSchema.Columns.Contains("FechaFolioFiscalOriginal") Then Consulta &= String.Format("{0}{1} datetime null", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FechaFolioFiscalOriginal")
                                If Not m_EncabezadoSchema.Columns.Contains("Observaciones6") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones6")
                                If Not m_EncabezadoSchema.Columns.Contains("Observaciones7") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones7")
                                If Not m_EncabezadoSchema.Columns.Contains("Observaciones8") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones8")
                                If Not m_EncabezadoSchema.Columns.Contains("Observaciones9") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones9")
                                If Not m_EncabezadoSchema.Columns.Contains("Observaciones10") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones10")
                                If Not m_EncabezadoSchema.Columns.Contains("ExtraNumerico6") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico6")
                                If Not m_EncabezadoSchema.Columns.Contains("ExtraNumerico7") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico7")
                                If Not m_EncabezadoSchema.Columns.Contains("ExtraNumerico8") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico8")
                                If Not m_EncabezadoSchema.Columns.Contains("ExtraNumerico9") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico9")
                                If Not m_EncabezadoSchema.Columns.Contains("ExtraNumerico10") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico10")
                            End If
                            ' Nothing is sent when every column already exists. Otherwise the
                            ' statement reads, for example, "alter table FacturaEncabezado add
                            ' IepsPorcentaje float,esEditable bit default(0)". If it fails, the
                            ' exception skips the detail ALTER and the log table, and the method
                            ' returns False.
                            If Not String.IsNullOrEmpty(Consulta) Then SqlHelper.ExecuteNonQuery(String.Format("alter table FacturaEncabezado add {0}", Consulta), ConnStr)


                            ' The reset keeps header columns out of the detail statement.
                            Consulta = ""
                            ' The detail tiers check their own schema and add a different set.
                            ' This first tier adds the IEPS fields, Aduana, FhaPedimento,
                            ' Pedimento, ExtraNumerico1 to 5 and Observaciones2 to 5.
                            If ProductInfo.EstuderVersion <= "2.3.6.0" AndAlso m_DetalleSchema IsNot Nothing Then
                                If Not m_DetalleSchema.Columns.Contains("IepsImporte") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "IepsImporte")
                                If Not m_DetalleSchema.Columns.Contains("IepsPorcentaje") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "IepsPorcentaje")
                                If Not m_DetalleSchema.Columns.Contains("Aduana") Then Consulta &= String.Format("{0}{1} nvarchar(max)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Aduana")
                                If Not m_DetalleSchema.Columns.Contains("FhaPedimento") Then Consulta &= String.Format("{0}{1} nvarchar(max)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "FhaPedimento")
                                If Not m_DetalleSchema.Columns.Contains("Pedimento") Then Consulta &= String.Format("{0}{1} nvarchar(max)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Pedimento")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico1") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico1")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico2") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico2")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico3") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico3")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico4") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico4")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico5") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico5")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones2") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones2")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones3") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones3")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones4") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones4")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones5") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones5")
                            End If

                            ' Second detail tier. It repeats the header's Observaciones6 to 10 and
                            ' ExtraNumerico6 to 10, but only for FacturaDetalle.
                            If ProductInfo.EstuderVersion <= "3.6.0.7" AndAlso m_DetalleSchema IsNot Nothing Then
                                If Not m_DetalleSchema.Columns.Contains("Observaciones6") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones6")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones7") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones7")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones8") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones8")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones9") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones9")
                                If Not m_DetalleSchema.Columns.Contains("Observaciones10") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "Observaciones10")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico6") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico6")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico7") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico7")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico8") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico8")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico9") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico9")
                                If Not m_DetalleSchema.Columns.Contains("ExtraNumerico10") Then Consulta &= String.Format("{0}{1} float", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "ExtraNumerico10")
                            End If
                            If ProductInfo.EstuderVersion <= "3.6.3.6" AndAlso m_DetalleSchema IsNot Nothing Then
                                If Not m_DetalleSchema.Columns.Contains("CuentaPredial") Then Consulta &= String.Format("{0}{1} nvarchar(500)", IIf(Not String.IsNullOrEmpty(Consulta), ",", ""), "CuentaPredial")
                            End If
                            ' Detail columns from all tiers go in a single ALTER, built the same
                            ' way as the header one.
                            If Not String.IsNullOrEmpty(Consulta) Then SqlHelper.ExecuteNonQuery(String.Format("alter table FacturaDetalle add {0}", Consulta), ConnStr)

                            Dim ConsultaNew = New StringBuilder
                            ' The "if not exists" guard on sysobjects lets this run again
                            ' harmlessly. The log table is created only when absent, and this runs
                            ' on every call that gets this far, whether or not any column was
                            ' added.
                            ConsultaNew.AppendLine("if not exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[dbInterfaseBitacora]') and OBJECTPROPERTY(id, N'IsUserTable') = 1)") : ConsultaNew.AppendLine("create table dbInterfaseBitacora (Fecha datetime, Hora datetime, Origen nvarchar(100), Mensaje nvarchar(4000));")
                            SqlHelper.ExecuteNonQuery(ConsultaNew.ToString(), ConnStr)
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception
                ' After logging, control falls past End Try, and the function returns False.
                Console.WriteLine(String.Format("CLS_GenericSQLInterfaseDAO.VerifyInterfaseFields: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The parameters are untyped, so any value is accepted. Appending "" turns Nothing into an
        ''' empty string before CStr, and single quotes are doubled so the value stays inside its
        ''' SQL literal. Only rows where FacturakProcesado and esEditable are both 1 change, and
        ''' both are set to 0. A second call for the same invoice therefore affects 0 rows. The
        ''' return value is the count from ExecuteNonQuery.
        ''' </summary>
        Public Function UpdateEdiciones(ByVal NoDeControl, ByVal Serie) As Integer
            Try
                Return SqlHelper.ExecuteNonQuery(("UPDATE FacturaEncabezado SET FacturakProcesado = 0, esEditable = 0 WHERE NoDeControl ='" & Replace(CStr(NoDeControl & ""), "'", "''") & "' AND Serie='" & Replace(CStr(Serie & ""), "'", "''") & "' AND FacturakProcesado = 1 AND esEditable = 1").ToString, ConnectionString)
            Catch ex As Exception
                ' Failures are logged with the method name as a prefix and rethrown as a new
                ' exception with that message, so callers get an exception, not a count.
                Dim Mensaje = String.Format("UpdateEdiciones: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function


        ''' <summary>
        ''' Selects ten header columns for invoices that are editable, processed and not in error.
        ''' isnull maps NULL flags to 0, so rows with a NULL EsEditable are excluded, while rows
        ''' with a NULL FacturakError count as error-free.
        ''' </summary>
        Public Function GetEditableInvoicesToProcess() As DataTable
            Try
                Dim Consulta = New StringBuilder
                ' The column list is built one line per column, with a leading comma on every
                ' column after Id.
                Consulta.AppendLine(String.Format("select {0}", "Id"))
                Consulta.AppendLine(String.Format(",{0}", "ReceptorRFC"))
                Consulta.AppendLine(String.Format(",{0}", "ReceptorRazonSocial"))
                Consulta.AppendLine(String.Format(",{0}", "NoDeControl"))
                Consulta.AppendLine(String.Format(",{0}", "NoDeOrden"))
                Consulta.AppendLine(String.Format(",{0}", "NoDeRemision"))
                Consulta.AppendLine(String.Format(",{0}", "Serie"))
                Consulta.AppendLine(String.Format(",{0}", "Fecha"))
                Consulta.AppendLine(String.Format(",{0}", "Observaciones1"))
                Consulta.AppendLine(String.Format(",{0}", "Observaciones4"))
                Consulta.AppendLine("from FacturaEncabezado where isnull(EsEditable,0)=1 and isnull(FacturakProcesado,0)=1 and isnull(FacturakError,0)=0;")
                Return SqlHelper.ExecuteDatatable(Consulta.ToString, ConnectionString, 350)
            Catch ex As Exception
                Dim Mensaje = String.Format("CLS_GenericSQLInterfaseDAO.GetEditableInvoicesToProcess: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Finds a header by NoDeControl, by Serie and by the calendar day of Fecha. On a match,
        ''' the object returned is the new one built by GetSQLOperationHeader from the first
        ''' matching row, not the instance passed in. With no match, the passed instance comes back
        ''' unchanged. A Nothing argument raises an exception that the Catch rewraps.
        ''' </summary>
        Public Function GetEditableGenericSQLOperation(ByVal SQLOperation As CLS_InterfaseGenericOperationInfo) As CLS_InterfaseGenericOperationInfo
            Try
                If SQLOperation IsNot Nothing Then
                    With SQLOperation
                        Dim Consulta = New StringBuilder
                        ' Every string value has its single quotes doubled before it is placed in
                        ' a quoted literal.
                        Consulta.AppendLine(String.Format("select * from FacturaEncabezado where {0} = '{1}' ", "NoDeControl", Replace(.NumeroControl, "'", "''")))
                        Consulta.AppendLine(String.Format("and {0} = '{1}' ", "Serie", Replace(CStr(.Serie.Serie), "'", "''")))
                        ' The dateadd/datediff pair cuts Fecha back to midnight. Any time of day
                        ' on the same day as FechaFactura then equals the yyyyMMdd literal built
                        ' from it.
                        Consulta.AppendLine(String.Format("and dateadd(dd, datediff(dd, 0, {0}), 0) = '{1}' ", "Fecha", Format(.FechaFactura, "yyyyMMdd")))
                        Dim dtfacturaEncabezado As DataTable = SqlHelper.ExecuteDatatable(Consulta.ToString, ConnectionString)
                        If dtfacturaEncabezado IsNot Nothing AndAlso dtfacturaEncabezado.Rows.Count > 0 Then
                            ' If several headers match, only the first row is used.
                            SQLOperation = GetSQLOperationHeader(dtfacturaEncabezado.Rows(0))
                            ' The header table is copied onto the operation, and later the detail
                            ' table is too, so the stored tables are separate from the query
                            ' results.
                            SQLOperation.dtFacturaEncabezado = dtfacturaEncabezado.Copy
                            Dim ConsultaDtl = New StringBuilder
                            ' Detail rows are filtered by the header's Id. The variable
                            ' dtfacturaEncabezado is reused to hold the detail rows from here on.
                            ConsultaDtl.AppendLine(String.Format("select * from FacturaDetalle where IdEncabezado = {0}", dtfacturaEncabezado.Rows(0)("Id")))
                            dtfacturaEncabezado = SqlHelper.ExecuteDatatable(ConsultaDtl.ToString, ConnectionString)
                            If dtfacturaEncabezado IsNot Nothing AndAlso dtfacturaEncabezado.Rows.Count > 0 Then
                                SQLOperation.dtFacturaDetalle = dtfacturaEncabezado.Copy
                                ' Each detail row is converted using the header's Moneda and
                                ' Paridad. This is why the header object is built first. The rows
                                ' are appended to the Detail collection in query order.
                                For Each dr As DataRow In dtfacturaEncabezado.Rows
                                    SQLOperation.Detalle.Add(GetSQLOperationDetail(dr, SQLOperation.Moneda, SQLOperation.Paridad))
                                Next
                            End If
                        End If
                        Return SQLOperation
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Any failure, including the missing-argument case, is logged with a prefix and
                ' rethrown as a new exception carrying that message.
                Dim Mensaje = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function
        ''' <summary>
        ''' Reads from a table named dbENC plus BookId; BookId 12 queries dbENC12. Rows must match
        ''' the UUID and have Num_Doc &gt; 0. A blank or whitespace ConnString falls back to the
        ''' class ConnectionString. The first matching row is returned. When nothing matches, the
        ''' method throws instead of returning Nothing, and the Catch rewraps that exception with a
        ''' prefix.
        ''' </summary>
        Public Function getFacturaRel(ByVal UUID As String, ByVal BookId As Integer, Optional ConnString As String = "") As DataRow
            Try
                Dim Consulta = String.Format("select * from dbENC{0} where UUID = '{1}' And Num_Doc > 0", BookId, Replace(UUID, "'", "''"))
                Dim dtENC As DataTable = SqlHelper.ExecuteDatatable(Consulta, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
                If dtENC IsNot Nothing AndAlso dtENC.Rows.Count > 0 Then Return dtENC.Rows(0)
                ' Reached only when the query returned no rows. The Catch below converts this into
                ' the prefixed exception the caller receives.
                Throw New Exception("No se encontró Ningúna factura.")
            Catch ex As Exception
                Dim Mensaje = String.Format("CLS_GenericSQLInterfaseDAO.GetGenericSQLOperation: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function
        ''' <summary>
        ''' Works like getFacturaRel but matches the NoControl column. It uses the same per-book
        ''' table naming, the same num_doc &gt; 0 filter and the same fallback connection.
        ''' </summary>
        Public Function getFacturaRelByNoControl(ByVal NoControl As String, ByVal BookId As Integer, Optional ConnString As String = "") As DataRow
            Try
                Dim Consulta = String.Format("select * from dbENC{0} where NoControl = '{1}' and num_doc > 0", BookId, Replace(NoControl, "'", "''"))
                Dim dtENC As DataTable = SqlHelper.ExecuteDatatable(Consulta, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
                If dtENC IsNot Nothing AndAlso dtENC.Rows.Count > 0 Then Return dtENC.Rows(0)
                ' When no document matches, the method throws instead of returning Nothing. The
                ' exception passes through the Catch, which logs it and rethrows it with this
                ' method's name as a prefix.
                Throw New Exception("No se encontró Ningúna factura.")
            Catch ex As Exception
                Dim Mensaje = String.Format("CLS_GenericSQLInterfaseDAO.getFacturaRelByNoControl: {0}", ex.Message)
                Console.WriteLine(Mensaje)
                Throw New Exception(Mensaje)
            End Try
        End Function
    End Class
End Namespace
