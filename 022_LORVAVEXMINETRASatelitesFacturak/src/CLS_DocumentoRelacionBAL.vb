' Builds the schema and persists the records that link a fiscal voucher (comprobante) to the
' operations whose amounts are applied against it, and derives a credit note from those links.
' Every data call goes through one shared CLS_DocumentoRelacionDAO, whose connection string must
' be set through this class. GetBookStructure describes the storage book and its template. Save,
' the Get methods and Delete read and write link records. CheckEstatusRelacion totals the linked
' amounts to decide whether a voucher is fully related. CreateNotaByComprobante turns the links of
' a voucher into a new operation that is saved through CLS_OperacionBAL.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Public Class CLS_DocumentoRelacionBAL
    ''' <summary>
    ''' Single DAO shared by every method of this instance, so one ConnectionString setting serves
    ''' all reads and writes.
    ''' </summary>
    Private m_TipoDAO As New CLS_DocumentoRelacionDAO

    ''' <summary>
    ''' Pass-through to the DAO; the class keeps no copy, so reading it returns whatever the DAO
    ''' currently holds.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_TipoDAO.ConnectionString
        End Get
        Set(value As String)
            m_TipoDAO.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Name of the book that holds the link records; GetBookStructure also uses it as the template
    ''' description.
    ''' </summary>
    Public Const BookName As String = "eFact_DocumentoRelacion"

    ''' <summary>
    ''' Returns a book definition: header info, a template of field definitions laid out top to
    ''' bottom, and the template version. AssemblyName only fills ModuleName; the structure itself
    ''' is built with My.Resources.AssemblyName.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try

            Const eBookDescripcion As String = "Book para almacenar los documentos relacionados."
            ' Folios start at 1, and the book is flagged internal with status 0. LastUser is taken
            ' from the globally logged-in user, so a session must exist before this runs.
            Dim BookInfoMaster As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With BookInfoMaster
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                .Name = BookName
                .Description = "Documentos Relacionados"
                .Status = 0
                .IsInternalBook = True
                .ModuleName = AssemblyName
            End With

            ' Each field follows the same pattern: create, fill, add. Coord_Y grows by 20 and
            ' TabIndex by 5 per field, so inserting a field in the middle means shifting the later
            ' values to keep order and layout.
            Dim fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim field As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            '----------------------DATOS GENERALES
            With field
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "ComprobanteBookId"
                .Documentation = ""
                .FieldName = "ComprobanteBookId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                ' Numeric fields receive successive column letters (A through H, then J and K).
                ' Text and date fields leave Letter empty.
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
                .Width = 112
                .BaseField = 1
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "ComprobanteId"
                .Documentation = ""
                .FieldName = "ComprobanteId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 112
                .BaseField = 1
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "FolioSeries"
                .Documentation = ""
                .FieldName = "FolioSeries"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "FolioNumber"
                .Documentation = ""
                .FieldName = "FolioNumber"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
            End With
            fields.Add(field)



            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "InvoiceDate"
                .Documentation = ""
                .FieldName = "InvoiceDate"
                .FieldType = "FECHA"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "ReceptorRFC"
                .Documentation = ""
                .FieldName = "ReceptorRFC"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "ReceptorName"
                .Documentation = ""
                .FieldName = "ReceptorName"
                .FieldType = "TEXTO"
                .isMandatory = False
                ' ReceptorName is the only field given a length of 1000 instead of 50.
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 140
                .Description = "SubTotal"
                .Documentation = ""
                .FieldName = "SubTotal"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 160
                .Description = "IVA"
                .Documentation = ""
                .FieldName = "IVA"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 180
                .Description = "Total"
                .Documentation = ""
                .FieldName = "Total"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 45
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 200
                .Description = "UUID"
                .Documentation = ""
                .FieldName = "UUID"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 50
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 220
                .Description = "FechaTimbrado"
                .Documentation = ""
                .FieldName = "FechaTimbrado"
                .FieldType = "FECHA"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 55
                .Width = 112

            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 240
                .Description = "Moneda"
                .Documentation = ""
                .FieldName = "Moneda"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 260
                .Description = "Paridad"
                .Documentation = ""
                .FieldName = "Paridad"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "F"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 280
                .Description = "OperationBookId"
                .Documentation = ""
                .FieldName = "OperationBookId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "G"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 70
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 300
                .Description = "OperationId"
                .Documentation = ""
                .FieldName = "OperationId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "H"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 75
                .Width = 112
            End With
            fields.Add(field)

            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 320
                .Description = "TipoRelacion"
                .Documentation = ""
                .FieldName = "TipoRelacion"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 80
                .Width = 112
            End With
            fields.Add(field)

            ' Monto holds the amount of the related document to be discounted.
            ' CheckEstatusRelacion sums it and CreateNotaByComprobante builds the credit note
            ' subtotal from it.
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 160
                .Description = "Monto"
                .Documentation = "Monto especificado para descontar al documento relacionado"
                .FieldName = "Monto"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "J"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
            End With
            fields.Add(field)

            ' IsGenerated is stored as a number, with 0 meaning not yet stamped.
            ' CheckEstatusRelacion sets it to 1 once the linked operation is generated.
            field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With field
                .Coord_X = 0
                .Coord_Y = 160
                .Description = "IsGenerated"
                .Documentation = "Indica si la operacion ya se timbró para los anticipos y traer el saldo"
                .FieldName = "IsGenerated"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "K"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
            End With
            fields.Add(field)

            ' The template takes its description from the book name and its version from
            ' TemplateVersion. Changing the field list presumably goes with raising that constant.
            Dim tpl As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
            With tpl
                .Description = BookInfoMaster.Name
                .Fields = fields
                .Version = TemplateVersion
            End With

            ' Note that the module name passed here comes from the resources, not from the
            ' AssemblyName argument.
            Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(My.Resources.AssemblyName, BookInfoMaster, eBookDescripcion, tpl)

        Catch ex As Exception
            ' As in the other wrappers, the error is written to the console and rethrown as a new
            ' Exception whose message is prefixed with the method name; the original exception
            ' type and stack are not carried along.
            Dim msg As String
            msg = String.Format("CLS_DocumentoRelacionBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Version string stamped on the template built in GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.6.1.2"

    ''' <summary>
    ''' Upserts a link record: Id 0 means new, and the DAO's Insert result is returned. Any other Id
    ''' is updated and that same Id is returned, so callers get the record key in both cases.
    ''' Nothing is rejected with an exception, which the catch wraps like any other error.
    ''' </summary>
    Public Function Save(DocumentoRelacionInfo As CLS_DocumentoRelacionInfo) As Integer
        Try
            If DocumentoRelacionInfo IsNot Nothing Then
                If DocumentoRelacionInfo.Id = 0 Then
                    Return m_TipoDAO.Insert(DocumentoRelacionInfo)
                Else
                    Dim retval As Integer
                    retval = m_TipoDAO.Update(DocumentoRelacionInfo)
                    Return DocumentoRelacionInfo.Id
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msg As String
            msg = String.Format("CLS_DocumentoRelacionBAL.Save: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns every link record attached to one operation, identified by its book id and folio.
    ''' CreateNotaByComprobante reads the same DAO query.
    ''' </summary>
    Public Function GetDocumentoRelacionTable(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_DocumentoRelacionInfo)
        Return m_TipoDAO.GetDocumentosRelacionTable(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Anticipo-related links of one voucher, returned as a raw DataTable; the third DAO argument
    ''' is always passed as an empty string here.
    ''' </summary>
    Public Function GetDocumentoRelacionTableAnticipos(ComprobanteBookId As Integer, ComprobanteId As Integer) As DataTable
        Return m_TipoDAO.GetDocumentosRelacionTableAnticipos(ComprobanteBookId, ComprobanteId, "")
    End Function

    ''' <summary>
    ''' Decides whether a voucher row is fully covered by its links. Documento must expose
    ''' FolioSeries, FolioNumber, Total and UUID columns. Links already marked generated count their
    ''' Monto directly. Pending ones count only if their operation is now generated, and then they
    ''' are marked 1 and saved.
    ''' </summary>
    Public Sub CheckEstatusRelacion(Documento As DataRow)
        Try
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            Dim SumMonto As Double = 0
            ' Links are looked up by the voucher's series and folio text, not by its ids.
            For Each DocumentoRelacion As CLS_DocumentoRelacionInfo In m_TipoDAO.GetDocumentosRelacionTableBySerieAndFolio(Documento("FolioSeries").ToString, Documento("FolioNumber").ToString, "")
                ' Null or 0 both mean pending; any other value is treated as already generated and
                ' falls to the Else branch.
                If IsDBNull(DocumentoRelacion.IsGenerated) OrElse DocumentoRelacion.IsGenerated = 0 Then
                    Dim Serie As New CLS_SerieInfo
                    ' The link's operation book id identifies the series needed to load the
                    ' operation. A missing series aborts the whole check with an exception, even
                    ' if earlier links were already saved.
                    Serie = SerieBAL.GetSerieByBookId(CInt(DocumentoRelacion.OperationBookId))
                    If Serie IsNot Nothing Then
                        Dim Operacion As CLS_OperacionInfo = OperacionBAL.GetOperacion(Serie, CInt(DocumentoRelacion.OperationId))
                        ' A pending link whose operation is still not generated contributes
                        ' nothing to the sum and stays pending for a later call.
                        If Operacion IsNot Nothing AndAlso Operacion.IsGenerated = True Then
                            DocumentoRelacion.IsGenerated = 1
                            SumMonto += DocumentoRelacion.Monto
                            Save(DocumentoRelacion)
                        End If
                    Else
                        Throw New Exception("No encontré la serie especificada")
                    End If
                Else
                    ' Worked example: Total 1000. A generated link of 600 and a pending link of
                    ' 400 whose operation is now generated give SumMonto 1000, so the voucher is
                    ' marked related. If the 400 operation is not generated yet, the sum is 600
                    ' and nothing changes.
                    SumMonto += DocumentoRelacion.Monto
                End If
            Next
            ' The comparison is <=, so linked amounts that exceed the total also mark the voucher
            ' as related.
            If Documento("Total") <= SumMonto Then
                Dim Comprobante As New CLS_ComprobanteInfo
                ' The voucher is reloaded by UUID before being flagged, so the row's other columns
                ' are not written back. Date.MinValue is what this call passes as the save date.
                Comprobante = ComprobanteBAL.GetComprobanteByUUID(CStr(Documento("UUID")))
                Comprobante.EstatusRelacion = True
                ComprobanteBAL.Save(Comprobante, Date.MinValue)
            End If
        Catch ex As Exception
            Dim msg As String
            msg = String.Format("CLS_DocumentoRelacionBAL.CheckEstatusRelacion: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a single link record by its folio and returns the DAO's result.
    ''' </summary>
    Public Function Delete(Folio As Integer) As Integer
        Return m_TipoDAO.Delete(Folio)
    End Function

    ''' <summary>
    ''' Removes all links of one operation, identified by its book id and folio, and returns the
    ''' DAO's result.
    ''' </summary>
    Public Function Delete(OperationBookId As Integer, OperationId As Integer) As Integer
        Return m_TipoDAO.Delete(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Builds and saves a credit note for a voucher from its linked documents. The linked amounts
    ''' form the subtotal. IVA and ISH are taken from the linked operations' detail lines, and a
    ''' single concept line comes from product ANT002. Any exception anywhere, including the
    ''' explicit ones for missing data, ends in a Nothing result with no logging.
    ''' </summary>
    Public Function CreateNotaByComprobante(Comprobante As CLS_ComprobanteInfo) As CLS_OperacionInfo
        Try
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim NotaDeCredito As New CLS_OperacionInfo

            Dim SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim Series As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(Comprobante.FolioSeries)

            ' The voucher's own billing operation supplies the receptor, tax rates, observations
            ' and extra numbers copied onto the note.
            Dim OperacionFacturacion As CLS_OperacionInfo = OperacionBAL.GetOperacionByComprobante(Series, Comprobante.OperationBookId, Comprobante.OperationId)
            ' Links are fetched by the voucher's operation, not by the voucher itself.
            Dim DocumentosRelacionados As List(Of CLS_DocumentoRelacionInfo) = m_TipoDAO.GetDocumentosRelacionTable(Comprobante.OperationBookId, Comprobante.OperationId)

            Dim subtotal As Double = 0
            Dim Iva As Double = 0
            Dim ISH As Double = 0

            Dim configurarConcepto As Boolean = True

            For Each Doc As CLS_DocumentoRelacionInfo In DocumentosRelacionados
                Dim Comp As New CLS_ComprobanteInfo
                Dim Oper As New CLS_OperacionInfo
                Dim CompBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim serieDoc As New CLS_SerieInfo
                ' Links without a positive voucher book id and folio are skipped silently. Links
                ' that do have them must resolve to a voucher, series and operation, or the method
                ' fails.
                If Doc.ComprobanteId > 0 AndAlso Doc.ComprobanteBookId > 0 Then
                    Comp = CompBAL.GetComprobanteByBookIdNum_Doc(CStr(Doc.ComprobanteId), CStr(Doc.ComprobanteBookId))

                    If Comp IsNot Nothing AndAlso Comp.OperationBookId > 0 AndAlso Comp.OperationId > 0 Then
                        serieDoc = SerieBAL.GetSerieByBookId(Comp.OperationBookId)
                        If serieDoc IsNot Nothing Then
                            Oper = OperacionBAL.GetOperacionByComprobante(serieDoc, Comp.OperationBookId, Comp.OperationId)
                            If Oper IsNot Nothing Then
                                ' The first branch runs only when the configured serial equals one
                                ' of the four listed values. It then subtracts the linked
                                ' operation's ExtraNumerico1 from the amount, carries that value
                                ' onto the note, and lets the invoicing operation's
                                ' GenNotaAnticipo decide configurarConcepto.
                                If Not (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial <> "XXXX-XXXX-XXXX-0000" AndAlso LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial <> "XXXX-XXXX-XXXX-0001" AndAlso LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial <> "XXXX-XXXX-XXXX-0002") OrElse LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0003" Then
                                    ' Example: Monto 1160 and ExtraNumerico1 160 add 1000 to the
                                    ' subtotal. With several links, the note keeps only the last
                                    ' link's ExtraNumerico1.
                                    subtotal = subtotal + Doc.Monto - Oper.ExtraNumerico1
                                    NotaDeCredito.ExtraNumerico1 = Oper.ExtraNumerico1
                                    configurarConcepto = OperacionFacturacion.GenNotaAnticipo
                                Else
                                    ' For every other serial, the full Monto counts, and the
                                    ' invoicing operation's ExtraNumerico1 is zeroed so the copy
                                    ' at the end carries 0 unless the first branch set a value.
                                    subtotal += Doc.Monto
                                    OperacionFacturacion.ExtraNumerico1 = 0
                                End If

                                ' Taxes accumulate over every detail line of every linked
                                ' operation. ISH is a flat 3 percent of Importe on lines flagged
                                ' GeneraISH, and IVA is the stored line amount wherever a rate is
                                ' set.
                                For Each Detalle As CLS_OperacionDetalleInfo In Oper.Detalle
                                    If Detalle.GeneraISH Then
                                        ISH += (Detalle.Importe * 0.03)
                                    End If
                                    If Detalle.IvaPorciento > 0 Then
                                        Iva += Detalle.IvaImporte
                                    End If
                                Next
                            Else
                                Throw New Exception("No se encontró la Operación del Documento Relacionado")
                            End If
                        Else
                            Throw New Exception("No se encontró la serie del Documento Relacionado")
                        End If

                    Else
                        Throw New Exception("No se encontró el Comprobante del Documento Relacionado")
                    End If

                End If
            Next
            Dim dtConcepto As DataTable
            ' Looks up the concept product with Clave ANT002 in the eProduct book. The filter
            ' string is passed to the dataset as written.
            Dim BD As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct", "num_doc>0 and Clave='ANT002'")
            dtConcepto = BD.HeaderTable

            ' If no ANT002 product exists, the method returns Nothing before anything is saved.
            If dtConcepto IsNot Nothing AndAlso dtConcepto.Rows.Count > 0 Then
                Dim detalle As New CLS_OperacionDetalleInfo
                detalle.Identificacion = dtConcepto.Rows(0)("Clave")
                detalle.Descripcion = dtConcepto.Rows(0)("Descripcion")
                detalle.ClaveProdServ = dtConcepto.Rows(0)("ClaveProdServ")
                detalle.ClaveUnidad = dtConcepto.Rows(0)("ClaveUnidad")
                ' A null Medida becomes an empty unit string; the other product columns are copied
                ' as they are.
                detalle.Unidades = If(IsDBNull(dtConcepto.Rows(0)("Medida")), "", dtConcepto.Rows(0)("Medida"))
                detalle.Cantidad = 1
                ' Subtracting the taxes makes the subtotal tax-inclusive. Example: Monto 1190 on a
                ' line with Importe 1000, IVA 160 and ISH 30 gives ValorUnitario 1000, and the
                ' note's total comes back to 1190.
                detalle.ValorUnitario = subtotal - ISH - Iva
                detalle.IvaPorciento = OperacionFacturacion.TasaIva
                detalle.Importe = detalle.Cantidad * detalle.ValorUnitario
                detalle.IvaImporte = Iva
                ' Reads the first detail of the invoicing operation, so that operation must have
                ' at least one detail line.
                detalle.Observaciones3 = OperacionFacturacion.Detalle.Item(0).Observaciones3
                Dim detalles As New List(Of CLS_OperacionDetalleInfo)
                detalles.Add(detalle)
                NotaDeCredito.Detalle = detalles
            Else
                Return Nothing
            End If
            NotaDeCredito.ExpedidoEn = OperacionFacturacion.ExpedidoEn
            NotaDeCredito.Receptor = OperacionFacturacion.Receptor

            Dim serieNC As New CLS_SerieInfo
            ' When the setting has a dash after its first character, it is read as comma-separated
            ' Origin-Target pairs. For example, "A-NCA,B-NCB" with voucher series B selects series
            ' NCB. If no pair matches, serieNC stays the empty instance created above.
            If MOD_General.gGeneralConfig.SerieNCAnticipo.IndexOf("-") > 0 Then
                Dim seriesNC() As String = MOD_General.gGeneralConfig.SerieNCAnticipo.Split(",")

                For Each SerieItem As String In seriesNC
                    Dim sNotaCredito As String() = SerieItem.Split("-")
                    If sNotaCredito(0) = Comprobante.FolioSeries Then
                        serieNC = SerieBAL.GetSeriesBySerie(sNotaCredito(1))
                        Exit For
                    End If
                Next
            Else
                ' Otherwise the whole setting is taken as one credit-note series name, whatever
                ' the voucher's series.
                serieNC = SerieBAL.GetSeriesBySerie(MOD_General.gGeneralConfig.SerieNCAnticipo)
            End If
            ' When GenNotaAnticipo turned configurarConcepto off, the series is cleared. The
            ' BookId read on the next line then raises, and the outer Catch returns Nothing, so no
            ' note is saved in that case.
            If Not configurarConcepto Then
                serieNC = Nothing
            End If
            NotaDeCredito.Serie = serieNC
            NotaDeCredito.BookId = serieNC.BookId
            NotaDeCredito.FolioSerie = serieNC.Serie
            ' The document type is resolved from the note series' operation type. It is stored on
            ' the invoicing operation and copied to the note only after saving.
            OperacionFacturacion.TipoComprobante = (New CLS_TipoComprobanteBAL).GetTipoComprobante(CInt(serieNC.OperationType))
            NotaDeCredito.MetodoPago = "PUE"
            NotaDeCredito.FormaPago = "30"
            ' Same tax-exclusive subtotal as the concept's ValorUnitario, so the single line and
            ' the header agree.
            NotaDeCredito.Subtotal = subtotal - ISH - Iva
            If OperacionFacturacion.TasaIva > 0 Then
                NotaDeCredito.TasaIva = OperacionFacturacion.TasaIva
                NotaDeCredito.TotalIva = Iva
            End If
            If OperacionFacturacion.ISHPorciento > 0 Then
                NotaDeCredito.ISHPorciento = OperacionFacturacion.ISHPorciento
                NotaDeCredito.ISHImporte = ISH
            End If
            ' TotalIva and ISHImporte are only assigned when the invoicing operation has positive
            ' rates; otherwise the note keeps whatever its new instance holds for them.
            NotaDeCredito.TotalImporte = NotaDeCredito.Subtotal + NotaDeCredito.TotalIva + NotaDeCredito.ISHImporte
            NotaDeCredito.Moneda = OperacionFacturacion.Moneda
            NotaDeCredito.Paridad = 1
            NotaDeCredito.UsoCFDI = "P01"
            NotaDeCredito.Version = "3.3"
            NotaDeCredito.Receptor.Email = Comprobante.Email
            NotaDeCredito.TipoRelacionCFDIRelacionado = "07"
            NotaDeCredito.UUIDCFDIRelacionado = Comprobante.UUID
            NotaDeCredito.Observaciones1 = OperacionFacturacion.Observaciones1
            NotaDeCredito.Observaciones2 = OperacionFacturacion.Observaciones2
            NotaDeCredito.Observaciones3 = OperacionFacturacion.Observaciones3
            NotaDeCredito.Observaciones4 = OperacionFacturacion.Observaciones4
            NotaDeCredito.Observaciones5 = OperacionFacturacion.Observaciones5
            NotaDeCredito.Observaciones6 = OperacionFacturacion.Observaciones6
            NotaDeCredito.Observaciones7 = OperacionFacturacion.Observaciones7
            NotaDeCredito.Observaciones8 = OperacionFacturacion.Observaciones8
            NotaDeCredito.Observaciones9 = OperacionFacturacion.Observaciones9
            NotaDeCredito.Observaciones10 = OperacionFacturacion.Observaciones10
            ' Keeps the value carried from a linked operation when it is nonzero; otherwise it
            ' falls back to the invoicing operation's, which the Else branch above may have set to
            ' 0.
            NotaDeCredito.ExtraNumerico1 = IIf(NotaDeCredito.ExtraNumerico1 = 0, OperacionFacturacion.ExtraNumerico1, NotaDeCredito.ExtraNumerico1)
            NotaDeCredito.ExtraNumerico2 = OperacionFacturacion.ExtraNumerico2
            NotaDeCredito.ExtraNumerico3 = OperacionFacturacion.ExtraNumerico3
            NotaDeCredito.ExtraNumerico4 = OperacionFacturacion.ExtraNumerico4
            NotaDeCredito.ExtraNumerico5 = OperacionFacturacion.ExtraNumerico5
            NotaDeCredito.ExtraNumerico6 = OperacionFacturacion.ExtraNumerico6
            NotaDeCredito.ExtraNumerico7 = OperacionFacturacion.ExtraNumerico7
            NotaDeCredito.ExtraNumerico8 = OperacionFacturacion.ExtraNumerico8
            NotaDeCredito.ExtraNumerico9 = OperacionFacturacion.ExtraNumerico9
            NotaDeCredito.ExtraNumerico10 = OperacionFacturacion.ExtraNumerico10

            Dim Folio As Integer
            ' Save returns the new folio. Only a positive folio is taken as the note's Id, and
            ' Nothing is returned otherwise.
            Folio = OperacionBAL.Save(NotaDeCredito)
            If Folio > 0 Then
                NotaDeCredito.Id = Folio
            End If
            NotaDeCredito.InvoiceDate = Date.Now
            ' InvoiceDate and TipoComprobante are set after saving, so they are on the returned
            ' object but not part of what Save received.
            NotaDeCredito.TipoComprobante = OperacionFacturacion.TipoComprobante
            Return IIf(NotaDeCredito.Id > 0, NotaDeCredito, Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Thin wrapper that passes the voucher and flag straight to the DAO and wraps failures in the
    ''' same logged message format as the other methods.
    ''' </summary>
    Public Sub SetEstatusRelacion(ComprobanteInfo As CLS_ComprobanteInfo, Estatus As Boolean)
        Try
            m_TipoDAO.SetEstatusRelacion(ComprobanteInfo, Estatus)
        Catch ex As Exception
            Dim msg As String
            msg = String.Format("CLS_DocumentoRelacionBAL.SetEstatusRelacion: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub
End Class
