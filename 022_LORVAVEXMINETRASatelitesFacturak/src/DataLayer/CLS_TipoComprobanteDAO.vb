' Reads, writes and seeds the rows of an eBook book that catalogs voucher types: description, CFD
' type, emission or reception direction, retention flag, operation type and report layout. Each
' method resolves the physical header table from the fixed prefix through
' CLS_MAESTRA.GetHeaderTableName, and every read keeps only rows with num_doc greater than zero.
' All reads turn rows into CLS_TipoComprobanteInfo through GetTipoComprobante(DataRow).
' CheckFields adds any missing columns and template entries, then calls VerifyDefaultCFDTypes,
' which inserts the default types that are not already present and attaches the payments report
' file.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer

    Public Class CLS_TipoComprobanteDAO : Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Book name prefix. GetHeaderTableName turns it into the real header table name, and
        ''' CheckFields matches it against des_bloq in dbCONF_BLOQ to get the book id.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "eFact_OperType"
        ''' <summary>
        ''' Shared accessor that returns the same prefix. FindBy resolves the table through it,
        ''' while the other methods use the constant directly, so both reach the same table.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property

        ''' <summary>Ids (num_doc) of the default rows CheckFields creates, numbered as TipoOperacion.</summary>
        Public Enum eTipoComprobante
            Factura = TipoOperacion.Factura
            NotaCredito = TipoOperacion.NotaCredito
            NotaCargo = TipoOperacion.NotaCargo
            ''' <summary>
            ''' The member is called NotaPago, but its value comes from TipoOperacion.Pago.
            ''' </summary>
            NotaPago = TipoOperacion.Pago
        End Enum

        ''' <summary>CFDDirection of the book: 0 emission, 1 reception.</summary>
        Public Enum eDirectionType
            Emision = 0
            Recepcion = 1
        End Enum

#Region " Methods "

        ''' <summary>
        ''' Builds a list of column, value and FieldType entries and passes it to the eBook
        ''' InsertinBook function. VerifyDefaultCFDTypes keeps the returned integer as the new row's
        ''' id. The report columns are not set here; InsertReportLayout fills them afterwards.
        ''' </summary>
        Public Function Insert(TipoInfo As CLS_TipoComprobanteInfo) As Integer
            Try
                Dim fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TypeDescription", TipoInfo.Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CfdType", CInt(TipoInfo.TipoCfd), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CFDDirection", CInt(TipoInfo.CFDDirection), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                ' IIf returns an Object, so ToString turns the flag into the text "1" or "0" for
                ' the SiNo field type.
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EsRetencion", IIf(TipoInfo.IsRetencion, 1, 0).ToString, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.SiNo))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOperacion", CInt(TipoInfo.TipoOperacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, fields, Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Writes the same five columns as Insert to the row whose num_doc equals TipoInfo.Id, so
        ''' Id must already hold an existing row's number. The report columns are left unchanged.
        ''' </summary>
        Public Function Update(TipoInfo As CLS_TipoComprobanteInfo) As Integer
            Try
                Dim fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TypeDescription", TipoInfo.Descripcion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CfdType", CInt(TipoInfo.TipoCfd), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CFDDirection", CInt(TipoInfo.CFDDirection), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EsRetencion", IIf(TipoInfo.IsRetencion, 1, 0).ToString, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.SiNo))
                fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOperacion", CInt(TipoInfo.TipoOperacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero))
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, fields, Nothing, TipoInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Despite its name, this updates an existing row chosen by TipoInfo.Id and inserts
        ''' nothing. It sets ReportName, Report and ReportType through bound parameters, so quotes
        ''' in the values need no escaping. VerifyDefaultCFDTypes passes an empty StreamReport,
        ''' because it keeps the layout bytes in dbFilesAttach instead.
        ''' </summary>
        Public Function InsertReportLayout(TipoInfo As CLS_TipoComprobanteInfo, StreamReport As String) As Integer
            Try
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim SQL As String = String.Format("update {0} set ReportName=@ReportName,Report=@Report,ReportType=@ReportType where(num_doc=@num_doc)", tableName)
                ' The names here and the values on the next line are matched by position, so both
                ' arrays must keep the same order.
                Dim params() As String = New String() {"@ReportName", "@Report", "@ReportType", "@num_doc"}
                Dim values() As Object = New Object() {TipoInfo.ReportName, StreamReport, TipoInfo.ReportType, TipoInfo.Id}
                Return ExecuteNonQuery(SQL, params, values)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Compares the argument with num_doc, not with the TipoOperacion column. The table name
        ''' and the query both use the system connection string from PROCNASA.GLOBAL.CONFIG rather
        ''' than this instance's ConnectionString. It returns Nothing when no row matches. For
        ''' example, an argument of 0 gives "num_doc&gt;0 and num_doc=0", which matches no row.
        ''' </summary>
        Public Function GetTipoComprobante(TipoOperacion As Integer) As CLS_TipoComprobanteInfo
            Dim Result As CLS_TipoComprobanteInfo = Nothing
            Try
                Dim tipoId As Integer = TipoOperacion
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString.ToString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String
                ' The id is an Integer, so it is formatted straight into the SQL text.
                sql = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", tableName, tipoId)
                Dim tbl As DataTable
                tbl = SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString.ToString)
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    Dim row As DataRow
                    row = tbl.Rows(0)
                    Result = GetTipoComprobante(row)
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same lookup by num_doc as the overload above, but the select runs through the caller's
        ''' transaction object. The table name is still resolved with the system connection string.
        ''' </summary>
        Public Function GetTipoComprobante(TipoOperacion As Integer, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo
            Dim Result As CLS_TipoComprobanteInfo = Nothing
            Try
                Dim tipoId As Integer = TipoOperacion
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString.ToString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String
                sql = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", tableName, tipoId)
                Dim tbl As DataTable
                tbl = Transaction.ExecuteDatable(sql)
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    Dim row As DataRow
                    row = tbl.Rows(0)
                    Result = GetTipoComprobante(row)
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the first row whose TypeDescription equals the given text, or Nothing if none
        ''' does. With "top 1" and no ORDER BY, which of several equal descriptions comes back is up
        ''' to the server.
        ''' </summary>
        Public Function GetTipoComprobanteByDescription(Description As String) As CLS_TipoComprobanteInfo
            Try
                Dim Result As CLS_TipoComprobanteInfo = Nothing
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String
                ' Single quotes are doubled before the text goes into the literal, so NOTA'S
                ' becomes NOTA''S in the WHERE clause.
                sql = String.Format("select top 1 * from {0} where (num_doc>0)and({1}='{2}')", tableName, "TypeDescription", Replace(Description, "'", "''"))
                Dim tbl As DataTable
                tbl = SqlHelper.ExecuteDatatable(sql, ConnectionString)
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    Dim row As DataRow
                    row = tbl.Rows(0)
                    Result = GetTipoComprobante(row)
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads all valid rows, then filters them in memory with DataTable.Select for the
        ''' description that VerifyReciboNEtCFDTypes creates. Returns Nothing if the table is empty
        ''' or no row carries that description.
        ''' </summary>
        Public Function GetReciboNetTipoComprobante() As CLS_TipoComprobanteInfo
            Dim Result As CLS_TipoComprobanteInfo = Nothing
            Try
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String
                sql = String.Format("select * from {0} where (num_doc>0)", tableName)
                Dim tbl As DataTable
                tbl = SqlHelper.ExecuteDatatable(sql, ConnectionString)
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    Dim row As DataRow()
                    row = tbl.Select("TypeDescription = 'RECIBOS DE NOMINA'")
                    If row.Length > 0 Then
                        Result = GetTipoComprobante(row(0))
                    End If
                End If
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Copies one row into a new info object, so the row must contain every column read here.
        ''' Null numeric and boolean columns leave the object's default values in place. ToString
        ''' turns a null text column into an empty string before Trim. Any failure is written to the
        ''' console and thrown again as a plain Exception whose message starts with this method's
        ''' name.
        ''' </summary>
        Public Function GetTipoComprobante(Row As DataRow) As CLS_TipoComprobanteInfo
            Dim Result As CLS_TipoComprobanteInfo = Nothing
            Try
                Dim Tipo As New CLS_TipoComprobanteInfo
                With Tipo
                    ' NUM_DOC and CFDType differ in case from the num_doc and CfdType used
                    ' elsewhere. DataRow lookup by name falls back to a case-insensitive match, so
                    ' they still resolve.
                    If Not IsDBNull(Row("NUM_DOC")) Then
                        .Id = CInt((Row("NUM_DOC")))
                    End If
                    If Not IsDBNull(Row("TipoOperacion")) Then
                        .TipoOperacion = CInt(Row("TipoOperacion"))
                    End If
                    .Descripcion = Row("TypeDescription").ToString.Trim
                    If Not IsDBNull(Row("CFDType")) Then
                        .TipoCfd = CInt(Row("CFDType"))
                    End If
                    If Not IsDBNull(Row("CFDDirection")) Then
                        .CFDDirection = CInt(Row("CFDDirection"))
                    End If
                    .ReportName = Row("ReportName").ToString.Trim
                    .Report = Row("Report").ToString.Trim
                    .ReportType = Row("ReportType").ToString.Trim
                    If Not IsDBNull(Row("EsRetencion")) Then
                        ' Convert.ToBoolean reads a numeric or bit value as True when it is not
                        ' zero.
                        .IsRetencion = Convert.ToBoolean(Row("EsRetencion"))
                    End If
                End With
                Result = Tipo
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoComprobanteDAO.GetTipoComprobante: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Maps every row with num_doc greater than zero. Returns an empty list, not Nothing, when
        ''' there are none.
        ''' </summary>
        Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)
            Try
                Dim Resultlist As New List(Of CLS_TipoComprobanteInfo)
                Dim tbl As DataTable = GetTiposComprobanteTable()
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    For Each Row As DataRow In tbl.Rows
                        Dim Tipo As CLS_TipoComprobanteInfo = GetTipoComprobante(Row)
                        Resultlist.Add(Tipo)
                    Next
                End If
                Return Resultlist
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Keeps only rows with CFDDirection = 0, the emission direction, by filtering in memory.
        ''' Rows whose CFDDirection is null do not match and are left out.
        ''' </summary>
        Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)
            Try
                Dim ResultList As New List(Of CLS_TipoComprobanteInfo)
                Dim tbl As DataTable = GetTiposComprobanteTable()
                If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                    Dim QueryRows() As DataRow = tbl.Select(String.Format("{0} = {1}", "CFDDirection", 0), "", DataViewRowState.CurrentRows)
                    For Each Row As DataRow In QueryRows
                        ResultList.Add(GetTipoComprobante(Row))
                    Next
                End If
                Return ResultList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Raw table of all rows with num_doc greater than zero. GetTiposComprobante and
        ''' GetTiposComprobanteParaEmision both build on it.
        ''' </summary>
        Public Function GetTiposComprobanteTable() As DataTable
            Try
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String
                sql = String.Format("select * from {0} where (num_doc>0)", tableName)
                Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Left-joins each type to dbFilesAttach on IdSec = num_doc and ProgramSec 'eFact', the
        ''' same keys VerifyDefaultCFDTypes uses when it saves the payments report. A type with no
        ''' attachment still appears, with null attachment columns. A type with several attachments
        ''' appears once per attachment.
        ''' </summary>
        Public Function GetTiposComprobanteTableWhitReport() As DataTable
            Try
                Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String
                sql = "select e.*, fa.* from " & tableName & " e left join dbFilesAttach fa on (e.num_doc=fa.IdSec)and(fa.ProgramSec='eFact') where (num_doc>0)"
                Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Migrates the schema, then seeds data. It reads the header table schema and the active
        ''' book id from dbCONF_BLOQ. If both exist, it checks seven columns, collects the missing
        ''' ones into a single comma-separated definition list, and registers each column in the
        ''' book template with an index that runs from 0 to 6. One ALTER TABLE then adds all missing
        ''' columns. VerifyDefaultCFDTypes runs afterwards whether or not that block ran.
        ''' </summary>
        Public Function CheckFields() As Integer
            Try
                Dim baseData As New CLS_BaseDataObject
                Dim tbl As DataTable = GetHeaderTableSchema(m_BookNamePrefix)
                Dim book_id As Integer
                Dim query1 As String = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", m_BookNamePrefix)
                ' Only active books (estatus 'A') count. If none is found the scalar is not
                ' positive, and the column work is skipped.
                book_id = baseData.ExecuteScalar(query1, Nothing, Nothing)
                Dim sqlQuery As String = ""
                If Not tbl Is Nothing AndAlso tbl.Columns.Count > 0 AndAlso book_id > 0 Then
                    Dim index As Integer = 0
                    Dim fieldName As String
                    Dim fieldText As String
                    Dim queryText As String
                    fieldName = "TypeDescription"
                    fieldText = "[" & fieldName & "] varchar (50)"
                    queryText = "Nombre del tipo de operación."
                    If Not tbl.Columns.Contains(fieldName) Then
                        ' IIf leaves the comma off the first missing column. If only CFDType and
                        ' TipoOperacion are missing, the list becomes "[CFDType] int,
                        ' [TipoOperacion] int".
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    ' The template entry is checked whether or not the column already existed. The
                    ' running index keeps the template's field order fixed.
                    CheckFieldinTemplate(index, FieldType.Texto, fieldName, book_id, queryText, 50)
                    index += 1
                    fieldName = "CFDType"
                    fieldText = "[" & fieldName & "] int"
                    queryText = "Tipo de CFD que debe generar la operación. 1 para ingreso, 2 para egreso."
                    If Not tbl.Columns.Contains(fieldName) Then
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    CheckFieldinTemplate(index, FieldType.Numero, fieldName, book_id, queryText, 0)
                    index += 1
                    fieldName = "ReportName"
                    fieldText = "[" & fieldName & "] nvarchar(100)"
                    queryText = "Campo para almacenar el nombre del REPORTE."
                    If Not tbl.Columns.Contains(fieldName) Then
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    CheckFieldinTemplate(index, FieldType.Texto, fieldName, book_id, queryText, 50)
                    index += 1
                    fieldName = "Report"
                    fieldText = "[" & fieldName & "] text"
                    queryText = "Campo para almacenar el objeto REPORTE."
                    If Not tbl.Columns.Contains(fieldName) Then
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    CheckFieldinTemplate(index, FieldType.Texto, fieldName, book_id, queryText, 50)
                    index += 1
                    fieldName = "ReportType"
                    fieldText = String.Format("[{0}] varchar(50)", fieldName)
                    queryText = "Campo para almacenar el tipo de reporte Rpt|Rptx"
                    If Not tbl.Columns.Contains(fieldName) Then
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    CheckFieldinTemplate(index, FieldType.Clave, fieldName, book_id, queryText, 50)
                    index += 1
                    fieldName = "CFDDirection"
                    ' CFDDirection is created as float. GetTipoComprobante reads it back with
                    ' CInt.
                    fieldText = String.Format("[{0}] float", fieldName)
                    queryText = "Campo para identificar si este tipo de comprobante pertenece a documentos emitidos o documentos recibidos. 0 emitidos, 1 recibidos"
                    If Not tbl.Columns.Contains(fieldName) Then
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    CheckFieldinTemplate(index, FieldType.Numero, fieldName, book_id, queryText, 50)
                    index += 1
                    fieldName = "TipoOperacion"
                    fieldText = "[" & fieldName & "] int"
                    queryText = "Tipo de Operacion definido en efact_TipoOperacion."
                    If Not tbl.Columns.Contains(fieldName) Then
                        sqlQuery &= IIf(sqlQuery.Trim = "", fieldText, ", " & fieldText)
                    End If
                    CheckFieldinTemplate(index, FieldType.Numero, fieldName, book_id, queryText, 0)
                    ' Only runs when something was missing. It produces, for example, "alter table
                    ' <header table> add [CFDType] int, [TipoOperacion] int".
                    If sqlQuery.Trim <> "" Then
                        Dim book As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        Dim tableName As String = book.GetHeaderTableName(m_BookNamePrefix)
                        sqlQuery = String.Format("alter table {0} add {1}", tableName, sqlQuery)
                        baseData.ExecuteNonQuery(sqlQuery, Nothing, Nothing)
                    End If
                End If
                ' Seeding runs even when the book id or schema was not found.
                VerifyDefaultCFDTypes()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads the existing types once. For each default, it builds a probe object and passes the
        ''' probe's FindBy method as the predicate for List.Find over that preloaded list, so what
        ''' counts as a match is defined by CLS_TipoComprobanteInfo.FindBy. A default is inserted
        ''' only when nothing matches. The list is not reloaded after inserts, so every check
        ''' compares against the rows as they were at the start. Any error is written to the console
        ''' and thrown again with this method's name.
        ''' </summary>
        Public Sub VerifyDefaultCFDTypes()
            Try
                '---------- crea el tipo de operación de facturas si no existe ----------'
                Dim dao As New CLS_TipoComprobanteDAO
                Dim list As List(Of CLS_TipoComprobanteInfo) = dao.GetTiposComprobante()
                Dim cfdtype As New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Ingreso
                cfdtype.TipoOperacion = TipoOperacion.Factura
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                cfdtype.Descripcion = "FACTURAS"
                cfdtype.IsRetencion = False
                Dim item As CLS_TipoComprobanteInfo = list.Find(AddressOf cfdtype.FindBy)
                Dim cfdTypeId As Integer = 0
                If item Is Nothing Then
                    cfdTypeId = dao.Insert(cfdtype)
                End If
                '---------- crea el tipo de operación de notas de crédito si no existe ----------'
                cfdtype = New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Egreso
                cfdtype.TipoOperacion = TipoOperacion.NotaCredito
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                cfdtype.Descripcion = "NOTAS DE CRÉDITO"
                cfdtype.IsRetencion = False
                Dim item2 As CLS_TipoComprobanteInfo = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    dao.Insert(cfdtype)
                End If
                '----------- FACTURAS RECIBIDAS ----------------'
                cfdtype = New CLS_TipoComprobanteInfo
                ' FACTURAS RECIBIDAS does not set TipoOperacion, so the probe and the inserted row
                ' keep the default value.
                cfdtype.TipoCfd = TypeCFD.Ingreso
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                cfdtype.Descripcion = "FACTURAS RECIBIDAS"
                cfdtype.IsRetencion = False
                item2 = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    cfdTypeId = dao.Insert(cfdtype)
                End If
                '----------- RETENCIONES ----------------'
                cfdtype = New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Ingreso
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                cfdtype.Descripcion = "RETENCIONES"
                ' RETENCIONES is the only default marked as a retention.
                cfdtype.IsRetencion = True
                item2 = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    dao.Insert(cfdtype)
                Else
                    ' When RETENCIONES already exists, its id is copied into the probe so Update
                    ' rewrites that row with these values on every run.
                    cfdtype.Id = item2.Id
                    dao.Update(cfdtype)
                End If
                '----------- TRASLADOS ----------------'
                cfdtype = New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Traslado
                cfdtype.TipoOperacion = TipoOperacion.Traslado
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                cfdtype.Descripcion = "TRASLADOS"
                cfdtype.IsRetencion = False
                item2 = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    dao.Insert(cfdtype)
                End If
                '----------- PAGOS ----------------'
                cfdtype = New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Pago
                cfdtype.TipoOperacion = TipoOperacion.Pago
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                cfdtype.Descripcion = "PAGOS"
                cfdtype.IsRetencion = False
                ' Reset so an id returned by an earlier insert is not taken as the PAGOS id.
                cfdTypeId = 0
                item2 = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    cfdTypeId = dao.Insert(cfdtype)
                End If
                ' The payments report bytes come from an embedded project resource.
                Dim ReportImage As Byte() = My.Resources.RPT_FacturakPagos_11
                Dim fileatachBC As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                Dim fileinfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                ' When PAGOS already existed, no insert returned an id, so the id comes from the
                ' row found in the list.
                If cfdTypeId = 0 Then
                    cfdTypeId = item2.Id
                End If
                With fileinfo
                    .ProgramSec = "eFact"
                    .IdSec = cfdTypeId
                    .AttachDate = Now
                    .FileName = "RPT_FacturakPagos_11.rpt"
                    .FileData = ReportImage
                End With
                ' Looks up an attachment by ProgramSec and IdSec. The report file is saved only
                ' when the returned attachment has no data, so repeated runs do not store it
                ' again.
                Dim uploder As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = fileatachBC.GetFileAttach(fileinfo.ProgramSec, fileinfo.IdSec, True)
                If uploder.FileData Is Nothing Then
                    fileatachBC.Save(fileinfo)
                End If
                If cfdTypeId = 0 Then
                    cfdTypeId = item2.Id
                End If
                cfdtype.ReportName = fileinfo.FileName
                cfdtype.ReportType = "Rpt"
                cfdtype.Id = cfdTypeId
                ' On every run this writes ReportName "RPT_FacturakPagos_11.rpt" and ReportType
                ' "Rpt" to the PAGOS row, with an empty Report column, since the layout bytes live
                ' in the attachment.
                InsertReportLayout(cfdtype, "")
                '----------- PAGOS RECIBIDOS ----------------'
                cfdtype = New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Pago
                ' PAGOS RECIBIDOS shares TipoOperacion Pago and CFD type Pago with PAGOS and
                ' differs only in direction and description.
                cfdtype.TipoOperacion = TipoOperacion.Pago
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas
                cfdtype.Descripcion = "PAGOS RECIBIDOS"
                cfdtype.IsRetencion = False
                item2 = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    cfdTypeId = dao.Insert(cfdtype)
                End If
                '----------- ANTICIPOS ----------------'
                cfdtype = New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Ingreso
                ' ANTICIPOS is an Ingreso CFD with its own operation type, issued in the emission
                ' direction.
                cfdtype.TipoOperacion = TipoOperacion.Anticipos
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                cfdtype.Descripcion = "ANTICIPOS"
                cfdtype.IsRetencion = False
                item2 = list.Find(AddressOf cfdtype.FindBy)
                If item2 Is Nothing Then
                    cfdTypeId = dao.Insert(cfdtype)
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoComprobanteDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Sub

        ''' <summary>
        ''' Seeds the payroll receipt type, Egreso with direction RecibosEmitidos, if the preloaded
        ''' list has no match. CheckFields does not call this, so the row exists only after this
        ''' method has been called. GetReciboNetTipoComprobante later finds the row by this exact
        ''' description.
        ''' </summary>
        Public Sub VerifyReciboNEtCFDTypes()
            Try
                '---------- crea el tipo de operación de recibos de nómina si no existe ----------'
                Dim dao As New CLS_TipoComprobanteDAO
                Dim list As List(Of CLS_TipoComprobanteInfo) = dao.GetTiposComprobante()
                Dim cfdtype As New CLS_TipoComprobanteInfo
                cfdtype.TipoCfd = TypeCFD.Egreso
                cfdtype.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos
                cfdtype.Descripcion = "RECIBOS DE NOMINA"
                Dim item As CLS_TipoComprobanteInfo = list.Find(AddressOf cfdtype.FindBy)
                If item Is Nothing Then
                    dao.Insert(cfdtype)
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoComprobanteDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Sub

        ''' <summary>
        ''' Query by example. Each property of the argument is compared with a freshly constructed
        ''' default info object, and only properties that differ from the default become AND
        ''' filters. A probe with only Descripcion "PAGOS" set yields "num_doc &gt; 0  and
        ''' TypeDescription = 'PAGOS'". Matches are returned in num_doc order. It returns Nothing,
        ''' not an empty list, when nothing matches or the table name is empty, and it throws when
        ''' the argument is Nothing.
        ''' </summary>
        Public Function FindBy(TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)
            Dim Result As List(Of CLS_TipoComprobanteInfo) = Nothing
            Try
                If Not TipoComprobante Is Nothing Then
                    Dim comparison = New CLS_TipoComprobanteInfo()
                    Dim _sql As New Text.StringBuilder("num_doc > 0 ")
                    With TipoComprobante
                        If Not .CFDDirection = comparison.CFDDirection Then
                            ' Direction is reduced to two values: FacturasEmitidas becomes 0 and
                            ' any other direction, RecibosEmitidos included, becomes 1.
                            _sql.Append(String.Format(" and {0} = {1}", "CFDDirection", IIf(.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, 0, 1)))
                        End If
                        ' The comparison ignores case and surrounding spaces, so text equal to the
                        ' default adds no filter. Quotes are doubled before the text is placed in
                        ' the literal.
                        If String.Compare(.Descripcion.Trim, comparison.Descripcion.Trim, True) <> 0 Then
                            _sql.Append(String.Format(" and {0} = '{1}'", "TypeDescription", .Descripcion.Replace("'", "''")))
                        End If
                        If Not .Id = comparison.Id Then
                            _sql.Append(String.Format(" and {0} = {1}", "NUM_DOC", .Id))
                        End If
                        If String.Compare(.ReportName.Trim, comparison.ReportName.Trim, True) <> 0 Then
                            _sql.Append(String.Format(" and {0} = '{1}'", "ReportName", .ReportName.Replace("'", "''")))
                        End If
                        If String.Compare(.ReportType.Trim, comparison.ReportType.Trim, True) <> 0 Then
                            _sql.Append(String.Format(" and {0} = '{1}'", "ReportType", .ReportType.Replace("'", "''")))
                        End If
                        If Not .TipoCfd = comparison.TipoCfd Then
                            ' CInt converts the enum to its number, which is then assigned to a
                            ' String for the filter text.
                            Dim _TypeCFD As String = CInt(.TipoCfd)
                            _sql.Append(String.Format(" and {0} = {1}", "CFDType", _TypeCFD))
                        End If
                        If Not .TipoOperacion = comparison.TipoOperacion Then
                            _sql.Append(String.Format(" and {0} = {1}", "TipoOperacion", Convert.ToInt32(.TipoOperacion)))
                        End If
                    End With
                    Dim bmaster As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim tableName As String = bmaster.GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(tableName) Then
                        ' The filter text starts with "num_doc > 0", so the WHERE clause is valid
                        ' even when no property adds a condition. In that case all rows are
                        ' returned.
                        Dim SQL As String = String.Format("select * from {0} where {1} order by num_doc", tableName, _sql.ToString)
                        Dim tbl As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                        If Not tbl Is Nothing AndAlso tbl.Rows.Count > 0 Then
                            Dim list As New List(Of CLS_TipoComprobanteInfo)
                            For Each Row As DataRow In tbl.Rows
                                list.Add(GetTipoComprobante(Row))
                            Next
                            Result = list
                        End If
                    End If
                Else
                    Throw New Exception("No recibí el parámetros necesario para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("CLS_TipoComprobanteDAO.FindBy: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Converts the Report column to text, but only when INFORMATION_SCHEMA reports it as
        ''' nvarchar. Once the column is text, or if it does not exist, the condition is false and
        ''' running this again changes nothing.
        ''' </summary>
        Public Sub AlterTableFieldReport()
            Try
                Dim bmaster As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = bmaster.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin      " &
                                                  "ALTER TABLE {0} ALTER COLUMN {1} text end", tableName, "Report")
                SqlHelper.ExecuteNonQuery(sql, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

#End Region

    End Class


End Namespace
