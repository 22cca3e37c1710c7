' Brings a book's header table and its template registration up to the column set used for storing
' invoices (CFD/CFDi), and can be run again without harm. CheckFields first looks up the book's id
' in dbCONF_BLOQ, reads the header table's current schema and the SQL Server version. It then
' walks a fixed list of columns. Each missing column is added to one comma-separated declaration
' list, and most columns are also passed to CheckFieldinTemplate with a running position index.
' After the list, a single ALTER TABLE adds every missing column, an existing short Email column
' is widened, and an existing non-string FolioNumber is converted after the indexes that use it
' are dropped. Finally three folio indexes are created when absent. The schema snapshot is taken
' once, before any change, so every later check sees the table as it was on entry.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LorvavexCFD.MINETRA.eFacturas
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text
Imports LorvavexCFD.MINETRA

Imports LORVAVEX.PROCNASA.GLOBAL
Imports LorvavexCFD.MINETRA.eFacturas.CoreFoundation
Imports System.Linq
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_Util
Imports LorvavexCFD.MINETRA.eFacturas.Serializers.CFDI40
Imports LorvavexCFD.MINETRA.eFacturas.Serializers
Imports LorvavexCFD.MINETRA.eFacturas.Serializers.CartaPorte20
Imports LorvavexCFD.MINETRA.eFacturas.Serializers.Pagos20
Imports System.Xml

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Takes the book's description (the des_bloq text), not a table name; the physical header
    ''' table name is resolved later through CLS_MAESTRA. No Return or assignment to CheckFields
    ''' appears, so the value handed back is always 0, and callers learn of failures only through
    ''' the exception rethrown at the end.
    ''' </summary>
    Public Function CheckFields(ByVal BookName As String) As Integer
        Try
            Dim query As String = Nothing
            Dim dtsch As DataTable = Nothing
            ' Holds one SQL column declaration per missing column, separated by commas. It stays
            ' empty when the table already has every column, and that empty state is what skips
            ' the ALTER further down.
            Dim FieldDecls As String = ""
            ' Single quotes in the book name are doubled so the name stays inside the SQL literal;
            ' for example Ventas'24 is sent as Ventas''24. Only rows with estatus 'A' match, so an
            ' inactive book yields no usable id.
            query = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", Replace(BookName, "'", "''"))
            ' The scalar is converted to Integer implicitly. The main block below runs only when
            ' this id is greater than 0, and the same id is passed to every CheckFieldinTemplate
            ' call.
            Dim idbook As Integer = sqlhelper.ExecuteScalar(query, Me.ConnectionString)
            'Verificar que no contenga los campos, y agregarlos caso contrario.
            dtsch = MOD_Funciones.GetHeaderTableSchema(BookName)
            ' The version string comes from SERVERPROPERTY('productversion') over
            ' CONFIG.SystemConnectionString, while every ALTER and index statement later runs on
            ' Me.ConnectionString.
            query = "select CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
            ' Fallback kept when the version query throws; whatever SQLIsLowerThan2005 decides for
            ' this value then governs the column types chosen below.
            Dim Version As String = "9.04"
            ' The empty Catch swallows any failure of the version lookup and leaves the fallback
            ' in place. A failing system connection therefore does not stop the field check,
            ' unlike every other error in this method.
            Try
                Version = CType(sqlhelper.ExecuteScalar(query, CONFIG.SystemConnectionString, 999), String)
            Catch ex As Exception
            End Try
            ' Only columns whose declaration has two branches depend on this flag. When it is
            ' true, the large columns such as OriginalString and CFDXML get text instead of
            ' nvarchar(MAX), and Sucursal and LugarExpedicion get text instead of a sized
            ' nvarchar. nvarchar(MAX) does not exist before SQL Server 2005.
            Dim islowerthan As Boolean = MOD_Funciones.SQLIsLowerThan2005(Version)
            ' All three conditions must hold: a schema came back, it has at least one column, and
            ' the book id is positive. Otherwise control falls straight to the end without
            ' touching the table or the template. The schema was read once, before any change, so
            ' every Contains test here, and the Email and FolioNumber checks after the ALTER, see
            ' the table as it was on entry.
            If (Not dtsch Is Nothing) AndAlso (dtsch.Columns.Count > 0) AndAlso (idbook > 0) Then
                ' Position passed to CheckFieldinTemplate. It starts at 0 for Version and is
                ' incremented before every later column, including columns that get no template
                ' call, so each column's position is fixed by its place in this list.
                Dim i As Integer = 0
                Dim fname As String
                Dim fdecl As String
                Dim fdesc As String
                ' Every block below repeats the same steps. It sets the column name, its SQL
                ' declaration and a Spanish description, appends the declaration to FieldDecls
                ' when the column is missing, and then registers the field with
                ' CheckFieldinTemplate. Registration happens whether or not the column already
                ' existed.
                fname = "Version"
                fdecl = String.Format("[{0}] varchar(10)", fname)
                ' The description goes only to the template registration; it never appears in the
                ' SQL sent to the table.
                fdesc = "Versión de CFD."

                If (Not dtsch.Columns.Contains(fname)) Then
                    ' IIf evaluates both branches and returns Object; the trimmed-accumulator test
                    ' decides whether a leading comma is needed. Example: with only Version and
                    ' Email missing, FieldDecls ends as "[Version] varchar(10), [Email]
                    ' varchar(500)".
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                ' Six-argument overload: position, field type, name, book id, description and a
                ' size, which is 10 here.
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 10)

                ' FolioSeries gets position 1; each later block likewise adds one before it
                ' registers.
                i += 1
                fname = "FolioSeries"
                fdecl = "[" & fname & "] varchar(50)"
                fdesc = "Serie asignada al folio utilizado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' Eleven-argument overload, which repeats the name and adds 112, True, 0 and a
                ' trailing string. The same overload is used for FolioNumber, ReceptorName,
                ' SubTotal and Total, and the trailing strings run "1" through "5" across these
                ' five fields.
                CheckFieldinTemplate(i, FieldType.Texto, fname, fname, idbook, fdesc, 10, 112, True, 0, "1")
                i += 1
                fname = "FolioNumber"
                ' A newly added FolioNumber is created as int. The block after the ALTER converts
                ' an existing non-string FolioNumber to nvarchar(50), but it works from the entry
                ' snapshot, so a column added in this call is converted only on a later call, once
                ' the snapshot shows it.
                fdecl = "[" & fname & "] int"
                fdesc = "Número de folio."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' Registered as a number with size 0 and trailing string "2", regardless of the
                ' SQL type the conversion after the ALTER may give the column.
                CheckFieldinTemplate(i, FieldType.Numero, fname, fname, idbook, fdesc, 0, 112, False, 0, "2")
                i += 1
                fname = "FolioApprovalNumber"
                fdecl = "[" & fname & "] int"
                fdesc = "Número de aprobación de SAT para el folio utilizado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' FolioApprovalNumber and FolioApprovalYear below are both plain int columns
                ' registered with size 0 through the short overload.
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "FolioApprovalYear"
                fdecl = "[" & fname & "] int"
                fdesc = "Año de aprobación de SAT para el folio utilizado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "CertificateSerialNumber"
                fdecl = "[" & fname & "] varchar(50)"
                fdesc = "Número de serie del certificado utilizado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 20)
                i += 1
                ' OriginalString is the first column whose SQL type depends on islowerthan.
                fname = "OriginalString"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Cadena original."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' OriginalString, DigitalSeal and CFDXML are all registered with size 8000,
                ' whichever SQL type the column received.
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 8000)
                i += 1
                fname = "DigitalSeal"
                fdecl = "[" & fname & "] varchar(8000)"
                fdesc = "Sello digital generado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 8000)
                i += 1
                fname = "CFDXML"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representación XML del comprobante fiscal digital."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 8000)
                i += 1
                fname = "InvoiceDate"
                ' InvoiceDate is one of the columns in the V2 and V3 folio indexes built at the
                ' end, so it must exist before those statements run; the ALTER above guarantees
                ' that.
                fdecl = "[" & fname & "] datetime"
                fdesc = "La fecha de facturación."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Fecha, fname, idbook, fdesc, 0)
                i += 1
                fname = "OperationType"
                fdecl = "[" & fname & "] int"
                fdesc = "El tipo de operación que se utilizó para generar este CFD."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "SerieId"
                fdecl = "[" & fname & "] int"
                fdesc = "El id de la serie utilizada para generar este CFD."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                ' OperationBookId and OperationId are also index columns for V2 and V3, together
                ' with FolioSeries, FolioNumber and InvoiceDate.
                fname = "OperationBookId"
                fdecl = "[" & fname & "] int"
                fdesc = "Id del book donde se almaceno la operacion correspondiente al comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "OperationId"
                fdecl = "[" & fname & "] int"
                fdesc = "El id de la operación que genera este CFD."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "IsSent"
                ' bit default(0): when ALTER TABLE adds a nullable column with a default and no
                ' WITH VALUES, SQL Server leaves existing rows NULL. Only rows inserted later
                ' without a value get 0. The same applies to the other bit columns below.
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el CFD se ha enviado al receptor."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' Boolean columns are registered with the SINO field type and size 0.
                CheckFieldinTemplate(i, FieldType.SINO, fname, idbook, fdesc, 0)

                i += 1
                fname = "Email"
                ' A new Email column is varchar(500). An older, shorter Email column is widened to
                ' nvarchar(500) by the check that follows the ALTER.
                fdecl = "[" & fname & "] varchar(500)"
                fdesc = "Indica el Email del receptor a utilizar para enviar el CFD por email."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 120)
                i += 1
                fname = "IsCancelled"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el CFD ha sido cancelado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.SINO, fname, idbook, fdesc, 0)
                i += 1
                fname = "CancelledOn"
                fdecl = "[" & fname & "] datetime "
                fdesc = "Indica la fecha de cancelación del CFD."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Fecha, fname, idbook, fdesc, 0)
                i += 1
                ' ReceptorRFC is varchar(20) and is registered with the same size, 20.
                fname = "ReceptorRFC"
                fdecl = "[" & fname & "] varchar(20)"
                fdesc = "RFC de la empresa a quien se le hizo la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 20)
                i += 1
                fname = "ReceptorName"
                fdecl = "[" & fname & "] varchar(200)"
                fdesc = "Razón social de la empresa a quien se le hizo la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' ReceptorName uses the eleven-argument overload with sizes 200 and 400 and
                ' trailing string "3".
                CheckFieldinTemplate(i, FieldType.Texto, fname, fname, idbook, fdesc, 200, 400, False, 0, "3")
                i += 1
                fname = "SubTotal"
                ' All money amounts from SubTotal through Total are float columns registered as
                ' numbers with size 0; SubTotal and Total also use the eleven-argument overload.
                fdecl = "[" & fname & "] float"
                fdesc = "Subtotal de la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, fname, idbook, fdesc, 0, 112, True, 0, "4")
                i += 1
                fname = "Descuento"
                fdecl = "[" & fname & "] float"
                fdesc = "Descuento de la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "TasaIVA"
                fdecl = "[" & fname & "] float"
                fdesc = "Tasa de IVA de la Factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "IVA"
                fdecl = "[" & fname & "] float"
                fdesc = "IVA de la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "IvaRetenido"
                fdecl = "[" & fname & "] float"
                fdesc = "IVA retenido de la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "IsrRetenido"
                fdecl = "[" & fname & "] float"
                fdesc = "ISR retenido de la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "Total"
                fdecl = "[" & fname & "] float"
                fdesc = "Total de la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, fname, idbook, fdesc, 0, 112, True, 0, "5")
                i += 1
                fname = "SatReport"
                fdecl = "[" & fname & "] nvarchar(250)"
                fdesc = "Representa el registro para el archivo mensual SAT"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 250)

                i += 1
                fname = "Pedimento"
                fdecl = "[" & fname & "] nvarchar(4000)"
                fdesc = "Informacion de pedimento de Aduana"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 1000)
                i += 1
                fname = "FhaPedimento"
                fdecl = "[" & fname & "] nvarchar(1000)"
                fdesc = "Fecha del Pendiento aduanal"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 1000)
                i += 1
                fname = "Aduana"
                ' Aduana follows the same text or nvarchar(MAX) choice, but is registered with
                ' size 1000.
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Nombre de la Aduana"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 1000)

                i += 1
                fname = "ReceptorResponse"
                fdecl = "[" & fname & "] nvarchar(4000)"
                fdesc = "Respuesta obtenida por el receptor al enviar la factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)
                i += 1
                ' IsProgramado and IsPaid only get a column: no CheckFieldinTemplate call follows
                ' them, but i still advances. With the full list, ReceptorResponse sits at 31,
                ' these two take 32 and 33 unregistered, and PaidOn registers at 34.
                fname = "IsProgramado"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el CFD ha sido programado para Pagado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                i += 1
                fname = "IsPaid"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el CFD ha sido Pagado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                i += 1
                fname = "PaidOn"
                fdecl = "[" & fname & "] datetime "
                fdesc = "Indica la fecha de programacion o pago del documento."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' PaidOn registers at position 34, after the two unregistered bit columns.
                CheckFieldinTemplate(i, FieldType.Fecha, fname, idbook, fdesc, 0)

                i += 1
                ' UUID is nvarchar(500) on every server version and is registered with size 500.
                fname = "UUID"
                fdecl = String.Format("[{0}] nvarchar(500)", fname)
                fdesc = "Folio asignado por el SAT para este comprobante fiscal digital."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 500)
                i += 1
                fname = "FechaTimbrado"
                fdecl = String.Format("[{0}] datetime", fname)
                fdesc = "La fecha y hora exácta en la cual se generó el timbre fiscal digital de esta factura."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Fecha, fname, idbook, fdesc, 0)
                i += 1
                fname = "NoControl"
                fdecl = String.Format("[{0}] nvarchar(50)", fname)
                fdesc = "Referencia o control interno del [ERP] origen."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "NoDeOrden"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Numero de Orden del Documento."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)
                i += 1
                fname = "NoRemision"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Numero de Remision del Documento."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "EmisorClave"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Indica la clave interna del emisor que genera este comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)
                i += 1
                fname = "EmisorRFC"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Indica el RFC del emisor de este comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)
                i += 1
                fname = "EmisorName"
                fdecl = "[" & fname & "] nvarchar(500)"
                fdesc = "Indica el Nombre del emisor del comprobante"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 500)
                i += 1
                ' SendToHub, codeProject, Moneda and Paridad are likewise column-only. i moves
                ' from 42 for EmisorName through 43 to 46 for these four, so IsCancelledSAT
                ' registers at 47.
                fname = "SendToHub"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el CFD ha sido enviado al concentrado (Si se tiene configurado)"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                i += 1
                ' codeProject and SendToHub are among the columns of the V3 index, which is one
                ' reason they are added here even though they are never registered with the
                ' template.
                fname = "codeProject"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Indica la clave del proyecto del cual fue importado por medio de la configuración del Concentrador."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                i += 1
                fname = "Moneda"
                fdecl = String.Format("[{0}] nvarchar(50)", fname)
                fdesc = "Indica el nombre de la moneda con la que se va a pagar el comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                i += 1
                fname = "Paridad"
                fdecl = String.Format("[{0}] float", fname)
                fdesc = "Valor de la moneda con que se paga el comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                i += 1
                fname = "IsCancelledSAT"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el CFDi ha sido cancelado en el SAT."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' The SAT cancellation flag and its date below follow the same bit-with-default
                ' and datetime pattern as IsCancelled and CancelledOn.
                CheckFieldinTemplate(i, FieldType.SINO, fname, idbook, fdesc, 0)
                i += 1
                fname = "CancelledOnSAT"
                fdecl = "[" & fname & "] datetime "
                fdesc = "Indica la fecha de cancelación del CFDi."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Fecha, fname, idbook, fdesc, 0)
                i += 1
                fname = "ClaveCliente"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Indica la clave interna del Cliente al que se le genera este comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "IsInZalrevik"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si la factura se envio a zalrevik"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "IsValid"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el comprobante es valido"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 50)
                i += 1
                fname = "IsCancelledInZalrevik"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el comprobante esta cancelado en zalrevik"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 50)
                i += 1
                fname = "Departamento"
                fdecl = "[" & fname & "] nvarchar(50)"
                fdesc = "Indica la clave interna del Departamento al que se le genera este comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "PDFFile"
                fdecl = "[" & fname & "] nvarchar(2000)"
                fdesc = "Se guarda el pdf Generado al ser enviado por correo la primera vez"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 2000)
                i += 1
                fname = "AcuseCancelado"
                ' AcuseCancelado uses text or nvarchar(MAX) and is registered with size 4000;
                ' TotalEnLetras, CertificadoSAT, TimbreDigital and ValInterna below follow the
                ' same pattern.
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Guarda el Acuse de Cancelación"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)

                i += 1
                fname = "PSECFDI"
                ' PSECFDI is stored as float and registered as a number.
                fdecl = "[" & fname & "] float"
                fdesc = "Guarda el PAC con que se timbró"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)

                i += 1
                fname = "TotalEnLetras"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representa el total del comprobante expresado en letras."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)
                i += 1
                fname = "CertificadoSAT"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representa el Certificado SAT."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)

                i += 1
                fname = "TimbreDigital"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representa el timbre digital."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)

                i += 1
                fname = "ValInterna"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representa validacion interna en validanet"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)

                i += 1
                ' Both branches declare datetime, so this column has the same type on any server
                ' version; EstatusSAT below also has identical branches.
                fname = "FechaActualizacionSAT"
                If islowerthan Then
                    fdecl = String.Format("[{0}] datetime", fname)
                Else
                    fdecl = String.Format("[{0}] datetime", fname)
                End If
                fdesc = "Representa la ultima fecha que se actualizo el estatus contra el SAT."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Fecha, fname, idbook, fdesc, 400)

                i += 1
                fname = "EstatusSAT"
                If islowerthan Then
                    fdecl = String.Format("[{0}] nvarchar(50)", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(50)", fname)
                End If
                fdesc = "Representa el estatus contra el SAT."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' EstatusSAT is the only column registered with the Clave field type.
                CheckFieldinTemplate(i, FieldType.Clave, fname, idbook, fdesc, 50)
                i += 1
                fname = "Listanegra"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representa estatus lista negra en validanet"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 4000)

                i += 1
                fname = "EstatusRelacion"
                fdecl = "[" & fname & "] bit default(0)"
                fdesc = "Indica si el comprobante esta Relacionado con algun documento"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 50)
                i += 1
                fname = "Sucursal"
                ' On newer servers Sucursal is nvarchar(200) and LugarExpedicion below is
                ' nvarchar(500), not nvarchar(MAX); on older ones both fall back to text.
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(200)", fname)
                End If
                fdesc = "Indica la sucursal del comprobante"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "LugarExpedicion"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(500)", fname)
                End If
                fdesc = "Indica el lugar de expedioción del comprobante"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If

                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 50)

                i += 1
                fname = "EstadoPagado"
                fdecl = "[" & fname & "] int"
                fdesc = "Estatus del comprobante pagado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)

                i += 1
                fname = "EstatusCancelacion"
                fdecl = "[" & fname & "] int"
                fdesc = "Estatus de cancelación del comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)

                i += 1
                fname = "PSECFDICAN"
                fdecl = "[" & fname & "] int"
                fdesc = "PAC con el que fue cancelaco el comprobante."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)

                i += 1
                fname = "FolioCancelacion"
                fdecl = "[" & fname & "] int"
                fdesc = "Numero de folio consumido al cancelar un comprobante"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "IDCliente"
                fdecl = "[" & fname & "] int"
                fdesc = "Folio del cliente."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "AgrupacionId"
                fdecl = "[" & fname & "] int"
                fdesc = "Id de la agrupación."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "OpearationIdRefacturado"
                fdecl = "[" & fname & "] int"
                fdesc = "Id cfdi refacturado."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "EsCancelable"
                fdecl = "[" & fname & "] int"
                fdesc = "Indica si el comprobante es cancelable y de que forma."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "PeriodicidadSAT"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Representa la periodicidad del SAT."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                ' PeriodicidadSAT, Meses, Exportacion and FacAtrAdquirente are registered with
                ' size 0 even though they are text columns.
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 0)
                i += 1
                fname = "Meses"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Meses."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 0)
                i += 1
                fname = "Anio"
                fdecl = "[" & fname & "] int"
                fdesc = "Año."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Numero, fname, idbook, fdesc, 0)
                i += 1
                fname = "Exportacion"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "Exportación."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 0)
                i += 1
                fname = "FacAtrAdquirente"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "FactAtrAdquirente."
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, ", " & fdecl)
                End If
                CheckFieldinTemplate(i, FieldType.Texto, fname, idbook, fdesc, 0)
                i += 1
                ' MotivoSAT and FolioSustitucion, the last two columns, are column-only. They join
                ' FieldDecls with a bare comma, which SQL Server accepts just as it accepts a
                ' comma followed by a space.
                fname = "MotivoSAT"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "MotivoCancelacion"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, "," & fdecl)
                End If
                i += 1
                fname = "FolioSustitucion"
                If islowerthan Then
                    fdecl = String.Format("[{0}] text", fname)
                Else
                    fdecl = String.Format("[{0}] nvarchar(MAX)", fname)
                End If
                fdesc = "FolioSustitucion"
                If (Not dtsch.Columns.Contains(fname)) Then
                    FieldDecls &= IIf(FieldDecls.Trim = "", fdecl, "," & fdecl)
                End If

                Dim dao As CLS_MAESTRA
                ' A separate CLS_MAESTRA on the same connection string resolves this book's
                ' physical header table name. TableName is inserted unbracketed into the ALTER
                ' statements and bracketed in the index statements.
                dao = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                Dim TableName As String = dao.GetHeaderTableName(BookName)
                ' All missing columns go into one ALTER TABLE ... ADD statement. If any
                ' declaration is rejected, the whole statement fails, no column is added, and the
                ' exception leaves through the outer Catch before any index work.
                If (FieldDecls.Trim <> "") Then
                    ' Example: for a table named T with only UUID missing, the statement is "alter
                    ' table T add [UUID] nvarchar(500)".
                    query = String.Format("alter table {0} add {1}", TableName, FieldDecls)
                    sqlhelper.ExecuteNonQuery(query, ConnectionString, 9999)
                End If

                Dim sb As New StringBuilder()
                'Validar los campos
                If (dtsch.Columns.Contains("Email")) Then
                    sb = New StringBuilder()
                    ' Runs only when Email was present in the entry snapshot. INFORMATION_SCHEMA
                    ' reports -1 as the length of MAX columns, so the > 0 test leaves those alone.
                    ' A varchar(120) column matches because 120 < 500 and is altered; a column
                    ' already 500 or wider is not touched.
                    sb.AppendLine(String.Format("if exists(select column_name from information_schema.columns where table_name = '{0}' and column_name = 'Email' and character_Maximum_length < 500 and character_Maximum_length > 0)", TableName))
                    ' The IF in the previous line governs only this statement. The change also
                    ' turns the type to nvarchar, but a varchar(500) column fails the < 500 test
                    ' and keeps its type.
                    sb.AppendLine(String.Format("alter table {0} alter column email nvarchar(500)", TableName))
                    sqlhelper.ExecuteNonQuery(sb.ToString(), ConnectionString, 9999)
                End If

                ' Two-level test. The snapshot first rules out a FolioNumber already mapped to
                ' String, which saves a round trip. The SQL then checks INFORMATION_SCHEMA again
                ' and proceeds only when data_type is not nvarchar. A varchar FolioNumber maps to
                ' String and is skipped at the first level.
                If (dtsch.Columns.Contains("FolioNumber") AndAlso (Not GetType(String).Equals(dtsch.Columns("FolioNumber").DataType))) Then
                    ' SQL Server refuses ALTER COLUMN while an index depends on the column, so the
                    ' three folio indexes that include FolioNumber are dropped first inside the
                    ' same begin...end block. The index statements that follow rebuild them.
                    ' Example: an int FolioNumber holding 1500 becomes the string '1500'.
                    query = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))<>'nvarchar') begin " & _
                                    "     IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_Serie_Folio') drop index {0}.[idx_{0}_Serie_Folio]; " & _
                                    "    IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_Serie_Folio_V2') drop index {0}.[idx_{0}_Serie_Folio_V2]; " & _
                                    "    IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_Serie_Folio_V3') drop index {0}.[idx_{0}_Serie_Folio_V3]; " & _
                                    "    ALTER TABLE {0} ALTER COLUMN {1} nvarchar(50); end", TableName, "FolioNumber")
                    sqlhelper.ExecuteNonQuery(query, ConnectionString, 9999)
                End If
                sb = New StringBuilder()
                ' Index creation runs on every call. Each IF NOT EXISTS guards only the single
                ' create index line after it, so a repeat call creates nothing, and any index
                ' dropped by the conversion above is recreated. sysindexes is searched by name
                ' alone, which works because each name embeds the table name.
                sb.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_Serie_Folio')", TableName))
                sb.AppendLine(String.Format("create index [idx_{0}_Serie_Folio] ON [dbo].[{0}] ([{1}], [{2}])", TableName, "FolioSeries", "FolioNumber"))

                sb.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_Serie_Folio_V2')", TableName))
                ' V2 indexes FolioSeries, FolioNumber, num_doc, InvoiceDate, OperationBookId and
                ' OperationId. num_doc is not among the columns this method adds, so this
                ' statement and V3 depend on the table already having it.
                sb.AppendLine(String.Format("create index [idx_{0}_Serie_Folio_V2] ON [dbo].[{0}] ([{1}], [{2}],[{3}],[{4}],[{5}],[{6}])", TableName, "FolioSeries", "FolioNumber", "num_doc", "InvoiceDate", "OperationBookId", "OperationId", "IsSent"))


                sb.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_Serie_Folio_V3')", TableName))
                ' V3 covers the V2 columns plus IsSent, codeProject and SendToHub, all of which
                ' the ALTER above ensures exist.
                sb.AppendLine(String.Format("create index [idx_{0}_Serie_Folio_V3] ON [dbo].[{0}] ([{1}], [{2}],[{3}],[{4}],[{5}],[{6}],[{7}],[{8}],[{9}])", TableName, "FolioSeries", "FolioNumber", "num_doc", "InvoiceDate", "OperationBookId", "OperationId", "IsSent", "codeProject", "SendToHub"))

                ' The three guarded creates go to the server as one batch, and a failure in any of
                ' them propagates through the outer Catch.
                sqlhelper.ExecuteNonQuery(sb.ToString(), ConnectionString, 9999)
            End If
        Catch ex As Exception
            ' Every error except the version lookup reaches the caller. Nothing is rolled back, so
            ' an ALTER that succeeded stays in place even when a later Email, FolioNumber or index
            ' step fails.
            Throw ex
        End Try
    End Function

End Class
