' Reads and writes the records of the "eFact_OperType" book. Each record is a voucher type:
' description, CFD type, direction, withholding flag, operation type and print layout. Writes go
' through the base class book helpers (InsertinBook, UpdateinBook, ExecuteNonQuery). Reads build
' SQL against the header table that CLS_MAESTRA resolves for the book prefix and turn each row
' into a CLS_TipoComprobanteInfo through the DataRow overload of GetTipoComprobante. Setup is
' layered: CheckFields adds any missing columns, then calls VerifyDefaultCFDTypes, which seeds the
' standard types and attaches the payments layout, reading and writing those columns.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Utils

Namespace DataLayer

Public Class CLS_TipoComprobanteDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Book prefix shared by every query here. CLS_MAESTRA maps it to the header table name, and
    ''' CheckFields matches it against des_bloq to find the book's configuration row.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_OperType"

    ''' <summary>
    ''' Exposes the same prefix as the constant. FindBy resolves its table through this property
    ''' while the other methods use the constant, so both reach the same table.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Inserta el registro en la base de datos.
    ''' </summary>
    Public Function Insert(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Integer
        Try
            ' Only the five descriptive columns are written. ReportName, Report and ReportType are
            ' set separately through InsertReportLayout. The withholding flag is sent as the text
            ' "1" or "0" with the logical field type.
            Dim headerFields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)()
            headerFields.Add(New CLS_FieldValues("TypeDescription", TipoInfo.Descripcion, FieldType.Texto))
            headerFields.Add(New CLS_FieldValues("CfdType", TipoInfo.TipoCfd, FieldType.Clave))
            headerFields.Add(New CLS_FieldValues("CFDDirection", TipoInfo.CFDDirection, FieldType.Clave))
            headerFields.Add(New CLS_FieldValues("EsRetencion", IIf(TipoInfo.IsRetencion(), 1, 0).ToString(), FieldType.Logico))
            headerFields.Add(New CLS_FieldValues("TipoOperacion", TipoInfo.TipoOperacion, FieldType.Clave))
            ' No detail rows are passed (Nothing). VerifyDefaultCFDTypes treats the returned value
            ' as the new record's num_doc when it links the payments layout.
            Insert = InsertinBook(m_BookNamePrefix, headerFields, Nothing, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Actualizar el registro en la base de datos.
    ''' </summary>
    Public Function Update(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Integer
        Try
            Dim headerFields As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)()
            headerFields.Add(New CLS_FieldValues("TypeDescription", TipoInfo.Descripcion, FieldType.Texto))
            headerFields.Add(New CLS_FieldValues("CfdType", TipoInfo.TipoCfd, FieldType.Clave))
            headerFields.Add(New CLS_FieldValues("CFDDirection", TipoInfo.CFDDirection, FieldType.Clave))
            headerFields.Add(New CLS_FieldValues("EsRetencion", IIf(TipoInfo.IsRetencion(), 1, 0).ToString(), FieldType.Logico))
            headerFields.Add(New CLS_FieldValues("TipoOperacion", TipoInfo.TipoOperacion, FieldType.Clave))
            ' Uses the same column mapping as Insert, so a change to one list must be mirrored in
            ' the other. The record is located by TipoInfo.Id, which holds num_doc.
            Update = UpdateinBook(m_BookNamePrefix, headerFields, Nothing, TipoInfo.Id, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserta el nombre del archivo reporte para representar en formato impreso el comprobante.
    ''' </summary>
    Public Function InsertReportLayout(ByVal TipoInfo As CLS_TipoComprobanteInfo, ByVal StreamReport As String) As Integer
        Try
            Dim tableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlstat As String = String.Format("update {0} set ReportName=@ReportName,Report=@Report,ReportType=@ReportType where(num_doc=@num_doc)", tableName)
            ' The statement writes the layout columns with named parameters instead of the book
            ' helpers. The four names here pair by position with the four entries of values, so
            ' both arrays must keep the same order.
            Dim prms() As String = {"@ReportName", "@Report", "@ReportType", "@num_doc"}
            ' StreamReport goes into Report, while the name and type come from TipoInfo.
            ' VerifyDefaultCFDTypes passes an empty string because its layout bytes are kept as a
            ' file attachment.
            Dim values() As Object = {TipoInfo.ReportName, StreamReport, TipoInfo.ReportType, TipoInfo.Id}
            Return ExecuteNonQuery(sqlstat, prms, values)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <param name="TipoOperacion">Tipo de operación, definido en LORVAVEX.MINETRA.Satelites.Facturak.TipoOperacion</param>
    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer) As CLS_TipoComprobanteInfo
        Dim TipoInfo As CLS_TipoComprobanteInfo = Nothing
        Try
            Dim Id As Integer = TipoOperacion
            ' Both the table name lookup and the query use the system connection string instead of
            ' this instance's ConnectionString.
            Dim photoTableName As String = New CLS_MAESTRA With {.ConnectionString = CONFIG.SystemConnectionString.ToString()}.GetHeaderTableName(m_BookNamePrefix)
            ' The argument is compared with num_doc, the record id, not with the TipoOperacion
            ' column. Because num_doc>0 is also required, a value of 0 or less always yields
            ' Nothing.
            Dim sqlstat As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", photoTableName, Id)
            Dim TiposTable As DataTable = SqlHelper.ExecuteDatatable(sqlstat, CONFIG.SystemConnectionString.ToString())
            ' An empty or missing result returns Nothing rather than an empty object, so callers
            ' must check for it.
            If IsNothing(TiposTable) OrElse TiposTable.Rows.Count <= 0 Then Return Nothing
            Return GetTipoComprobante(TiposTable.Rows(0))
        Catch ex As Exception
            Throw ex
        End Try
        Return TipoInfo
    End Function

    ''' <summary>
    ''' Recupera el tipo de comprobante buscándolo en la base de datos a procesar.
    ''' </summary>
    ''' <param name="TipoOperacion">Tipo de operación, definido en LORVAVEX.MINETRA.Satelites.Facturak.TipoOperacion</param>
    ''' <returns>Es información referente al tipo de comprobante, si no se encuentra el registro devuelve valor nulo.</returns>
    ''' <remarks>El objetivo de esta información es tener controlado el diagrama de flujo del comprobante a generar.</remarks>
    Public Function GetTipoComprobante(ByVal TipoOperacion As Integer, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_TipoComprobanteInfo
        Dim TipoInfo As CLS_TipoComprobanteInfo = Nothing
        Try
            Dim Id As Integer = TipoOperacion
            ' Same lookup as the overload above, except that the select runs through the caller's
            ' transaction and so sees rows written earlier in it. Only the table name lookup still
            ' goes through the system connection.
            Dim photoTableName As String = New CLS_MAESTRA With {.ConnectionString = CONFIG.SystemConnectionString.ToString()}.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlstat As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", photoTableName, Id)

            Dim TiposTable = DirectCast(Transaction.ExecuteDatable(sqlstat), DataTable)
            If IsNothing(TiposTable) OrElse TiposTable.Rows.Count <= 0 Then Return Nothing
            Return GetTipoComprobante(TiposTable.Rows(0))
        Catch ex As Exception
            Throw ex
        End Try
        Return TipoInfo
    End Function

    ''' <summary>
    ''' Devuelve tipos de comprobante referentes al resultado de comparar directamente la descripción.
    ''' </summary>
    Public Function GetTipoComprobanteByDescription(ByVal Description As String) As CLS_TipoComprobanteInfo
        Try
            Dim TipoInfo As CLS_TipoComprobanteInfo = Nothing
            Dim tableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' Exact match on TypeDescription, with Nothing treated as an empty string and single
            ' quotes doubled. For example, O'BRIEN becomes 'O''BRIEN' in the filter. There is no
            ' ORDER BY, so when several rows share the description, which one is returned is not
            ' fixed.
            Dim sqlstat As String = String.Format("select top 1 * from {0} where (num_doc>0)and({1}='{2}')", tableName, "TypeDescription", If(Description, "").Replace("'", "''"))
            Dim TiposTable As DataTable = SqlHelper.ExecuteDatatable(sqlstat, ConnectionString)
            If IsNothing(TiposTable) OrElse TiposTable.Rows.Count <= 0 Then Return Nothing
            Return GetTipoComprobante(TiposTable.Rows(0))

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetReciboNetTipoComprobante() As CLS_TipoComprobanteInfo
        Try
            Dim TipoInfo As CLS_TipoComprobanteInfo = Nothing
            Dim tableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' Loads every row with a positive num_doc and then filters in memory with
            ' DataTable.Select.
            Dim sqlstat As String = String.Format("select * from {0} where (num_doc>0)", tableName)
            Dim TiposTable As DataTable = SqlHelper.ExecuteDatatable(sqlstat, ConnectionString)
            If IsNothing(TiposTable) OrElse TiposTable.Rows.Count <= 0 Then Return Nothing
            ' The description must equal the one VerifyReciboNEtCFDTypes inserts, or Nothing is
            ' returned.
            Dim Rows = TiposTable.Select("TypeDescription = 'RECIBOS DE NOMINA'")
            If Rows.Length = 0 Then Return Nothing
            Return GetTipoComprobante(Rows(0))
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Deserializa a un objeto de tipo CLS_TipoComprobanteInfo a partir de un DataRow
    ''' </summary>
    ''' <param name="Row">Registro a partir del cual se extraerá la información</param>
    Public Function GetTipoComprobante(ByVal Row As DataRow) As CLS_TipoComprobanteInfo
        Dim TipoInfo As CLS_TipoComprobanteInfo = Nothing
        Try
            TipoInfo = New CLS_TipoComprobanteInfo()
            With TipoInfo
                ' Every column named in this block must exist in the row, including the layout
                ' columns; a row from a table without them raises an error. CheckFields adds those
                ' columns when they are missing.
                If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                ' Numeric columns are copied only when not DBNull, so a NULL leaves the property
                ' at the value a new object starts with.
                If Not IsDBNull(Row("TipoOperacion")) Then .TipoOperacion = CInt(Row("TipoOperacion"))
                ' String columns go through ToString, which turns DBNull into an empty string
                ' before Trim.
                .Descripcion = Row("TypeDescription").ToString().Trim()
                If Not IsDBNull(Row("CFDType")) Then .TipoCfd = CInt(Row("CFDType"))
                If Not IsDBNull(Row("CFDDirection")) Then .CFDDirection = CInt(Row("CFDDirection"))
                .ReportName = Row("ReportName").ToString().Trim()
                .Report = Row("Report").ToString().Trim()
                .ReportType = Row("ReportType").ToString().Trim()
                ' The flag that Insert writes as 1 or 0 is read back through Convert.ToBoolean,
                ' and only when not NULL.
                If Not IsDBNull(Row("EsRetencion")) Then .IsRetencion = Convert.ToBoolean(Row("EsRetencion"))
            End With
        Catch ex As Exception
            ' The error is written to the console and rethrown as a new Exception that carries
            ' only the prefixed message text.
            Dim msgError As String = $"CLS_TipoComprobanteDAO.GetTipoComprobante: {ex.Message}"
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
        Return TipoInfo
    End Function

    ''' <summary>
    ''' Devuelve todo los tipos de comprobante registrados.
    ''' </summary>
    Public Function GetTiposComprobante() As List(Of CLS_TipoComprobanteInfo)
        Try
            Dim tiposInfo As New List(Of CLS_TipoComprobanteInfo)
            Dim tipoInfo As CLS_TipoComprobanteInfo
            Dim tiposTable As DataTable = GetTiposComprobanteTable()
            ' A missing or empty table yields an empty list, never Nothing, so
            ' VerifyDefaultCFDTypes can call Find on the result directly.
            If (Not IsNothing(tiposTable)) AndAlso (tiposTable.Rows.Count > 0) Then
                For Each row As DataRow In tiposTable.Rows
                    tipoInfo = GetTipoComprobante(row)
                    tiposInfo.Add(tipoInfo)
                Next
            End If
            Return tiposInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Determina los tipos de comprobantes que pueden crearse con la aplicación
    ''' </summary>
    Public Function GetTiposComprobanteParaEmision() As List(Of CLS_TipoComprobanteInfo)
        Try
            Dim tiposInfo As New List(Of CLS_TipoComprobanteInfo)
            Dim tiposTable As DataTable = GetTiposComprobanteTable()
            If (Not IsNothing(tiposTable)) AndAlso (tiposTable.Rows.Count > 0) Then
                Dim cfdDirection As Integer = 0
                ' Keeps only rows with CFDDirection = 0, which CheckFields documents as emitted
                ' documents, so received types are excluded. Select runs on the in-memory table
                ' over current rows only.
                Dim rows() As DataRow = tiposTable.Select(String.Format("{0} = {1}", "CFDDirection", cfdDirection), "", DataViewRowState.CurrentRows)
                For Each row As DataRow In rows : tiposInfo.Add(GetTipoComprobante(row)) : Next
            End If
            Return tiposInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetTiposComprobanteTable() As DataTable
        Try
            Dim tableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' Only rows with num_doc > 0 are returned; the other reads in this class apply the
            ' same filter.
            Dim sqlstat As String = String.Format("select * from {0} where (num_doc>0)", tableName)
            Return SqlHelper.ExecuteDatatable(sqlstat, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetTiposComprobanteTableWhitReport() As DataTable
        Try
            Dim tableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' A left join keeps types that have no attachment. ProgramSec 'eFact' and IdSec =
            ' num_doc match how VerifyDefaultCFDTypes stores the payments layout. A type with
            ' several attachments appears once per attachment.
            Dim sqlstat As String = "select e.*, fa.* " &
                                    "from " & tableName & " e " &
                                    "left join dbFilesAttach fa on (e.num_doc=fa.IdSec)and(fa.ProgramSec='eFact') " &
                                    "where (num_doc>0)"
            Return SqlHelper.ExecuteDatatable(sqlstat, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Verifica que el libro de <see cref="CLS_TipoComprobanteInfo"/> tenga el contenido necesario para ser usado
    ''' </summary>
    Public Function CheckFields() As Integer
        Try
            Dim db = New CLS_BaseDataObject()
            ' HeaderSchema gives the current columns of the book's header table, and each block
            ' below is checked against it.
            Dim HeaderSchema As DataTable = GetHeaderTableSchema(m_BookNamePrefix)
            Dim CodePrd As String = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", m_BookNamePrefix)
            ' CvePrd is the book's configuration key from dbCONF_BLOQ, taken from active rows
            ' only. When no row exists, the Nothing returned converts through CInt to 0. That
            ' skips the column checks below but still seeds the default types.
            Dim CvePrd As Integer = CInt(db.ExecuteScalar(CodePrd, Nothing, Nothing))
            Dim alterStat As String = ""
            If (Not HeaderSchema Is Nothing) AndAlso (HeaderSchema.Columns.Count > 0) AndAlso (CvePrd > 0) Then
                ' i is the field's position passed to CheckFieldinTemplate, running from 0 for
                ' TypeDescription to 6 for TipoOperacion. Inserting a new block shifts the
                ' positions of the blocks after it.
                Dim i As Integer = 0
                Dim FieldName As String
                Dim fieldSchema As String
                Dim descrip As String
                'Nombre
                FieldName = "TypeDescription"
                ' Each block follows one pattern. If the column is missing, its definition is
                ' appended to alterStat with a comma separator. CheckFieldinTemplate is then
                ' called for it at position i whether it was missing or not.
                fieldSchema = $"[{FieldName}] varchar (50)"
                descrip = "Nombre del tipo de operación."
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    ' Example: with only ReportName and ReportType missing, alterStat ends as
                    ' "[ReportName] nvarchar(100), [ReportType] varchar(50)".
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, FieldName, CvePrd, descrip, 50)
                'Tipo de CFD
                i += 1
                FieldName = "CFDType"
                fieldSchema = $"[{FieldName}] int"
                descrip = "Tipo de CFD que debe generar la operación. 1 para ingreso, 2 para egreso."
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, FieldName, CvePrd, descrip, 0)
                'Nombre del Reporte
                i += 1
                FieldName = "ReportName"
                fieldSchema = $"[{FieldName}] nvarchar(100)"
                descrip = "Campo para almacenar el nombre del REPORTE."
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, FieldName, CvePrd, descrip, 50)
                'Reporte
                i += 1
                FieldName = "Report"
                ' Report is created as text; AlterTableFieldReport converts an existing nvarchar
                ' column to the same type.
                fieldSchema = $"[{FieldName}] text"
                descrip = "Campo para almacenar el objeto REPORTE."
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, FieldName, CvePrd, descrip, 50)
                'Tipo de Reporte
                i += 1
                FieldName = "ReportType"
                fieldSchema = $"[{FieldName}] varchar(50)"
                descrip = "Campo para almacenar el tipo de reporte Rpt|Rptx"
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Clave, FieldName, CvePrd, descrip, 50)
                'Dirección del CFD emitido o recibido
                i += 1
                FieldName = "CFDDirection"
                ' CFDDirection is stored as float while the other codes are int.
                ' GetTipoComprobante reads it with CInt, and GetTiposComprobanteParaEmision
                ' compares it with 0.
                fieldSchema = $"[{FieldName}] float"
                descrip = "Campo para identificar si este tipo de comprobante pertenece a documentos emitidos o documentos recibidos. 0 emitidos, 1 recibidos"
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, FieldName, CvePrd, descrip, 50)
                'Tipo de Operación
                i += 1
                FieldName = "TipoOperacion"
                fieldSchema = $"[{FieldName}] int"
                descrip = "Tipo de Operacion definido en efact_TipoOperacion."
                If (Not HeaderSchema.Columns.Contains(FieldName)) Then
                    alterStat &= IIf(alterStat.Trim() = "", fieldSchema, ", " & fieldSchema)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, FieldName, CvePrd, descrip, 0)

                ' All missing columns are added in a single ALTER TABLE statement, and no
                ' statement is sent when the table already has them all.
                If alterStat.Trim() <> "" Then
                    Dim hTableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
                    CodePrd = $"alter table {hTableName} add {alterStat}"
                    db.ExecuteNonQuery(CodePrd, Nothing, Nothing)
                End If
            End If

            ' Runs after the ALTER so that the seeding reads see the new columns. It also runs
            ' when CvePrd was 0 and the schema step was skipped.
            VerifyDefaultCFDTypes()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub VerifyDefaultCFDTypes()
        Try
            Dim tiposDAO = New CLS_TipoComprobanteDAO
            ' Existing types are loaded once through a separate DAO instance, so records inserted
            ' later in this method are not in TiposData. Each default is looked up by passing its
            ' own FindBy to List.Find.
            Dim TiposData As List(Of CLS_TipoComprobanteInfo) = tiposDAO.GetTiposComprobante
            ' For each default, a missing type is inserted and an existing one is left as it is;
            ' RETENCIONES below is the exception.
            Dim tipo As New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Ingreso, .TipoOperacion = TipoOperacion.Factura, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, .Descripcion = "FACTURAS", .IsRetencion = False}
            Dim TipoLocal As CLS_TipoComprobanteInfo = TiposData.Find(AddressOf tipo.FindBy)
            Dim imx As Integer = 0
            If (TipoLocal Is Nothing) Then imx = tiposDAO.Insert(tipo)

            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Egreso, .TipoOperacion = TipoOperacion.NotaCredito, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, .Descripcion = "NOTAS DE CRÉDITO", .IsRetencion = False}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            If (TipoLocal Is Nothing) Then tiposDAO.Insert(tipo)

            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Ingreso, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, .Descripcion = "FACTURAS RECIBIDAS", .IsRetencion = False}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            If (TipoLocal Is Nothing) Then imx = tiposDAO.Insert(tipo)

            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Ingreso, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, .Descripcion = "RETENCIONES", .IsRetencion = True}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            If (TipoLocal Is Nothing) Then
                tiposDAO.Insert(tipo)
            Else
                ' RETENCIONES is the only default rewritten when found. Its Id is copied so that
                ' Update overwrites the stored record with the default values, including
                ' IsRetencion = True.
                tipo.Id = TipoLocal.Id
                tiposDAO.Update(tipo)
            End If

            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Traslado, .TipoOperacion = TipoOperacion.Traslado, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, .Descripcion = "TRASLADOS", .IsRetencion = False}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            If (TipoLocal Is Nothing) Then tiposDAO.Insert(tipo)

            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Pago, .TipoOperacion = TipoOperacion.Pago, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, .Descripcion = "PAGOS", .IsRetencion = False}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            ' imx keeps the new id after an insert and is reset to 0 when PAGOS already exists, so
            ' the next step can tell which case applies.
            If (TipoLocal Is Nothing) Then imx = tiposDAO.Insert(tipo) Else imx = 0

            '############# Insertando layout para pagos.
            Dim bytes As Byte() = My.Resources.RPT_FacturakPagos_14
            ' The payments layout is bundled as a resource and stored as an attachment under
            ' ProgramSec 'eFact', with IdSec equal to the PAGOS num_doc.
            Dim bConfig = New CLS_FileAttach
            ' Falls back to the existing record's id when nothing was inserted.
            If imx = 0 Then imx = TipoLocal.Id
            Dim ReportInfo As New CLS_FileAttachInfo() With {
                .ProgramSec = "eFact",
                .IdSec = imx,
                .AttachDate = Now,
                .FileName = "RPT_FacturakPagos_14.rpt",
                .FileData = bytes
            }
            ' If the stored attachment has a different file name (compared upper-cased), it is
            ' deleted and the bundled one saved. If the name matches but no data is stored, the
            ' bundled one is saved. Otherwise the attachment is left untouched.
            Dim ReportLoc As CLS_FileAttachInfo = bConfig.GetFileAttach(ReportInfo.ProgramSec, ReportInfo.IdSec, True)
            If ReportLoc.FileName.ToUpper <> ReportInfo.FileName.ToUpper Then
                bConfig.Delete(ReportLoc.Id)
                bConfig.Save(ReportInfo)
            ElseIf ReportLoc.FileData Is Nothing Then
                bConfig.Save(ReportInfo)
            End If

            If (imx = 0) Then imx = TipoLocal.Id
            ' The layout columns of PAGOS are rewritten on every run. Report is set to an empty
            ' string because the bytes live in the attachment.
            tipo.ReportName = ReportInfo.FileName
            tipo.ReportType = "Rpt"
            tipo.Id = imx
            InsertReportLayout(tipo, "")

            ' PAGOS RECIBIDOS and ANTICIPOS follow the insert-if-missing rule, with the same
            ' FindBy lookup against the list loaded at the start.
            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Pago, .TipoOperacion = TipoOperacion.Pago, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, .Descripcion = "PAGOS RECIBIDOS", .IsRetencion = False}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            If (TipoLocal Is Nothing) Then imx = tiposDAO.Insert(tipo)

            tipo = New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Ingreso, .TipoOperacion = TipoOperacion.Anticipos, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, .Descripcion = "ANTICIPOS", .IsRetencion = False}
            TipoLocal = TiposData.Find(AddressOf tipo.FindBy)
            If (TipoLocal Is Nothing) Then imx = tiposDAO.Insert(tipo)

        Catch ex As Exception
            Dim msgError As String = String.Format("CLS_TipoComprobanteDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
    End Sub

    Public Sub VerifyReciboNEtCFDTypes()
        Try
            Dim tiposDAO = New CLS_TipoComprobanteDAO
            Dim TiposData As List(Of CLS_TipoComprobanteInfo) = tiposDAO.GetTiposComprobante
            ' Seeds the payroll receipt type separately from VerifyDefaultCFDTypes. No
            ' TipoOperacion is set, and the description must match the one
            ' GetReciboNetTipoComprobante searches for.
            Dim tipo As New CLS_TipoComprobanteInfo With {.TipoCfd = TypeCFD.Egreso, .CFDDirection = CLS_ComprobanteInfo.eCFDDirection.RecibosEmitidos, .Descripcion = "RECIBOS DE NOMINA"}
            Dim TipoLocal As CLS_TipoComprobanteInfo = TiposData.Find(AddressOf tipo.FindBy)
            ' When a matching type already exists, the method exits without any write.
            If TipoLocal IsNot Nothing Then Exit Sub

            tiposDAO.Insert(tipo)
        Catch ex As Exception
            Dim msgError As String = String.Format("CLS_TipoComprobanteDAO.VerifyDefaultCFDTypes(): {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
    End Sub

    ''' <summary>
    ''' Busca el tipo de comprobante mediante la información más relevante del mismo sin considerar a las clases que son parte del conjunto total de la definición.
    ''' </summary>

    Public Function FindBy(ByVal TipoComprobante As CLS_TipoComprobanteInfo) As List(Of CLS_TipoComprobanteInfo)
        ' Returns Nothing, not an empty list, when nothing matches or the table name cannot be
        ' resolved.
        Dim TipoInfo As List(Of CLS_TipoComprobanteInfo) = Nothing
        Try
            If (Not TipoComprobante Is Nothing) Then
                ' otherInfo is a default instance. Each criterion is added only when the
                ' argument's property differs from that default, so properties left at their
                ' defaults do not filter. String properties are compared ignoring case and
                ' surrounding spaces.
                Dim otherInfo = New CLS_TipoComprobanteInfo
                Dim SqlStr As StringBuilder = New StringBuilder("num_doc > 0 ")
                With TipoComprobante
                    ' Any direction other than FacturasEmitidas is written as 1. Example: with
                    ' only Descripcion "PAGOS" and Id 5 set, the filter becomes "num_doc > 0 and
                    ' TypeDescription = 'PAGOS' and NUM_DOC = 5".
                    If (.CFDDirection <> otherInfo.CFDDirection) Then SqlStr.Append($" and {"CFDDirection"} = {IIf(.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, 0, 1)}") 'EmitidoRecibido
                    If (String.Compare(.Descripcion.Trim, otherInfo.Descripcion.Trim, True) <> 0) Then SqlStr.Append($" and {"TypeDescription"} = '{.Descripcion.Replace("'", "''")}'") 'descripcion
                    If (.Id <> otherInfo.Id) Then SqlStr.Append($" and {"NUM_DOC"} = {.Id}")
                    If (String.Compare(.ReportName.Trim, otherInfo.ReportName.Trim, True) <> 0) Then SqlStr.Append($" and {"ReportName"} = '{.ReportName.Replace("'", "''")}'")
                    If (String.Compare(.ReportType.Trim, otherInfo.ReportType.Trim, True) <> 0) Then SqlStr.Append($" and {"ReportType"} = '{.ReportType.Replace("'", "''")}'") 'Tipo de reporte
                    Dim Value As String
                    If (.TipoCfd <> otherInfo.TipoCfd) Then
                        ' TipoCfd is turned into its numeric text through the String variable
                        ' before it is appended.
                        Value = .TipoCfd
                        SqlStr.Append($" and {"CFDType"} = {Value}") 'Tipo de CFD
                    End If
                    If (.TipoOperacion <> otherInfo.TipoOperacion) Then SqlStr.Append($" and {"TipoOperacion"} = {Convert.ToInt32(.TipoOperacion)}") 'Tipo de operación
                End With
                Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(TableName) Then Exit Function

                ' Results are ordered by num_doc, so the first element holds the lowest matching
                ' id.
                Dim ImgTable As DataTable = SqlHelper.ExecuteDatatable($"select * from {TableName} where {SqlStr.ToString()} order by num_doc", ConnectionString)
                If (IsNothing(ImgTable) OrElse ImgTable.Rows.Count <= 0) Then Exit Function

                TipoInfo = New List(Of CLS_TipoComprobanteInfo)
                For Each rowi As DataRow In ImgTable.Rows
                    TipoInfo.Add(GetTipoComprobante(rowi))
                Next
            Else
                ' A Nothing argument raises an error, which the Catch below logs and wraps with
                ' the method prefix.
                Throw New Exception("No recibí el parámetros necesario para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msgError As String = String.Format("CLS_TipoComprobanteDAO.FindBy: {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
        Return TipoInfo
    End Function

    ''' <summary>
    ''' Método público para ejecutar acciones de la base de datos que permiten modificar el esquema del libro
    ''' </summary>
    Public Sub AlterTableFieldReport()
        Try
            Dim TableName As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' Changes Report to text only when INFORMATION_SCHEMA reports it as nvarchar, so
            ' repeated calls leave an already converted column alone. The check matches the
            ' resolved table name against table_name.
            SqlHelper.ExecuteNonQuery($"if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{TableName}')and(column_name='{"Report"}'))='nvarchar') " &
                                        $"begin" &
                                        $"      ALTER TABLE {TableName} ALTER COLUMN {"Report"} text" &
                                        $" end", ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class

End Namespace
