' Imports invoice and payment interface files from the configured input folder. ImportDocuments
' reads each pipe-delimited .txt file into one invoice object, choosing the properties to fill by
' each line's first field. It archives the text file and any same-named .xml in a dated folder and
' then calls Insert. When the folder holds no .txt file, it reads .pag files of H payment headers
' and D related documents instead and passes them to InsertPago. GetStringValue and
' GetDecimalValue fetch single fields and throw on a short line or a non-numeric value; a file
' that fails is moved aside, mailed and reported, and the loop continues with the next.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Namespace DataLayer.Interfaces
Public Class CLS_VeldavikDAO
    Inherits CLS_GenericSQLInterfaseDAO

#Region "Constructors"
    ''' <summary>
    ''' Both constructors only forward to the base class; the second hands the connection string
    ''' through unchanged.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Exceptions outside the per-file handlers are mailed and reported as a message. A missing
    ''' configuration or an empty InputDirectory makes the method return without doing anything.
    ''' </summary>
    Public Sub ImportDocuments()

        Try
            If gSystemConfig IsNot Nothing Then

                Dim objConfigBL As New CLS_ConfiguracionBAL
                Dim objConfig As New CLS_ConfiguracionInfo
                ' The interface configuration decides, for both invoices and payments, whether the
                ' issuer RFC comes from the file (MultiEmpresa) or from the company record.
                objConfig = objConfigBL.LoadConfiguracionInterfase

                If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then

                    ' Path is shared by both branches and by every file in the loop, and the error
                    ' handlers read whatever value it last received.
                    Dim Path As String = String.Empty
                    ' Folio is cleared at the start of each file, so a file that fails before its
                    ' COMPROBANTE line is filed under an empty folio.
                    Dim Folio As Object = String.Empty
                    Dim ArchivoTemp As Object = String.Empty
                    ' Directory.GetFiles with a three-letter extension pattern also returns names
                    ' such as a.txtx, which is why each file's extension is compared exactly again
                    ' below. The .pag branch further down runs only when this search finds no .txt
                    ' file at all, so payment files wait until a run whose text queue is empty.
                    Dim aFiles() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                    If aFiles IsNot Nothing AndAlso aFiles.Length > 0 Then
                        ' Each file is handled inside its own Try, so one bad file is moved aside
                        ' and reported while the loop continues with the next.
                        For Each sFile In aFiles
                            Dim fInfo As New FileInfo(sFile)
                            ' Declared outside the Try so the error branch can close a reader left
                            ' open by a failure while reading.
                            Dim sR As StreamReader = Nothing
                            Folio = String.Empty
                            ' Computed outside the Try so the error branch can still look for the
                            ' companion XML, which has the same folder and base name with the
                            ' extension swapped for .xml.
                            Dim ArchivoXML As String = Replace(fInfo.FullName, fInfo.Extension, ".xml")
                            Try

                                If String.Compare(fInfo.Extension, ".txt", True) = 0 Then

                                    Dim Archivo As String = fInfo.FullName
                                    Dim objDetalle As New CLS_OperacionDetalleInfo
                                    ' ArchivoTemp keeps this file's full path for the error
                                    ' branch, which takes the name of the file to move from it.
                                    ArchivoTemp = Archivo

                                    If File.Exists(Archivo) Then

                                        ' Read with Encoding.Default, the platform's default
                                        ' encoding, so a file saved in another encoding may have
                                        ' its accented characters misread.
                                        sR = New StreamReader(Archivo, System.Text.Encoding.Default)

                                        If sR IsNot Nothing Then

                                            Dim aDatos() As String
                                            Dim sLine = String.Empty
                                            Dim sDatos = String.Empty
                                            ' Counts CFDI_RELACIONADO lines so that only the first
                                            ' UUID is written without a leading comma; it is
                                            ' reused later as the separator counter for the
                                            ' related amounts.
                                            Dim iRelacionados As Decimal = 1
                                            ' One invoice object per file: every record line
                                            ' writes into this same instance, so a later line of a
                                            ' given type overwrites what an earlier line of that
                                            ' type set.
                                            Dim oFT As New CLS_InterfaseGenericOperationInfo

                                            While Not sR.EndOfStream

                                                sLine = sR.ReadLine
                                                ' Fields are zero-based after the split. A line with
                                                ' fewer fields than the highest index its case reads
                                                ' makes GetStringValue or GetDecimalValue throw,
                                                ' failing the whole file. A blank line yields one
                                                ' empty field, matches no case and is skipped, as
                                                ' are unknown record types.
                                                aDatos = sLine.Split("|")

                                                With oFT

                                                    Select Case GetStringValue(aDatos, 0)

                                                        ' A COMPROBANTE line reads up to index 22, so it
                                                        ' needs at least 23 fields; indexes 14 and 20 are
                                                        ' not read.
                                                        Case "COMPROBANTE" 'COMPROBANTE
                                                            .Sucursal.Id = 1
                                                            ' If evaluates only the chosen branch, so in
                                                            ' MultiEmpresa mode field 1 is used and no company
                                                            ' lookup is made. An EMISOR line after this one
                                                            ' replaces the value whatever the mode.
                                                            .RfcEmisor = If(objConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(aDatos, 1), GetCompanyEmisorRfc())
                                                            .FolioSerie = GetStringValue(aDatos, 2)
                                                            ' Folio names the archive and error folders built
                                                            ' after reading, so it has to be known before the
                                                            ' file is moved.
                                                            Folio = GetStringValue(aDatos, 2) 'NumeroFactura
                                                            '******************
                                                            .Receptor.Rfc = GetStringValue(aDatos, 3)
                                                            .Version = GetStringValue(aDatos, 4)
                                                            .FormaPago = GetStringValue(aDatos, 5)
                                                            .CondicionesPago = GetStringValue(aDatos, 6)
                                                            .Subtotal = GetDecimalValue(aDatos, 7)
                                                            .ExtraNumerico1 = GetDecimalValue(aDatos, 8)
                                                            .DescuentoImporte = GetDecimalValue(aDatos, 9)
                                                            .TotalImporte = GetDecimalValue(aDatos, 10)
                                                            .MetodoPago = GetStringValue(aDatos, 11)
                                                            .NumeroOrden = GetStringValue(aDatos, 12)
                                                            .NumeroRemision = GetStringValue(aDatos, 13)
                                                            '**************************
                                                            .Receptor.ClaveCliente = GetStringValue(aDatos, 15)
                                                            .Moneda = GetStringValue(aDatos, 16)
                                                            ' An empty field gives a parity of 0. Because the
                                                            ' related amounts built after reading are multiplied
                                                            ' by Paridad, each of them then comes out as 0.
                                                            .Paridad = IIf(GetStringValue(aDatos, 17) = "", 0, GetStringValue(aDatos, 17))
                                                            .Observaciones1 = GetStringValue(aDatos, 18)
                                                            .NumeroControl = GetStringValue(aDatos, 19)
                                                            '******************
                                                            .TipoComprobante.Descripcion = If(GetStringValue(aDatos, 21) = "I", "F", "CR") 'Valor por Default (Factura)
                                                            .Confirmacion = GetDecimalValue(aDatos, 22)
                                                            .FacturakFileNameTXT = fInfo.Name
                                                            ' FolioNumber copies the control number from field
                                                            ' 19, not the folio from field 2.
                                                            .FolioNumber = .NumeroControl

                                                        Case "CFDI_RELACION"
                                                            .TipoRelacionCFDIRelacionado = GetStringValue(aDatos, 1)

                                                        Case "CFDI_RELACIONADO"
                                                            ' UUIDs are joined with commas in file order, so
                                                            ' lines carrying A then B give "A,B". The &= appends
                                                            ' to whatever UUIDCFDIRelacionado already holds.
                                                            .UUIDCFDIRelacionado &= String.Format("{0}{1}", If(iRelacionados > 1, ",", ""), GetStringValue(aDatos, 1))
                                                            iRelacionados += 1

                                                        Case "EMISOR" 'EMISOR
                                                            ' Overrides the issuer RFC set from COMPROBANTE when
                                                            ' this line comes later in the file, regardless of
                                                            ' the MultiEmpresa setting.
                                                            .RfcEmisor = GetStringValue(aDatos, 1)

                                                        Case "RECEPTOR" 'RECEPTOR
                                                            ' Replaces the receiver RFC taken from COMPROBANTE
                                                            ' field 3 when this line follows it. The line needs
                                                            ' 17 fields, and index 4 is not read.
                                                            .Receptor.Rfc = GetStringValue(aDatos, 1)
                                                            .Receptor.RazonSocial = GetStringValue(aDatos, 2)
                                                            .Receptor.ResidenciaFiscal = GetStringValue(aDatos, 3)
                                                            .UsoCFDI = GetStringValue(aDatos, 5)
                                                            .Receptor.DomicilioFical.Calle = GetStringValue(aDatos, 6)
                                                            .Receptor.DomicilioFical.noExterior = GetStringValue(aDatos, 7)
                                                            .Receptor.DomicilioFical.noInterior = GetStringValue(aDatos, 8)
                                                            .Receptor.DomicilioFical.Colonia = GetStringValue(aDatos, 9)
                                                            .Receptor.DomicilioFical.Localidad = GetStringValue(aDatos, 10)
                                                            .Receptor.DomicilioFical.Referencia = GetStringValue(aDatos, 11)
                                                            .Receptor.DomicilioFical.Municipio = GetStringValue(aDatos, 12)
                                                            .Receptor.DomicilioFical.Estado = GetStringValue(aDatos, 13)
                                                            .Receptor.DomicilioFical.Pais = GetStringValue(aDatos, 14)
                                                            .Receptor.DomicilioFical.CodigoPostal = GetStringValue(aDatos, 15)
                                                            .Receptor.Email = GetStringValue(aDatos, 16)

                                                        ' CONCEPTO only fills objDetalle; the concept
                                                        ' reaches oFT.Detalle only when a
                                                        ' CONCEPTO_IMPUESTO_TRASLADO line follows. A second
                                                        ' CONCEPTO before that overwrites the first one's
                                                        ' fields.
                                                        Case "CONCEPTO" 'CONCEPTO  
                                                            With objDetalle
                                                                ' Convert.ToInt32 on a Decimal rounds half to even,
                                                                ' so 2.5 becomes 2 and 3.5 becomes 4.
                                                                .Id = Convert.ToInt32(GetDecimalValue(aDatos, 1))
                                                                .ClaveProdServ = GetStringValue(aDatos, 2)
                                                                .Identificacion = GetStringValue(aDatos, 3)
                                                                .Cantidad = GetStringValue(aDatos, 4)
                                                                .ClaveUnidad = GetStringValue(aDatos, 5)
                                                                ' A numeric unit text such as "1" is replaced by "NO
                                                                ' APLICA"; any non-numeric text is kept as it
                                                                ' stands.
                                                                .Unidades = If(IsNumeric(GetStringValue(aDatos, 6)), "NO APLICA", GetStringValue(aDatos, 6))
                                                                .Descripcion = GetStringValue(aDatos, 7)
                                                                .ValorUnitario = GetDecimalValue(aDatos, 8)
                                                                .Importe = GetDecimalValue(aDatos, 9)
                                                                .DescuentoImporte = GetDecimalValue(aDatos, 10)
                                                                .Pedimento = GetStringValue(aDatos, 11)
                                                            End With

                                                        Case "CONCEPTO_IMPUESTO_TRASLADO" 'CONCEPTO_IMPUESTO_TRASLADO
                                                            With objDetalle
                                                                .TipoIVATrasladado = GetStringValue(aDatos, 3)
                                                                ' Rates given as a fraction are scaled to percent,
                                                                ' so 0.16 becomes 16 while 16 stays 16. A rate of 0
                                                                ' also stays 0.
                                                                .IvaPorciento = If(GetDecimalValue(aDatos, 5) < 1, GetDecimalValue(aDatos, 5) * 100, GetDecimalValue(aDatos, 5))
                                                                .IvaImporte = GetDecimalValue(aDatos, 6)
                                                            End With
                                                            ' The finished concept is added and objDetalle is
                                                            ' pointed at a fresh object, so the next CONCEPTO
                                                            ' does not alter the one just stored.
                                                            oFT.Detalle.Add(objDetalle)
                                                            objDetalle = New CLS_OperacionDetalleInfo

                                                        ' IMPUESTOS, TRASLADOS, BANCOS, DPP and
                                                        ' INFO_ADICIONAL write directly on oFT. The
                                                        ' free-text slots are spread across them: BANCOS
                                                        ' fills Observaciones11, 12 and 16 to 24, DPP fills
                                                        ' 13 and 14, and INFO_ADICIONAL fills 15 and 2 to
                                                        ' 10, skipping its own fields 2 to 4.
                                                        Case "IMPUESTOS" 'IMPUESTOS
                                                            .ImpLocRetenidoImporte = GetDecimalValue(aDatos, 1)
                                                            .ImpLocTrasladoImporte = GetDecimalValue(aDatos, 2)

                                                        Case "TRASLADOS" 'TRASLADOS
                                                            ' Fields 1 and 2 of a TRASLADOS line are not read;
                                                            ' the rate comes from index 3 and the total from
                                                            ' index 4.
                                                            .TasaIva = GetDecimalValue(aDatos, 3)
                                                            .TotalIva = GetDecimalValue(aDatos, 4)

                                                        Case "BANCOS" 'BANCOS
                                                            .Observaciones11 = GetStringValue(aDatos, 1)
                                                            .Observaciones12 = GetStringValue(aDatos, 2)
                                                            .Observaciones16 = GetStringValue(aDatos, 3)
                                                            .Observaciones17 = GetStringValue(aDatos, 4)
                                                            .Observaciones18 = GetStringValue(aDatos, 5)
                                                            .Observaciones19 = GetStringValue(aDatos, 6)
                                                            .Observaciones20 = GetStringValue(aDatos, 7)
                                                            .Observaciones21 = GetStringValue(aDatos, 8)
                                                            .Observaciones22 = GetStringValue(aDatos, 9)
                                                            .Observaciones23 = GetStringValue(aDatos, 10)
                                                            .Observaciones24 = GetStringValue(aDatos, 11)

                                                        Case "DPP" 'DPP
                                                            .Observaciones13 = GetStringValue(aDatos, 1)
                                                            .Observaciones14 = GetStringValue(aDatos, 2)

                                                        Case "INFO_ADICIONAL" 'INFO_ADICIONAL
                                                            .Observaciones15 = GetStringValue(aDatos, 1)

                                                            .Observaciones2 = GetStringValue(aDatos, 5)
                                                            .Observaciones3 = GetStringValue(aDatos, 6)
                                                            .Observaciones4 = GetStringValue(aDatos, 7)
                                                            .Observaciones5 = GetStringValue(aDatos, 8)
                                                            .Observaciones6 = GetStringValue(aDatos, 9)
                                                            .Observaciones7 = GetStringValue(aDatos, 10)
                                                            .Observaciones8 = GetStringValue(aDatos, 11)
                                                            .Observaciones9 = GetStringValue(aDatos, 12)
                                                            .Observaciones10 = GetStringValue(aDatos, 13)


                                                        Case "IS_EDITABLE"
                                                            ' Only "1" marks the document editable; any other
                                                            ' value, empty included, stores 0.
                                                            .esEditable = If(GetStringValue(aDatos, 1) = "1", 1, 0)

                                                    End Select
                                                End With

                                            End While

                                            sR.Close()

                                            ' The archive folder is the input folder as returned
                                            ' by mod_path_, then _yyyyMM, then _ddMM, then an
                                            ' underscore plus the folio, using the current month
                                            ' and day; folio A123 ends in \_A123. It is built only
                                            ' after all lines are read because the folio comes
                                            ' from the COMPROBANTE line, and with no such line the
                                            ' last segment is just "_".
                                            Path = String.Format("{0}{1}\{2}\_{3}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Format(Now, "_ddMM"), Folio)
                                            If Not System.IO.Directory.Exists(Path) Then System.IO.Directory.CreateDirectory(Path)

                                            ' Replace swaps the extension text for ".txt", so an
                                            ' upper-case .TXT file is archived as name.txt.
                                            Dim ArchivoNuevo As String = System.IO.Path.Combine(Path, Replace(fInfo.Name, fInfo.Extension, ".txt"))
                                            ' An earlier file of the same name in this folder is
                                            ' deleted first, because File.Move throws when the
                                            ' destination already exists.
                                            If File.Exists(ArchivoNuevo) Then File.Delete(ArchivoNuevo)
                                            File.Move(Archivo, ArchivoNuevo)

                                            ' For relation type "01", each concept contributes
                                            ' (Importe + IvaImporte) * Paridad, joined with ", ".
                                            ' Concepts of 100 + 16 and 50 + 8 at parity 1 give
                                            ' "116, 58".
                                            If oFT.TipoRelacionCFDIRelacionado = "01" Then
                                                iRelacionados = 1
                                                For Each detail In oFT.Detalle
                                                    oFT.MontoCFDisRelacionados &= String.Format("{0}{1}", If(iRelacionados > 1, ", ", ""), (detail.Importe + detail.IvaImporte) * oFT.Paridad)
                                                    iRelacionados += 1
                                                Next
                                            End If

                                            ' The companion XML is optional. When present, its
                                            ' text is stored in EDICPXML and the file is archived
                                            ' beside the text file, replacing any older copy.
                                            If File.Exists(ArchivoXML) Then
                                                oFT.EDICPXML = File.ReadAllText(ArchivoXML)
                                                Dim ArchivoNuevoXML As String = System.IO.Path.Combine(Path, System.IO.Path.GetFileName(ArchivoXML))
                                                If File.Exists(ArchivoNuevoXML) Then File.Delete(ArchivoNuevoXML)
                                                File.Move(ArchivoXML, ArchivoNuevoXML)
                                            End If

                                            ' Insert runs after both files are already archived.
                                            ' If it throws, the error branch finds the text file
                                            ' in the archive folder rather than in the input
                                            ' folder and moves it from there.
                                            Insert(oFT)

                                        End If

                                    End If
                                End If

                            Catch ex As Exception

                                ' The reader is still open only when the failure happened while
                                ' reading; closing it releases the file before it is moved to the
                                ' error folder.
                                If sR IsNot Nothing Then

                                    sR.Close()
                                    sR.Dispose()

                                End If

                                ' Mensaje starts with the file name and the exception text; any
                                ' move error below is appended to it before it is reported.
                                Dim Mensaje As String = "ErrorImportacion:" & fInfo.Name & ":" & ex.Message
                                ex = New CoreException(ex.Message, Mensaje)

                                ' Rebuilt with a trailing separator, this names the archive folder
                                ' the file would have reached, so Path & NombreXML is the archived
                                ' text file.
                                Path = String.Format("{0}{1}\{2}\_{3}\", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Format(Now, "_ddMM"), Folio)

                                ' Error files go to error\_ddMM\_folio under the input folder,
                                ' grouped by day and month only, with no year-month level.
                                Dim pathError = String.Format("{0}error\{1}\_{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_ddMM"), Folio)
                                Try
                                If Not Directory.Exists(pathError) Then Directory.CreateDirectory(pathError)
                                ' NombreXML holds the text file's name taken from ArchivoTemp, not
                                ' the XML's name.
                                Dim NombreXML As String = System.IO.Path.GetFileName(ArchivoTemp)
                                ' If the text file never left the input folder because the failure
                                ' came before the archive move, the move source switches to the
                                ' input folder.
                                If File.Exists(String.Format("{0}{1}", mod_path_(gSystemConfig.InputDirectory), NombreXML)) Then Path = mod_path_(gSystemConfig.InputDirectory)
                                If File.Exists(String.Format("{0}{1}", mod_path_(pathError), NombreXML)) Then File.Delete(String.Format("{0}{1}", mod_path_(pathError), NombreXML))
                                ' An exception thrown while moving files here is caught per file and
                                ' added to the message, so the remaining files are still processed.
                                File.Move(Path & NombreXML, String.Format("{0}{1}", mod_path_(pathError), NombreXML))
                                ' An XML still in the input folder is moved from there, one already
                                ' archived next to the text file from the archive folder.
                                Dim ArchivadoXML As String = System.IO.Path.Combine(Path, System.IO.Path.GetFileName(ArchivoXML))
                                If Not File.Exists(ArchivoXML) AndAlso File.Exists(ArchivadoXML) Then ArchivoXML = ArchivadoXML
                                If File.Exists(ArchivoXML) Then
                                    Dim ArchivoError As String = System.IO.Path.Combine(pathError, System.IO.Path.GetFileName(ArchivoXML))
                                    ' Any previous copy in the error folder is deleted so that the
                                    ' move can go ahead.
                                    If File.Exists(ArchivoError) Then File.Delete(ArchivoError)
                                    If Not File.Exists(ArchivoError) Then
                                        File.Move(ArchivoXML, ArchivoError)
                                    End If
                                End If
                                Catch exMover As Exception
                                    Mensaje &= ":" & exMover.Message
                                End Try
                                ' The mail subject carries only the file name; the detailed
                                ' Mensaje goes to SetNewMensaje.
                                CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fInfo.Name, "")
                                SetNewMensaje(Mensaje)
                            End Try

                        Next

                        ' Archivos *.pag: METODO PARA IMPORTAR COMPLEMENTOS DE PAGO
                    Else
                        ' Payment files follow a header/detail layout: an H line starts a payment,
                        ' and the D lines after it are its related documents.
                        Dim aFiles0() As String = Directory.GetFiles(gSystemConfig.InputDirectory, "*.pag")
                        Dim oDAO As New CLS_RecepcionPagosDAO

                        If aFiles0 IsNot Nothing AndAlso aFiles0.Length > 0 Then
                            For Each sFile In aFiles0
                                ' iLineNumber counts the H headers read so far, not text lines, so
                                ' oLPagos(iLineNumber - 1) is always the latest header.
                                Dim iLineNumber As Integer = 0
                                Dim fInfo As New FileInfo(sFile)
                                Dim sr As StreamReader = Nothing
                                Try
                                    ' Exact extension check, for the same reason as in the .txt
                                    ' loop.
                                    If String.Compare(fInfo.Extension, ".pag", True) = 0 Then
                                        Dim Archivo As String = fInfo.FullName
                                        If File.Exists(Archivo) Then
                                            sr = New StreamReader(Archivo, System.Text.Encoding.Default)
                                            ' Payments are collected in file order and inserted
                                            ' together once the whole file has been read, so one
                                            ' bad line rejects every payment in the file.
                                            Dim oLPagos As New List(Of CLS_InterphasePago)
                                            Dim oLRelacionados As New List(Of CLS_InterphaseDoctoRelacionado)
                                            Dim sLine As String = String.Empty
                                            While Not sr.EndOfStream
                                                sLine = sr.ReadLine
                                                Dim aDatos() As String = Split(sLine, "|")
                                                ' Whitespace-only lines are skipped, but the
                                                ' end-of-file check below still runs for them.
                                                If aDatos IsNot Nothing AndAlso sLine.Trim <> String.Empty Then
                                                    Dim oIP As New CLS_InterphasePago
                                                    With oIP
                                                        If aDatos(0) = "H" Then
                                                            ' When a new header arrives, the documents gathered
                                                            ' since the previous header are attached to that
                                                            ' header and a new list is started. If the previous
                                                            ' header gathered none, the file is rejected, so
                                                            ' every header but the last needs at least one D
                                                            ' line. On the first header iLineNumber is 0, so any
                                                            ' D lines that came before it are kept and end up on
                                                            ' the first payment.
                                                            If iLineNumber >= 1 AndAlso Not (oLRelacionados.Count < 1) Then
                                                                oLPagos(iLineNumber - 1).Documentos = oLRelacionados
                                                                oLRelacionados = New List(Of CLS_InterphaseDoctoRelacionado)
                                                            ElseIf iLineNumber >= 1 And oLRelacionados.Count = 0 Then
                                                                Throw New Exception("Error de formato.")
                                                            End If
                                                            ' An H line reads fields up to index 47 and so needs
                                                            ' at least 48 of them; a shorter line fails the
                                                            ' file.
                                                            .Version = GetStringValue(aDatos, 1)
                                                            ' NoDeControl is mandatory: an empty field throws
                                                            ' and fails the whole file.
                                                            If (GetStringValue(aDatos, 2)) <> "" Then
                                                                .NoDeControl = GetStringValue(aDatos, 2)
                                                            Else
                                                                Throw New Exception("El campo (NoDeControl) es obligatorio")
                                                            End If
                                                            .CuentaPago = GetStringValue(aDatos, 3)
                                                            ' Unlike If, IIf evaluates both arguments, so the
                                                            ' company RFC is looked up even in MultiEmpresa
                                                            ' mode, and field 4 must exist even when it is not
                                                            ' used.
                                                            .EmisorRFC = IIf(objConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.MultiEmpresa, GetStringValue(aDatos, 4), GetCompanyEmisorRfc())
                                                            .RFC = GetStringValue(aDatos, 5)
                                                            .RazonSocial = GetStringValue(aDatos, 6)
                                                            .ReceptorEmail = GetStringValue(aDatos, 7)
                                                            .FechaPago = GetStringValue(aDatos, 8)
                                                            .FormaDePagoP = GetStringValue(aDatos, 9)
                                                            .MonedaP = GetStringValue(aDatos, 10)
                                                            .TipoCambioP = GetDecimalValue(aDatos, 11)
                                                            ' IdSucursal is rounded half to even by
                                                            ' Convert.ToInt32, as are the Extranumerico fields
                                                            ' below, so 1.5 gives 2 and 2.5 also gives 2.
                                                            .IdSucursal = Convert.ToInt32(GetDecimalValue(aDatos, 12))

                                                            .NumOperacion = GetStringValue(aDatos, 13)
                                                            .RfcEmisorCtaOrd = GetStringValue(aDatos, 14)
                                                            .NomBancoOrdExt = GetStringValue(aDatos, 15)
                                                            .CtaOrdenante = GetStringValue(aDatos, 16)
                                                            .RfcEmisorCtaBen = GetStringValue(aDatos, 17)
                                                            .CtaBeneficiario = GetStringValue(aDatos, 18)
                                                            .TipoCadPago = GetStringValue(aDatos, 19)
                                                            .CertPago = GetStringValue(aDatos, 20)
                                                            .CadPago = GetStringValue(aDatos, 21)
                                                            .SelloPago = GetStringValue(aDatos, 22)
                                                            .Monto = GetDecimalValue(aDatos, 23)

                                                            .FacturakFileNameTXT = fInfo.Name
                                                            .Estatus = GetStringValue(aDatos, 24)

                                                            .Observaciones = GetStringValue(aDatos, 25)
                                                            .Observaciones2 = GetStringValue(aDatos, 26)
                                                            .Observaciones3 = GetStringValue(aDatos, 27)
                                                            .Observaciones4 = GetStringValue(aDatos, 28)
                                                            .Observaciones5 = GetStringValue(aDatos, 29)
                                                            .Observaciones6 = GetStringValue(aDatos, 30)
                                                            .Observaciones7 = GetStringValue(aDatos, 31)
                                                            .Observaciones8 = GetStringValue(aDatos, 32)
                                                            .Observaciones9 = GetStringValue(aDatos, 33)
                                                            .Observaciones10 = GetStringValue(aDatos, 34)

                                                            .Extranumerico = Convert.ToInt32(GetDecimalValue(aDatos, 35))
                                                            .Extranumerico2 = Convert.ToInt32(GetDecimalValue(aDatos, 36))
                                                            .Extranumerico3 = Convert.ToInt32(GetDecimalValue(aDatos, 37))
                                                            .Extranumerico4 = Convert.ToInt32(GetDecimalValue(aDatos, 38))
                                                            .Extranumerico5 = Convert.ToInt32(GetDecimalValue(aDatos, 39))
                                                            .Extranumerico6 = Convert.ToInt32(GetDecimalValue(aDatos, 40))
                                                            .Extranumerico7 = Convert.ToInt32(GetDecimalValue(aDatos, 41))
                                                            .Extranumerico8 = Convert.ToInt32(GetDecimalValue(aDatos, 42))
                                                            .Extranumerico9 = Convert.ToInt32(GetDecimalValue(aDatos, 43))
                                                            .Extranumerico10 = Convert.ToInt32(GetDecimalValue(aDatos, 44))


                                                            .ERPProcesado = GetDecimalValue(aDatos, 45)

                                                            .TipoRelacionCFDIRelacionado = GetStringValue(aDatos, 46)
                                                            .UUIDCFDIRelacionado = GetStringValue(aDatos, 47)
                                                            oLPagos.Add(oIP)
                                                            iLineNumber += 1
                                                        Else ' Caso 'D           para el IdDocumento del Complemento de Pago para las cuentas banco.
                                                            Dim oIDR As New CLS_InterphaseDoctoRelacionado
                                                            With oIDR
                                                                ' Lines starting with anything other than H or D are
                                                                ' read but ignored. A D line reads up to index 31,
                                                                ' so it needs at least 32 fields.
                                                                If aDatos(0) = "D" Then
                                                                    .IdDocumento = GetStringValue(aDatos, 1)
                                                                    .NoDeControl = GetStringValue(aDatos, 2)
                                                                    .Serie = GetStringValue(aDatos, 3)
                                                                    .Folio = GetStringValue(aDatos, 4)
                                                                    .MonedaDR = GetStringValue(aDatos, 5)
                                                                    .MetodoDePagoDR = GetStringValue(aDatos, 6)
                                                                    .TipoCambioDR = GetDecimalValue(aDatos, 7)
                                                                    .NumParcialidad = GetDecimalValue(aDatos, 8)
                                                                    .ImpSaldoAnt = GetDecimalValue(aDatos, 9)
                                                                    .ImpPagado = GetDecimalValue(aDatos, 10)
                                                                    .ImpSaldoInsoluto = GetDecimalValue(aDatos, 11)

                                                                    .Observaciones = GetStringValue(aDatos, 12)
                                                                    .Observaciones2 = GetStringValue(aDatos, 13)
                                                                    .Observaciones3 = GetStringValue(aDatos, 14)
                                                                    .Observaciones4 = GetStringValue(aDatos, 15)
                                                                    .Observaciones5 = GetStringValue(aDatos, 16)
                                                                    .Observaciones6 = GetStringValue(aDatos, 17)
                                                                    .Observaciones7 = GetStringValue(aDatos, 18)
                                                                    .Observaciones8 = GetStringValue(aDatos, 19)
                                                                    .Observaciones9 = GetStringValue(aDatos, 20)
                                                                    .Observaciones10 = GetStringValue(aDatos, 21)

                                                                    .Extranumerico = Convert.ToInt32(GetDecimalValue(aDatos, 22))
                                                                    .Extranumerico2 = Convert.ToInt32(GetDecimalValue(aDatos, 23))
                                                                    .Extranumerico3 = Convert.ToInt32(GetDecimalValue(aDatos, 24))
                                                                    .Extranumerico4 = Convert.ToInt32(GetDecimalValue(aDatos, 25))
                                                                    .Extranumerico5 = Convert.ToInt32(GetDecimalValue(aDatos, 26))
                                                                    .Extranumerico6 = Convert.ToInt32(GetDecimalValue(aDatos, 27))
                                                                    .Extranumerico7 = Convert.ToInt32(GetDecimalValue(aDatos, 28))
                                                                    .Extranumerico8 = Convert.ToInt32(GetDecimalValue(aDatos, 29))
                                                                    .Extranumerico9 = Convert.ToInt32(GetDecimalValue(aDatos, 30))
                                                                    .Extranumerico10 = Convert.ToInt32(GetDecimalValue(aDatos, 31))

                                                                    oLRelacionados.Add(oIDR)
                                                                End If
                                                            End With

                                                        End If

                                                    End With
                                                End If
                                                ' After the last line no further header triggers the
                                                ' attach, so the pending documents go to the last
                                                ' header here. A last header with no D lines is not
                                                ' rejected; it simply gets no documents.
                                                If sr.EndOfStream Then
                                                    If iLineNumber >= 1 AndAlso Not (oLRelacionados.Count < 1) Then
                                                        oLPagos(iLineNumber - 1).Documentos = oLRelacionados
                                                        oLRelacionados = New List(Of CLS_InterphaseDoctoRelacionado)
                                                    End If
                                                End If

                                            End While
                                            sr.Close()
                                            sr.Dispose()
                                            ' All payment files share one archive folder per
                                            ' month: the input folder, then _yyyyMM, then PAG,
                                            ' with no day or folio level.
                                            Path = String.Format("{0}{1}\{2}", mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")
                                            If Not System.IO.Directory.Exists(Path) Then System.IO.Directory.CreateDirectory(Path)
                                            Dim ArchivoNuevo As String = System.IO.Path.Combine(Path, fInfo.Name)
                                            ' Same replace-then-move as for text files. The file
                                            ' is archived before InsertPago, so a failure inside
                                            ' InsertPago happens after the file has left the input
                                            ' folder.
                                            If File.Exists(ArchivoNuevo) Then File.Delete(ArchivoNuevo)
                                            File.Move(Archivo, ArchivoNuevo)
                                            ' If the file contained no H line, oLPagos is empty
                                            ' when it is passed.
                                            InsertPago(oLPagos)
                                        End If
                                    End If

                                Catch ex As Exception
                                    If sr IsNot Nothing Then
                                        sr.Close()
                                        sr.Dispose()
                                    End If
                                    Dim Mensaje As String = "ErrorImportacion:" & fInfo.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, Mensaje)
                                    ' Path is this file's PAG folder only if the failure came
                                    ' after it was set. Otherwise it still holds what an earlier
                                    ' .pag file set, or is empty for the first one.
                                    CoreException.CoreException_MoverArchivosImportacion_AErrorPago(fInfo.Name, Path)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fInfo.Name, "")
                                    SetNewMensaje(Mensaje)
                                End Try
                            Next
                        End If ' FIN Metodo para Pagos
                    End If
                End If
            End If
        Catch ex As Exception

            ' This message carries no file name, since no single file is involved.
            Dim MensajeEjecucion As String = "ErrorImportacion:" & ex.Message
            CoreException.CoreException_EnviarCorreoError(MensajeEjecucion, "")
            SetNewMensaje(MensajeEjecucion)

        End Try

    End Sub

    ''' <summary>
    ''' Fixed-position variant: Mid is 1-based, so Position 1 is the first character, and the result
    ''' is trimmed. "ABCDEF" with 2 and 3 gives "BCD", and a Length past the end returns only what
    ''' remains. The check Length &gt; Position rejects Position 6 on a six-character string, and
    ''' Position 0 fails inside Mid. Either error is written to the console and rethrown with a
    ''' method prefix.
    ''' </summary>
    Public Function GetStringValue(ByVal dataString As String, ByVal Position As Integer, ByVal Length As Integer) As String
        Try
            If dataString IsNot Nothing AndAlso dataString.Length > 0 Then
                If dataString.Length > Position Then
                    Return Mid(dataString, Position, Length).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios.")
                End If
            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")
            End If
        Catch ex As Exception
            Dim Mensaje As String = String.Format("CLS_VelrazoDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed field at a zero-based Position. A Nothing or empty array, or a Position
    ''' at or beyond its length, throws. The message is prefixed, written to the console and
    ''' rethrown as a plain Exception, so the original exception type is lost.
    ''' </summary>
    Public Function GetStringValue(ByVal DataArray() As String, ByVal Position As Integer) As String

        Try

            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then

                If DataArray.Length > Position Then
                    Return DataArray(Position).ToString.Trim
                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If

            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")

            End If

        Catch ex As Exception

            Dim Mensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetStringValue: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)

        End Try

    End Function

    ''' <summary>
    ''' Commas are dropped first, so "1,234.50" becomes "1234.50" and yields 1234.5, and a comma
    ''' used as a decimal mark is removed too, so "12,5" reads as 125. An all-blank field yields 0.
    ''' Val returns a Double, which is converted to the Decimal result.
    ''' </summary>
    Public Function GetDecimalValue(ByVal DataArray() As String, ByVal Position As Integer) As Decimal

        Try

            If DataArray IsNot Nothing AndAlso DataArray.Length > 0 Then

                If DataArray.Length > Position Then

                    Dim x = DataArray(Position)
                    If Not String.IsNullOrEmpty(x) Then
                        x = x.Replace(",", "")
                    End If

                    ' Only empty text or a well-formed number is read, by Val with the period as
                    ' decimal mark. So "" gives 0, and "12abc" or "abc" is an error.
                    Dim decParsed As Decimal
                    If String.IsNullOrWhiteSpace(x) OrElse Decimal.TryParse(x, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, decParsed) Then
                        Return Val(x.ToString.Trim)
                    Else
                        Throw New Exception(String.Format("El valor especificado en la posición [{0}] no es numérica.", Position))
                    End If

                Else
                    Throw New Exception("No puede obtenerse este valor debido a que no tiene la cantidad de datos necesarios separados por |")
                End If

            Else
                Throw New Exception("No se cuentan con los datos necesarios para poder obtener el valor.")


            End If

        Catch ex As Exception

            Dim Mensaje As String = String.Format("CLS_GenericSQLInterfaseDAO.GetDecimalValue: {0}", ex.Message)
            Console.WriteLine(Mensaje)
            Throw New Exception(Mensaje)

        End Try

    End Function

    ''' <summary>
    ''' Strips accents by decomposing with FormD, which splits é into e plus a combining mark, then
    ''' removes every character outside a-z, A-Z, digits, space and | _ ; . @ % -. "José Peña" gives
    ''' "Jose Pena", and "Calle #5, Col." gives "Calle 5 Col.". A Nothing input throws at Normalize.
    ''' </summary>
    Public Function Eliminar_Acentos(ByVal Str As String) As String
        Dim str2 As String = Str
        Dim str3 As String
        Dim regex As Object
        str3 = str2.Normalize(System.Text.NormalizationForm.FormD)
        regex = New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9 |_;.@% -]")
        Eliminar_Acentos = regex.Replace(str3, "")
        Return Eliminar_Acentos
    End Function

    ''' <summary>
    ''' Builds a new company business object on the system connection string at each call and
    ''' returns that company's Rfc. Empty is returned when no company info comes back or when
    ''' anything throws.
    ''' </summary>
    Private Function GetCompanyEmisorRfc() As String

        Dim result As String = String.Empty

        Try

            Dim oBAL As New CLS_CompaniaBAL With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}
            Dim oObj As CLS_CompaniaInfo = oBAL.GetCompaniaInfo

            If Not oObj Is Nothing Then
                result = oObj.Rfc
            End If

            Return result

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

#End Region

End Class
End Namespace
