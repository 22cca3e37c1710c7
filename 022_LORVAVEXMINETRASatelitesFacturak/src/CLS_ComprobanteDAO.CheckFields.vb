' Brings a book's header table up to the column set that invoice records need, and registers each
' of those columns in the book's field template. CheckFields looks up the active book id in
' dbCONF_BLOQ and reads the current header schema. It then walks a fixed list of columns. For each
' one it appends an ALTER TABLE fragment when the schema lacks it, and for most of them it calls
' CheckFieldinTemplate with a running order number. Only after the whole list is built does it run
' one ALTER TABLE, widen Email, convert FolioNumber to text and create the three folio indexes,
' all against the same table name.
Imports System
Imports System.Data

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.DataFoundation
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.CORE
Imports LORVAVEX.MINETRA.eFacturasCore
Imports System.Text
Imports LORVAVEX.PROCNASA.CONFIGURATION
Imports System.Xml
Imports CFDI.CFDIV33
Imports LORVAVEX.CFDIv33
Imports Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.Foundation

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Expects BookName to name an active row in dbCONF_BLOQ. Calling it again on an up-to-date
    ''' table adds no columns, because a fragment is appended only when the schema snapshot lacks
    ''' that column. The template calls and the guarded index script still run on every call.
    ''' </summary>
    Public Function CheckFields(ByVal BookName As String) As Integer
        Dim Salida As Integer
        Dim CMD As String
        ' Collects the comma-separated column list for a single ALTER TABLE ... ADD. It starts
        ' empty so that the first fragment gets no leading comma, and the final ALTER is skipped
        ' entirely if it is still blank at the end.
        Dim ColumnsDefinitions As String = ""
        Try
            ' Doubling each apostrophe keeps a name such as Book'A intact as Book''A inside the
            ' quoted literal. If(BookName, "") turns Nothing into an empty name, so Replace is
            ' never called on Nothing. Only rows with estatus 'A' can match.
            CMD = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", If(BookName, "").Replace("'", "''"))
            ' The scalar goes through CInt, and all column work below requires the result to be
            ' positive. A lookup that ends in 0 makes the method skip every ALTER and template
            ' call without raising an error.
            Dim bookId As Integer = CInt(SqlHelper.ExecuteScalar(CMD, ConnectionString))
            'Crear o actualizar los campos necesarios en el catalogo de documentos asociados a este libro
            Dim Template As DataTable

            ' Snapshot of the header table's columns, taken before any ALTER. Every
            ' Template.Columns.Contains test below, including the Email and FolioNumber checks
            ' after the ALTER, reads this snapshot and not the altered table.
            Template = GetHeaderTableSchema(BookName)
            ' The server version is read through the system connection string, not through this
            ' object's ConnectionString that every other statement uses.
            CMD = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
            Dim sqlversion = "9.04"
            Try
                ' Any failure of the version query is swallowed and the literal fallback stays in
                ' sqlversion, so an unreadable server property never stops the schema check.
                sqlversion = SqlHelper.ExecuteScalar(CMD, [GLOBAL].CONFIG.SystemConnectionString, 999)
            Catch ex As Exception
            End Try
            ' For each large text column below, this flag decides whether the fragment uses text
            ' or nvarchar(MAX). It affects only columns added in this call, never columns that
            ' already exist.
            Dim sqloldversion As Boolean = SQLIsLowerThan2005(sqlversion)

            ' All column, ALTER and index work needs a schema with at least one column and a
            ' positive book id. Otherwise the method ends after the two lookups, having changed
            ' nothing.
            If Not Template Is Nothing AndAlso Template.Columns.Count > 0 AndAlso bookId > 0 Then
                ' Position passed to CheckFieldinTemplate. It is incremented after every column
                ' block, including blocks that register nothing in the template, so positions can
                ' have gaps. For example, ReceptorResponse gets 31, IsProgramado and IsPaid use up
                ' 32 and 33 without a template call, and PaidOn is registered with 34.
                Dim order As Integer = 0
                Dim colName As String = "Version"
                ' Every column follows the same steps: build its SQL definition, append it when
                ' the snapshot lacks the column, then check its template entry. Brackets around
                ' the name make the ALTER use it verbatim.
                Dim colDefinition As String = String.Format("[{0}] varchar(10)", colName)
                Dim colDescription = "Versión de CFD."

                If Not Template.Columns.Contains(colName) Then
                    ' IIf picks the bare definition for the first missing column and a ",
                    ' "-prefixed one afterwards. If Version and FolioSeries are both missing, the
                    ' list becomes "[Version] varchar(10), [FolioSeries] varchar(50)". IIf
                    ' evaluates both branches, which does nothing here because both are plain
                    ' string concatenations.
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' The template call runs whether or not the column was just queued, so columns
                ' that already exist also have their template entry checked. This six-argument
                ' form passes order, field type, name, book id, description and length.
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 10)
                order += 1
                colName = "FolioSeries"
                colDefinition = "[" & colName & "] varchar(50)"
                colDescription = "Serie asignada al folio utilizado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' FolioSeries uses the longer overload, which passes the column name twice plus
                ' the values 112 or 400, a Boolean, 0 and a string. The same form appears for
                ' FolioNumber, ReceptorName, SubTotal and Total, whose strings run from "2" to "5"
                ' in that order.
                CheckFieldinTemplate(order, FieldType.Texto, colName, colName, bookId, colDescription, 10, 112, True, 0, "1")
                order += 1
                colName = "FolioNumber"
                ' FolioNumber is added as int, but the conversion block after the ALTER later
                ' turns an existing non-text FolioNumber into nvarchar(50). On most tables, int is
                ' therefore not the type the column finally keeps.
                colDefinition = "[" & colName & "] int"
                colDescription = "Número de folio."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' Numeric, date and bit-style columns mostly pass a template length of 0, while
                ' text columns pass a size such as 10, 20 or 50.
                CheckFieldinTemplate(order, FieldType.Numero, colName, colName, bookId, colDescription, 0, 112, False, 0, "2")
                order += 1
                colName = "FolioApprovalNumber"
                colDefinition = "[" & colName & "] int"
                ' The approval number and approval year columns are plain ints with a six-argument
                ' template call, so they carry none of the extra values given to the five columns
                ' that use the longer form.
                colDescription = "Número de aprobación de SAT para el folio utilizado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "FolioApprovalYear"
                colDefinition = "[" & colName & "] int"
                colDescription = "Año de aprobación de SAT para el folio utilizado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "CertificateSerialNumber"
                colDefinition = "[" & colName & "] varchar(50)"
                colDescription = "Número de serie del certificado utilizado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' CertificateSerialNumber is varchar(50) in the table but registered with a
                ' template length of 20, so the two limits are independent values.
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 20)
                order += 1


                colName = "OriginalString"
                If sqloldversion Then
                    ' On servers flagged as old this column becomes text, otherwise nvarchar(MAX).
                    ' OriginalString, CFDXML, Aduana and several later columns use the same
                    ' switch.
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If

                colDescription = "Cadena original."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' The template registers this column as Texto with length 8000 whichever SQL type
                ' was chosen above, so the template size does not follow the server type.
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 8000)
                order += 1
                colName = "DigitalSeal"
                ' DigitalSeal is a fixed varchar(8000) with no old-server switch, unlike
                ' OriginalString and CFDXML next to it.
                colDefinition = "[" & colName & "] varchar(8000)"
                colDescription = "Sello digital generado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 8000)
                order += 1
                colName = "CFDXML"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representación XML del comprobante fiscal digital."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 8000)
                order += 1
                colName = "InvoiceDate"
                ' InvoiceDate is datetime, registered as FieldType.Fecha. It is also one of the
                ' key columns of the V2 and V3 folio indexes created at the end.
                colDefinition = "[" & colName & "] datetime"
                colDescription = "La fecha de facturación."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Fecha, colName, bookId, colDescription, 0)
                order += 1
                colName = "OperationType"
                ' OperationType, SerieId, OperationBookId and OperationId are all plain int
                ' columns with numeric template entries of length 0. OperationBookId and
                ' OperationId are also key columns of the V2 and V3 indexes.
                colDefinition = "[" & colName & "] int"
                colDescription = "El tipo de operación que se utilizó para generar este CFD."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "SerieId"
                colDefinition = "[" & colName & "] int"
                colDescription = "El id de la serie utilizada para generar este CFD."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "OperationBookId"
                colDefinition = "[" & colName & "] int"
                colDescription = "Id del book donde se almaceno la operacion correspondiente al comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "OperationId"
                colDefinition = "[" & colName & "] int"
                colDescription = "El id de la operación que genera este CFD."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "IsSent"
                ' Because of default(0) without WITH VALUES, rows already in the table get NULL
                ' for a newly added bit column, while rows inserted later without a value get 0.
                colDefinition = "[" & colName & "] bit default(0)"
                colDescription = "Indica si el CFD se ha enviado al receptor."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' Bit columns such as IsSent and IsCancelled are registered as FieldType.SINO with
                ' length 0.
                CheckFieldinTemplate(order, FieldType.SINO, colName, bookId, colDescription, 0)
                order += 1
                colName = "Email"
                ' Email is varchar(500) when added here, and the template entry allows 120.
                ' Existing shorter Email columns are widened separately after the ALTER.
                colDefinition = "[" & colName & "] varchar(500)"
                colDescription = "Indica el Email del receptor a utilizar para enviar el CFD por email."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 120)
                order += 1
                colName = "IsCancelled"
                colDefinition = "[" & colName & "] bit default(0)"
                colDescription = "Indica si el CFD ha sido cancelado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.SINO, colName, bookId, colDescription, 0)
                order += 1
                colName = "CancelledOn"
                ' The trailing space inside the definition is harmless in the ALTER text.
                colDefinition = "[" & colName & "] datetime "
                colDescription = "Indica la fecha de cancelación del CFD."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Fecha, colName, bookId, colDescription, 0)
                order += 1
                colName = "ReceptorRFC"
                colDefinition = "[" & colName & "] varchar(20)"
                colDescription = "RFC de la empresa a quien se le hizo la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 20)
                order += 1
                colName = "ReceptorName"
                colDefinition = "[" & colName & "] varchar(200)"
                colDescription = "Razón social de la empresa a quien se le hizo la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' ReceptorName uses the longer overload with 400 in place of the 112 used by the
                ' other four, and with string "3".
                CheckFieldinTemplate(order, FieldType.Texto, colName, colName, bookId, colDescription, 200, 400, False, 0, "3")
                order += 1
                colName = "SubTotal"
                ' Amounts such as SubTotal, Descuento, TasaIVA, IVA, the retentions and Total are
                ' stored as float and registered as FieldType.Numero with length 0.
                colDefinition = "[" & colName & "] float"
                colDescription = "Subtotal de la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, colName, bookId, colDescription, 0, 112, True, 0, "4")
                order += 1

                colName = "Descuento"
                colDefinition = "[" & colName & "] float"
                colDescription = "Descuento de la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "TasaIVA"
                colDefinition = "[" & colName & "] float"
                colDescription = "Tasa de IVA de la Factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "IVA"
                colDefinition = "[" & colName & "] float"
                colDescription = "IVA de la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "IvaRetenido"
                colDefinition = "[" & colName & "] float"
                colDescription = "IVA retenido de la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "IsrRetenido"
                colDefinition = "[" & colName & "] float"
                colDescription = "ISR retenido de la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1
                colName = "Total"
                colDefinition = "[" & colName & "] float"
                colDescription = "Total de la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' Total is the last column that uses the longer template form, and it carries
                ' string "5".
                CheckFieldinTemplate(order, FieldType.Numero, colName, colName, bookId, colDescription, 0, 112, True, 0, "5")
                order += 1


                colName = "SatReport"
                ' SatReport is nvarchar(250), with a template length of 250 to match.
                colDefinition = "[" & colName & "] nvarchar(250)"
                colDescription = "Representa el registro para el archivo mensual SAT"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 250)


                order += 1
                colName = "Pedimento"
                ' Pedimento is nvarchar(4000) in the table but registered with length 1000, and
                ' FhaPedimento below is stored as text (nvarchar(1000)) even though its
                ' description speaks of a date.
                colDefinition = "[" & colName & "] nvarchar(4000)"
                colDescription = "Informacion de pedimento de Aduana"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 1000)
                order += 1
                colName = "FhaPedimento"
                colDefinition = "[" & colName & "] nvarchar(1000)"
                colDescription = "Fecha del Pendiento aduanal"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 1000)
                order += 1
                colName = "Aduana"
                ' Aduana switches between text and nvarchar(MAX) and is registered as Texto with
                ' length 1000.
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Nombre de la Aduana"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 1000)

                order += 1
                colName = "ReceptorResponse"
                ' ReceptorResponse is nvarchar(4000) and registered with the same length of 4000.
                colDefinition = "[" & colName & "] nvarchar(4000)"
                colDescription = "Respuesta obtenida por el receptor al enviar la factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)

                order += 1
                ' IsProgramado and IsPaid are only queued for the ALTER, with no
                ' CheckFieldinTemplate call, so they get no template entry, yet order still
                ' advances for each of them. SendToHub, codeProject, Moneda, Paridad, MotivoSAT
                ' and FolioSustitucion follow the same add-only pattern further down.
                colName = "IsProgramado"
                colDefinition = "[" & colName & "] bit default(0)"
                colDescription = "Indica si el CFD ha sido programado para Pagado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                order += 1
                colName = "IsPaid"
                colDefinition = "[" & colName & "] bit default(0)"
                colDescription = "Indica si el CFD ha sido Pagado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                order += 1
                colName = "PaidOn"
                colDefinition = "[" & colName & "] datetime "
                colDescription = "Indica la fecha de programacion o pago del documento."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' Because the two add-only blocks above still advanced order, PaidOn is registered
                ' at position 34, not 32.
                CheckFieldinTemplate(order, FieldType.Fecha, colName, bookId, colDescription, 0)
                order += 1


                colName = "UUID"
                ' UUID is nvarchar(500), with a template length of 500 to match.
                colDefinition = $"[{colName}] nvarchar(500)"
                colDescription = "Folio asignado por el SAT para este comprobante fiscal digital."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 500)
                order += 1

                colName = "FechaTimbrado"
                ' FechaTimbrado is datetime, registered as FieldType.Fecha with length 0.
                colDefinition = $"[{colName}] datetime"
                colDescription = "La fecha y hora exácta en la cual se generó el timbre fiscal digital de esta factura."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Fecha, colName, bookId, colDescription, 0)
                order += 1

                colName = "NoControl"
                ' NoControl, NoDeOrden, NoRemision, EmisorClave and EmisorRFC are all nvarchar(50)
                ' columns registered as Texto with length 50.
                colDefinition = $"[{colName}] nvarchar(50)"
                colDescription = "Referencia o control interno del [ERP] origen."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)
                order += 1

                colName = "NoDeOrden"
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Numero de Orden del Documento."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)
                order += 1


                colName = "NoRemision"
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Numero de Remision del Documento."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)
                order += 1

                colName = "EmisorClave"
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Indica la clave interna del emisor que genera este comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)
                order += 1


                colName = "EmisorRFC"
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Indica el RFC del emisor de este comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)
                order += 1

                colName = "EmisorName"
                ' EmisorName is nvarchar(500) with a matching template length of 500.
                colDefinition = "[" & colName & "] nvarchar(500)"
                colDescription = "Indica el Nombre del emisor del comprobante"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 500)


                order += 1


                ' SendToHub and codeProject are key columns of the V3 index built at the end.
                ' Because they are queued in this same ALTER, a table that lacked them has them
                ' before the index script runs.
                colName = "SendToHub"
                colDefinition = "[" & colName & "] bit default(0)"
                colDescription = "Indica si el CFD ha sido enviado al concentrado (Si se tiene configurado)"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                order += 1
                colName = "codeProject"
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Indica la clave del proyecto del cual fue importado por medio de la configuración del Concentrador."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                order += 1

                colName = "Moneda"
                ' Moneda and Paridad go into the ALTER list but get no template entry; Paridad is
                ' stored as float.
                colDefinition = $"[{colName}] nvarchar(50)"
                colDescription = "Indica el nombre de la moneda con la que se va a pagar el comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                order += 1

                colName = "Paridad"
                colDefinition = $"[{colName}] float"
                colDescription = "Valor de la moneda con que se paga el comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If


                order += 1
                colName = "IsCancelledSAT"
                ' IsCancelledSAT is a bit with default(0), registered as SINO like the other
                ' cancellation flag.
                colDefinition = "[" & colName & "] bit default(0)"
                colDescription = "Indica si el CFDi ha sido cancelado en el SAT."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.SINO, colName, bookId, colDescription, 0)
                order += 1
                colName = "CancelledOnSAT"
                colDefinition = "[" & colName & "] datetime "
                colDescription = "Indica la fecha de cancelación del CFDi."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' CancelledOnSAT is a datetime registered as Fecha, matching CancelledOn.
                CheckFieldinTemplate(order, FieldType.Fecha, colName, bookId, colDescription, 0)

                order += 1
                colName = "ClaveCliente"
                ' ClaveCliente and Departamento are nvarchar(50) columns with template length 50.
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Indica la clave interna del Cliente al que se le genera este comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)

                order += 1
                colName = "IsInZalrevik"
                ' IsInZalrevik, IsValid and IsCancelledInZalrevik are bit columns with default(0),
                ' and each passes length 50 to its template call.
                colDefinition = $"[{colName}] bit default(0)"
                colDescription = "Indica si la factura se envio a zalrevik"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)

                order += 1
                colName = "IsValid"
                colDefinition = $"[{colName}] bit default(0)"
                colDescription = "Indica si el comprobante es valido"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 50)

                order += 1
                colName = "IsCancelledInZalrevik"
                colDefinition = $"[{colName}] bit default(0)"
                colDescription = "Indica si el comprobante esta cancelado en zalrevik"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 50)
                order += 1
                colName = "Departamento"
                colDefinition = "[" & colName & "] nvarchar(50)"
                colDescription = "Indica la clave interna del Departamento al que se le genera este comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)

                order += 1
                colName = "PDFFile"
                ' PDFFile is nvarchar(2000), registered as Texto with length 2000.
                colDefinition = "[" & colName & "] nvarchar(2000)"
                colDescription = "Se guarda el pdf Generado al ser enviado por correo la primera vez"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 2000)

                order += 1
                colName = "AcuseCancelado"
                ' AcuseCancelado, TotalEnLetras, CertificadoSAT, TimbreDigital, ValInterna and
                ' Listanegra switch between text and nvarchar(MAX) and are all registered as Texto
                ' with length 4000.
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Guarda el Acuse de Cancelación"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)
                order += 1
                colName = "PSECFDI"
                ' PSECFDI is stored as float, while the similar PSECFDICAN further down is int;
                ' both are registered as Numero with length 0.
                colDefinition = "[" & colName & "] float"
                colDescription = "Guarda el PAC con que se timbró"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)
                order += 1


                colName = "TotalEnLetras"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representa el total del comprobante expresado en letras."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)

                order += 1

                colName = "CertificadoSAT"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representa el Certificado SAT."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)

                order += 1

                colName = "TimbreDigital"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representa el timbre digital."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)

                order += 1

                colName = "ValInterna"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representa validacion interna en validanet"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)

                order += 1

                colName = "FechaActualizacionSAT"
                ' Both branches produce the same datetime definition, so the server flag has no
                ' effect on this column; EstatusSAT below behaves the same way with nvarchar(50).
                If sqloldversion Then
                    colDefinition = $"[{colName}] datetime"
                Else
                    colDefinition = $"[{colName}] datetime"
                End If
                colDescription = "Representa la ultima fecha que se actualizo el estatus contra el SAT."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' FechaActualizacionSAT is registered as Fecha with length 400, unlike the other
                ' date columns, which pass 0.
                CheckFieldinTemplate(order, FieldType.Fecha, colName, bookId, colDescription, 400)

                order += 1

                colName = "EstatusSAT"
                If sqloldversion Then
                    colDefinition = $"[{colName}] nvarchar(50)"
                Else
                    colDefinition = $"[{colName}] nvarchar(50)"
                End If
                colDescription = "Representa el estatus contra el SAT."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                ' EstatusSAT is registered with FieldType.Clave, a field type none of the other
                ' columns in this list use.
                CheckFieldinTemplate(order, FieldType.Clave, colName, bookId, colDescription, 50)

                order += 1

                colName = "Listanegra"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representa estatus lista negra en validanet"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 4000)

                order += 1
                colName = "EstatusRelacion"
                ' EstatusRelacion is a bit with default(0), registered as Numero with length 50.
                colDefinition = $"[{colName}] bit default(0)"
                colDescription = "Indica si el comprobante esta Relacionado con algun documento"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 50)

                order += 1
                colName = "Sucursal"
                ' Sucursal and LugarExpedicion become bounded nvarchar(200) and nvarchar(500) on
                ' newer servers rather than nvarchar(MAX), and text on old ones. Both are
                ' registered with template length 50.
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(200)"
                End If
                colDescription = "Indica la sucursal del comprobante"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)

                order += 1
                colName = "LugarExpedicion"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(500)"
                End If
                colDescription = "Indica el lugar de expedioción del comprobante"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 50)

                order += 1
                colName = "EstadoPagado"
                ' EstadoPagado, EstatusCancelacion, PSECFDICAN, FolioCancelacion, IDCliente,
                ' AgrupacionId, OpearationIdRefacturado and EsCancelable are all int columns
                ' registered as Numero with length 0.
                colDefinition = $"[{colName}] int"
                colDescription = "Estatus del comprobante pagado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "EstatusCancelacion"
                colDefinition = $"[{colName}] int"
                colDescription = "Estatus de cancelación del comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "PSECFDICAN"
                colDefinition = $"[{colName}] int"
                colDescription = "PAC con el que fue cancelaco el comprobante."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "FolioCancelacion"
                colDefinition = $"[{colName}] int"
                colDescription = "Numero de folio consumido al cancelar un comprobante"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "IDCliente"
                colDefinition = $"[{colName}] int"
                colDescription = "Folio del cliente."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "AgrupacionId"
                colDefinition = $"[{colName}] int"
                colDescription = "Id de la agrupación."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "OpearationIdRefacturado"
                colDefinition = $"[{colName}] int"
                colDescription = "Id cfdi refacturado."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "EsCancelable"
                colDefinition = $"[{colName}] int"
                colDescription = "Indica si el comprobante es cancelable y de que forma."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "PeriodicidadSAT"
                ' PeriodicidadSAT, Meses, Exportacion and FacAtrAdquirente switch between text and
                ' nvarchar(MAX) and are registered as Texto with length 0, while Anio in between
                ' is a plain int.
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Representa la periodicidad del SAT."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 0)

                order += 1
                colName = "Meses"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Meses."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 0)

                order += 1
                colName = "Anio"
                colDefinition = $"[{colName}] int"
                colDescription = "Año."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Numero, colName, bookId, colDescription, 0)

                order += 1
                colName = "Exportacion"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "Exportación."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 0)

                order += 1
                colName = "FacAtrAdquirente"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "FactAtrAdquirente."
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, ", " & colDefinition)
                End If
                CheckFieldinTemplate(order, FieldType.Texto, colName, bookId, colDescription, 0)

                order += 1
                colName = "MotivoSAT"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "MotivoCancelacion"
                If Not Template.Columns.Contains(colName) Then
                    ' These last two fragments use "," without a following space, which SQL Server
                    ' accepts just the same. MotivoSAT and FolioSustitucion are only added to the
                    ' table.
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, "," & colDefinition)
                End If

                order += 1
                colName = "FolioSustitucion"
                If sqloldversion Then
                    colDefinition = $"[{colName}] text"
                Else
                    colDefinition = $"[{colName}] nvarchar(MAX)"
                End If
                colDescription = "FolioSustitucion"
                If Not Template.Columns.Contains(colName) Then
                    ColumnsDefinitions &= IIf(ColumnsDefinitions.Trim = "", colDefinition, "," & colDefinition)
                End If

                ' The table-name lookup object is given this object's ConnectionString, so it
                ' resolves the header table in the same database the ALTER targets.
                Dim binnacleDao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                binnacleDao.ConnectionString = ConnectionString
                ' The catalog name is used unquoted in the ALTER, inside quotes in the
                ' information_schema and sysindexes lookups, and as part of index names such as
                ' idx_<catalog>_Serie_Folio.
                Dim catalog As String = binnacleDao.GetHeaderTableName(BookName)
                ' Skipped when every column already existed. Otherwise one statement adds all
                ' missing columns at once. If it fails, the exception propagates and the template
                ' registrations made above stay in place, since each call ran on its own.
                If ColumnsDefinitions.Trim <> "" Then
                    CMD = String.Format("alter table {0} add {1}", catalog, ColumnsDefinitions)
                    SqlHelper.ExecuteNonQuery(CMD, ConnectionString, 9999)
                End If

                Dim sql = New StringBuilder()
                ' Runs only when Email was in the snapshot. The batch widens it to nvarchar(500)
                ' only if its reported maximum length lies between 1 and 499; information_schema
                ' reports -1 for (max) types, so the > 0 test leaves those alone. For example, a
                ' varchar(120) Email is altered, and a varchar(500) one is not.
                If Template.Columns.Contains("Email") Then
                    sql = New StringBuilder()
                    sql.AppendLine($"if exists(select column_name from information_schema.columns where table_name = '{catalog}' and column_name = 'Email' and character_Maximum_length < 500 and character_Maximum_length > 0)")
                    sql.AppendLine($"alter table {catalog} alter column email nvarchar(500)")
                    SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString, 9999)
                End If

                ' Runs only when the snapshot had FolioNumber and mapped it to a type other than
                ' String. On a table where FolioNumber was only just added as int by the ALTER,
                ' the snapshot lacks it, so the conversion waits until a later call sees the int
                ' column.
                If Template.Columns.Contains("FolioNumber") AndAlso GetType(String).Equals(Template.Columns("FolioNumber").DataType) = False Then

                    ' The server-side test checks the real data_type again, so a column that is
                    ' already nvarchar is left untouched. The three folio indexes include
                    ' FolioNumber and are dropped first, because SQL Server will not alter a
                    ' column an index depends on. The script that follows recreates them.
                    CMD = $"if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{catalog}')and(column_name='FolioNumber'))<>'nvarchar')" _
                        + $" begin " _
                        + $"     IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{catalog}_Serie_Folio')" _
                        + $" drop index {catalog}.[idx_{catalog}_Serie_Folio]; " _
                        + $"    IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{catalog}_Serie_Folio_V2')" _
                        + $" drop index {catalog}.[idx_{catalog}_Serie_Folio_V2]; " _
                        + $"    IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{catalog}_Serie_Folio_V3')" _
                        + $" drop index {catalog}.[idx_{catalog}_Serie_Folio_V3]; " _
                        + $"    ALTER TABLE {catalog} ALTER COLUMN FolioNumber nvarchar(50); " _
                        + $"end"
                    SqlHelper.ExecuteNonQuery(CMD, ConnectionString, 9999)

                End If

                ' Each index is created only if no index of that name exists; sysindexes is
                ' searched by name alone, and the catalog prefix keeps the names distinct per
                ' table. This runs after the FolioNumber conversion, so indexes dropped there are
                ' rebuilt on the nvarchar column in the same call.
                sql = New StringBuilder()
                sql.AppendLine($"IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{catalog}_Serie_Folio')")

                sql.AppendLine($"create index [idx_{catalog}_Serie_Folio] ON [dbo].[{catalog}] ([FolioSeries], [FolioNumber])")

                sql.AppendLine($"IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{catalog}_Serie_Folio_V2')")

                ' num_doc is not among the columns this method adds, so the header table must
                ' already contain it for the V2 and V3 indexes to be created.
                sql.AppendLine($"create index [idx_{catalog}_Serie_Folio_V2] ON [dbo].[{catalog}] ([FolioSeries], [FolioNumber],[num_doc],[InvoiceDate],[OperationBookId],[OperationId])")


                sql.AppendLine($"IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{catalog}_Serie_Folio_V3')")

                sql.AppendLine($"create index [idx_{catalog}_Serie_Folio_V3] ON [dbo].[{catalog}] ([FolioSeries], [FolioNumber],[num_doc],[InvoiceDate],[OperationBookId],[OperationId],[IsSent],[codeProject],[SendToHub])")
                ' All three conditional creates run as one batch on every call that reaches this
                ' point. On later calls they do nothing, because the indexes already exist.
                SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString, 9999)
            End If
        Catch ex As Exception
            ' Any failure in the book lookup, schema read, template calls or DDL leaves the method
            ' through this rethrow; only the server version query is caught and ignored.
            Throw ex
        End Try
    End Function
End Class
