' Manages the records that tie a comprobante to the operations whose documents relate to it, and
' hands all storage to the CLS_DocumentoRelacionDAO held in m_TipoDAO. GetBookStructure describes
' the book and its field template. Save, the Get methods and both Delete overloads pass straight
' through to the DAO. CheckEstatusRelacion walks the relations found by a document's serie and
' folio, marks those whose operation is already generated, and flags the comprobante once the
' applied amounts reach its total. CreateNotaByComprobante adds the related amounts and taxes into
' one concept, builds a note operation in a serie chosen from gGeneralConfig and saves it through
' CLS_OperacionBAL. GetBookStructure, Save, CheckEstatusRelacion and SetEstatusRelacion rethrow
' failures with the class and method name added, while CreateNotaByComprobante returns Nothing
' instead.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common.Definitions
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Public Class CLS_DocumentoRelacionBAL

    ''' <summary>
    ''' All data access in the class goes through this one DAO instance, created in the constructor,
    ''' so the connection string set through ConnectionString applies to every DAO call made on this
    ''' object.
    ''' </summary>
    Private m_TipoDAO As CLS_DocumentoRelacionDAO
    ''' <summary>
    ''' Used as the book's Name and, through BookInfo.Name, as the template Description in
    ''' GetBookStructure.
    ''' </summary>
    Public Const BookName As String = "eFact_DocumentoRelacion"
    ''' <summary>
    ''' Stamped on the template built by GetBookStructure as its Version.
    ''' </summary>
    Public Const TemplateVersion As String = "4.6.1.2"

    ''' <summary>
    ''' Reads and writes the DAO's own connection string and caches nothing here, so a change takes
    ''' effect on the next DAO call.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_TipoDAO.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_TipoDAO.ConnectionString = Value
        End Set
    End Property

    Sub New()
        m_TipoDAO = New CLS_DocumentoRelacionDAO
    End Sub

    ''' <summary>
    ''' Builds the book definition: a CLS_BookInfo, a template of 19 fields, and the
    ''' CLS_BookStructure wrapping both. gUsuario must be set before the call, since its Login
    ''' becomes LastUser. AssemblyName only fills ModuleName, while the structure itself is built
    ''' with My.Resources.AssemblyName.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            ' This longer text is passed to the CLS_BookStructure constructor and is separate from
            ' the shorter BookInfo.Description set below.
            Dim Description As String = "Book para almacenar los documentos relacionados."

            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Documentos Relacionados"
                .Status = CLS_BookInfo.eStatus.Active
                .IsInternalBook = True
                .ModuleName = AssemblyName
            End With


            ' Fields from ComprobanteBookId through TipoRelacion are added in layout order, with
            ' Coord_Y growing by 20 and TabIndex by 5 per field. Every NUMERO field gets a Letter
            ' (A to K, without I), and TEXTO and FECHA fields leave it empty. All fields are
            ' optional and editable.
            Dim TemplateFieldsCollection As New CLS_Template_Field_Collection

            Dim TemplateField As New CLS_Template_Fields
            With TemplateField
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "ComprobanteBookId"
                .Documentation = ""
                .FieldName = "ComprobanteBookId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
                ' Only the two comprobante key fields set BaseField to 1, and the other fields
                ' leave it unset.
                .BaseField = 1
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Comprobante Id  
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                .BaseField = 1
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Folio de Documento 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Numero de Documento 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 15
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Fecha de Factura 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 20
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'RFC
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 25
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Nombre del Cliente a facturar 
            TemplateField = New CLS_Template_Fields
            With TemplateField
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "ReceptorName"
                .Documentation = ""
                .FieldName = "ReceptorName"
                .FieldType = "TEXTO"
                .isMandatory = False
                ' ReceptorName is the only field allowed 1000 characters, and every other field
                ' has Length 50.
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 30
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'SubTotal 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 35
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'IVA  
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Total  
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 45
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'UUID 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 50
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Fecha de Timbrado 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 55
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Moneda
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 60
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Paridad 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 65
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'OperationBookId 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 70
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'OperationId 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 75
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            'Tipo de Relación 
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 80
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            ' Monto holds the amount that CheckEstatusRelacion adds to the applied balance and
            ' that CreateNotaByComprobante adds to the note's subtotal.
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            ' IsGenerated is stored as a number. CheckEstatusRelacion treats 0 or DBNull as not
            ' yet generated and writes 1 once the related operation reports IsGenerated.
            TemplateField = New CLS_Template_Fields
            With TemplateField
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
                .SectionType = "E"c
                .TabIndex = 40
                .Width = 112
            End With
            TemplateFieldsCollection.Add(TemplateField)

            Dim Template As New CLS_Template
            With Template
                .Description = BookInfo.Name
                .Fields = TemplateFieldsCollection
                .Version = TemplateVersion
            End With

            Dim BookStructure As New CLS_BookStructure(My.Resources.AssemblyName, BookInfo, Description, Template)

            Return BookStructure
        Catch ex As Exception
            Dim Err As String = String.Format("CLS_DocumentoRelacionBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
    End Function

    ''' <summary>
    ''' Chooses insert or update by Id. An Id of 0 means a new record and returns the id that the
    ''' DAO's Insert gives back. Any other Id is updated in place and returned unchanged, so a
    ''' record with Id 42 is updated and 42 is returned. A Nothing argument raises, and the Catch
    ''' below wraps that message.
    ''' </summary>
    Public Function Save(ByVal DocumentoRelacionInfo As CLS_DocumentoRelacionInfo) As Integer
        Try
            If DocumentoRelacionInfo IsNot Nothing Then
                If DocumentoRelacionInfo.Id = 0 Then
                    Return m_TipoDAO.Insert(DocumentoRelacionInfo)

                Else
                    m_TipoDAO.Update(DocumentoRelacionInfo)
                    Return DocumentoRelacionInfo.Id

                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Err As String = String.Format("CLS_DocumentoRelacionBAL.Save: {0}", ex.Message)
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
    End Function

    ''' <summary>
    ''' Returns the relations attached to one operation, keyed by its book id and operation id.
    ''' CreateNotaByComprobante calls the same DAO method directly.
    ''' </summary>
    Public Function GetDocumentoRelacionTable(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As List(Of CLS_DocumentoRelacionInfo)
        Return m_TipoDAO.GetDocumentosRelacionTable(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Keyed by the comprobante rather than the operation, and returned as a DataTable instead of a
    ''' typed list.
    ''' </summary>
    Public Function GetDocumentoRelacionTableAnticipos(ByVal ComprobanteBookId As Integer, ByVal ComprobanteId As Integer) As DataTable
        Return m_TipoDAO.GetDocumentosRelacionTableAnticipos(ComprobanteBookId, ComprobanteId, "")
    End Function

    ''' <summary>
    ''' Documento must hold FolioSeries, FolioNumber, Total and UUID columns. Relations already
    ''' marked generated count at once. Unmarked ones count, and are saved as generated, only if
    ''' their operation now reports IsGenerated. Example: with Total 1000, one relation of Monto 600
    ''' already marked and another of Monto 400 whose operation is now generated, SaldoAplicado
    ''' reaches 1000 and the comprobante is flagged. If that operation is not generated yet, the
    ''' balance stays 600.
    ''' </summary>
    Public Sub CheckEstatusRelacion(Documento As DataRow)
        Try

            Dim OperacionBAL As New CLS_OperacionBAL
            Dim SerieBAL As New CLS_SerieBAL
            Dim ComprobanteBAL As New CLS_ComprobanteBAL

            Dim SaldoAplicado As Double = 0
            Dim FacturasRelacion As List(Of CLS_DocumentoRelacionInfo)

            'Obtengo los documentos relacionados que estan en la factura 
            FacturasRelacion = m_TipoDAO.GetDocumentosRelacionTableBySerieAndFolio(Documento("FolioSeries").ToString, Documento("FolioNumber").ToString, "")

            For Each Factura As CLS_DocumentoRelacionInfo In FacturasRelacion
                ' A relation that is still unmarked is checked against its operation, which is
                ' found through the serie owning OperationBookId.
                If IsDBNull(Factura.IsGenerated) OrElse Factura.IsGenerated = 0 Then
                    Dim SerieDoc As New CLS_SerieInfo
                    SerieDoc = SerieBAL.GetSerieByBookId(CInt(Factura.OperationBookId))

                    If SerieDoc IsNot Nothing Then
                        Dim Operacion As CLS_OperacionInfo = OperacionBAL.GetOperacion(SerieDoc, CInt(Factura.OperationId))
                        If Operacion IsNot Nothing AndAlso Operacion.IsGenerated Then
                            ' Marking and saving here means later calls count this Monto through
                            ' the Else branch without fetching the operation again. Save routes
                            ' the record to Update or Insert by its Id.
                            Factura.IsGenerated = 1
                            SaldoAplicado += Factura.Monto
                            Save(Factura)

                        End If
                    Else
                        ' This stops the remaining relations from being checked. Relations saved
                        ' earlier in the loop stay saved.
                        Throw New Exception("No encontré la serie especificada")
                    End If

                Else
                    SaldoAplicado += Factura.Monto

                End If

            Next

            ' The row's Total is compared late-bound, so it must convert to a number. Reaching or
            ' passing the total sets EstatusRelacion to True, and a smaller balance leaves the
            ' comprobante untouched.
            If Documento("Total") <= SaldoAplicado Then
                Dim Comp As New CLS_ComprobanteInfo
                ' The comprobante is found by the row's UUID, and its flag is stored through
                ' CLS_ComprobanteBAL.Save rather than through SetEstatusRelacion.
                Comp = ComprobanteBAL.GetComprobanteByUUID(CStr(Documento("UUID")))

                Comp.EstatusRelacion = True
                ComprobanteBAL.Save(Comp, Date.MinValue)

            End If

        Catch ex As Exception
            Dim Err As String = String.Format("CLS_DocumentoRelacionBAL.CheckEstatusRelacion: {0}", ex.Message)
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one relation by its folio and returns the DAO's result.
    ''' </summary>
    Public Function Delete(ByVal Folio As Integer) As Integer
        Return m_TipoDAO.Delete(Folio)
    End Function

    ''' <summary>
    ''' Deletes the relations of one operation, keyed the same way as GetDocumentoRelacionTable.
    ''' </summary>
    Public Function Delete(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As Integer
        Return m_TipoDAO.Delete(OperationBookId, OperationId)
    End Function

    ''' <summary>
    ''' Builds and saves a note operation from the relations of Comprobante's operation. It loads
    ''' that operation as OperacionAnticipo, adds up each relation's Monto with the IVA and ISH of
    ''' the related operation's lines, and turns the result into one concept from the product with
    ''' Clave ANT002. It then picks the note serie from gGeneralConfig.SerieNCAnticipo, copies
    ''' receptor, currency and extra fields from OperacionAnticipo, and saves. Any failure returns
    ''' Nothing rather than raising.
    ''' </summary>
    Public Function CreateNotaByComprobante(ByVal Comprobante As CLS_ComprobanteInfo) As CLS_OperacionInfo
        Try
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim Operacion As New CLS_OperacionInfo

            Dim SerieBAL As New Facturak.BusinessLayer.CLS_SerieBAL
            Dim Serie As CLS_SerieInfo
            Serie = SerieBAL.GetSeriesBySerie(Comprobante.FolioSeries)
            Dim OperacionAnticipo As CLS_OperacionInfo
            ' OperacionAnticipo supplies the note's tax rates, receptor, currency, observations
            ' and extra fields.
            OperacionAnticipo = OperacionBAL.GetOperacionByComprobante(Serie, Comprobante.OperationBookId, Comprobante.OperationId)

            'Obtengo los documentos relacionados 
            Dim TablaRelacion As List(Of CLS_DocumentoRelacionInfo) = m_TipoDAO.GetDocumentosRelacionTable(Comprobante.OperationBookId, Comprobante.OperationId)
            ' Running totals across all relations. ISH and IVA are later subtracted from SubTotal
            ' to get the net concept value.
            Dim SubTotal As Double = 0, IVA As Double = 0, ISH As Double = 0
            Dim FacturaRelacion As CLS_DocumentoRelacionInfo

            ' Stays True unless the license branch below copies GenNotaAnticipo from
            ' OperacionAnticipo.
            Dim GenerarNotaAnticipo As Boolean = True

            For Each FacturaRelacion In TablaRelacion
                'Obtengo una factura de la tabla para obtener los impuestos
                Dim ComprobanteRelacion As New CLS_ComprobanteInfo
                Dim Operacion2 As New CLS_OperacionInfo
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim Serie2 As New CLS_SerieInfo

                ' Relations without both comprobante ids are skipped and add nothing. Once both
                ' ids are present, a missing comprobante, serie or operation throws, and the Catch
                ' turns that into a Nothing return.
                If FacturaRelacion.ComprobanteId > 0 AndAlso FacturaRelacion.ComprobanteBookId > 0 Then
                    ComprobanteRelacion = ComprobanteBAL.GetComprobanteByBookIdNum_Doc(CStr(FacturaRelacion.ComprobanteId), CStr(FacturaRelacion.ComprobanteBookId))

                    If ComprobanteRelacion IsNot Nothing AndAlso ComprobanteRelacion.OperationBookId > 0 AndAlso ComprobanteRelacion.OperationId > 0 Then
                        Serie2 = SerieBAL.GetSerieByBookId(ComprobanteRelacion.OperationBookId)
                        If Serie2 IsNot Nothing Then
                            Operacion2 = OperacionBAL.GetOperacionByComprobante(Serie2, ComprobanteRelacion.OperationBookId, ComprobanteRelacion.OperationId)
                            If Operacion2 IsNot Nothing Then
                                ' For the four listed license serials, the related operation's
                                ' ExtraNumerico1 is subtracted from Monto and carried onto the
                                ' note, so Monto 1160 with ExtraNumerico1 160 adds 1000. Other
                                ' licenses add the full Monto and set
                                ' OperacionAnticipo.ExtraNumerico1 to 0, which changes the
                                ' fallback used when ExtraNumerico1 is copied near the end.
                                If gGeneralConfig.LicenseSerial = "OHX8-8051-9DW9-0000" OrElse gGeneralConfig.LicenseSerial = "OHX8-8051-9DW9-0001" OrElse gGeneralConfig.LicenseSerial = "OHX8-8051-9DW9-0002" OrElse gGeneralConfig.LicenseSerial = "OHX8-8051-9DW9-0003" Then
                                    SubTotal += FacturaRelacion.Monto - Convert.ToDouble(Operacion2.ExtraNumerico1)
                                    Operacion.ExtraNumerico1 = Operacion2.ExtraNumerico1
                                    GenerarNotaAnticipo = OperacionAnticipo.GenNotaAnticipo
                                Else
                                    SubTotal += FacturaRelacion.Monto
                                    OperacionAnticipo.ExtraNumerico1 = 0
                                End If

                                ' Taxes come from every line of the related operation, not from
                                ' Monto. Lines with GeneraISH add 3% of their Importe to ISH, and
                                ' lines with a positive IvaPorciento add their IvaImporte to IVA.
                                For Each Article As CLS_OperacionDetalleInfo In Operacion2.Detalle

                                    If Article.GeneraISH Then
                                        ISH += Convert.ToDouble(Article.Importe) * 0.03
                                    End If

                                    If Article.IvaPorciento > 0 Then
                                        IVA += Convert.ToDouble(Article.IvaImporte)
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

            ' The note's single concept comes from the first eProduct row with Clave ANT002. With
            ' no such row the method returns Nothing before anything is saved.
            Dim tProducto As New CLS_BookDataset("eProduct", "num_doc>0 and Clave='ANT002'")
            Dim LibroProductos As DataTable = tProducto.HeaderTable
            If LibroProductos IsNot Nothing AndAlso LibroProductos.Rows.Count > 0 Then
                Dim Concepto As New CLS_OperacionDetalleInfo
                Concepto.Identificacion = LibroProductos.Rows(0)("Clave")
                Concepto.Descripcion = LibroProductos.Rows(0)("Descripcion")
                Concepto.ClaveProdServ = LibroProductos.Rows(0)("ClaveProdServ")
                Concepto.ClaveUnidad = LibroProductos.Rows(0)("ClaveUnidad")
                ' A DBNull Medida becomes an empty string.
                Concepto.Unidades = IIf(IsDBNull(LibroProductos.Rows(0)("Medida")), "", LibroProductos.Rows(0)("Medida"))
                Concepto.Cantidad = 1
                ' Worked example: with SubTotal 1160, IVA 160 and ISH 0, the concept is 1 unit of
                ' 1000, with Importe 1000 and IvaImporte 160.
                Concepto.ValorUnitario = SubTotal - ISH - IVA
                Concepto.IvaPorciento = OperacionAnticipo.TasaIva
                Concepto.Importe = Concepto.Cantidad * Concepto.ValorUnitario
                Concepto.IvaImporte = IVA

                ' OperacionAnticipo must have at least one detail line, because its first line's
                ' Observaciones3 is copied to the concept.
                Concepto.Observaciones3 = OperacionAnticipo.Detalle(0).Observaciones3

                Dim ConceptoList As New List(Of CLS_OperacionDetalleInfo)
                ConceptoList.Add(Concepto)

                Operacion.Detalle = ConceptoList

            Else
                Return Nothing

            End If

            Operacion.ExpedidoEn = OperacionAnticipo.ExpedidoEn
            Operacion.Receptor = OperacionAnticipo.Receptor

            Dim SerieNotaAnticipo As New CLS_SerieInfo
            ' SerieNCAnticipo is either a single serie name or a comma list of origin-destination
            ' pairs. With A-NA,B-NB and Comprobante.FolioSeries B, the note serie is NB. If no
            ' pair matches, SerieNotaAnticipo stays a new empty CLS_SerieInfo. A dash at position
            ' 0 falls to the single-serie branch.
            If gGeneralConfig.SerieNCAnticipo.IndexOf("-") > 0 Then
                Dim Series As String() = gGeneralConfig.SerieNCAnticipo.Split(","c)
                For Each Serie_ As String In Series
                    If Serie_.Split("-"c)(0) = Comprobante.FolioSeries Then
                        SerieNotaAnticipo = SerieBAL.GetSeriesBySerie(Serie_.Split("-"c)(1))
                        Exit For
                    End If
                Next
            Else
                SerieNotaAnticipo = SerieBAL.GetSeriesBySerie(gGeneralConfig.SerieNCAnticipo)
            End If

            ' When GenerarNotaAnticipo is False the serie is cleared, so reading its BookId below
            ' raises. The method then ends in the Catch with Nothing and saves no note.
            If GenerarNotaAnticipo = False Then
                SerieNotaAnticipo = Nothing
            End If

            Operacion.Serie = SerieNotaAnticipo
            Operacion.BookId = SerieNotaAnticipo.BookId
            Operacion.FolioSerie = SerieNotaAnticipo.Serie
            ' The document type taken from the note serie's OperationType is stored on
            ' OperacionAnticipo and copied onto Operacion only after Save.
            OperacionAnticipo.TipoComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieNotaAnticipo.OperationType)

            ' These values are fixed for every note and do not depend on OperacionAnticipo.
            Operacion.MetodoPago = "PUE"
            Operacion.FormaPago = "30"

            ' Same net value as the concept's ValorUnitario, so the header and its single line
            ' agree.
            Operacion.Subtotal = SubTotal - ISH - IVA

            ' TotalIva is filled only when OperacionAnticipo has a positive TasaIva, and
            ' ISHImporte below needs a positive ISHPorciento. The total adds back only the values
            ' that were set, while Subtotal already has both IVA and ISH taken out.
            If OperacionAnticipo.TasaIva > 0 Then
                Operacion.TasaIva = OperacionAnticipo.TasaIva
                Operacion.TotalIva = IVA
            End If

            If OperacionAnticipo.ISHPorciento > 0 Then
                Operacion.ISHPorciento = OperacionAnticipo.ISHPorciento
                Operacion.ISHImporte = ISH
            End If

            ' Continuing the example with a positive TasaIva: Subtotal 1000 plus TotalIva 160 plus
            ' ISHImporte 0 gives 1160.
            Operacion.TotalImporte = Operacion.Subtotal + Operacion.TotalIva + Operacion.ISHImporte
            Operacion.Moneda = OperacionAnticipo.Moneda

            ' Paridad is set to 1 whatever Moneda was copied above.
            Operacion.Paridad = 1
            Operacion.UsoCFDI = "P01"

            Operacion.Version = "3.3"

            Operacion.Receptor.Email = Comprobante.Email

            ' The note is tied to the passed comprobante through its UUID, using a fixed relation
            ' type code.
            Operacion.TipoRelacionCFDIRelacionado = "07"
            Operacion.UUIDCFDIRelacionado = Comprobante.UUID

            Operacion.Observaciones1 = OperacionAnticipo.Observaciones1
            Operacion.Observaciones2 = OperacionAnticipo.Observaciones2
            Operacion.Observaciones3 = OperacionAnticipo.Observaciones3
            Operacion.Observaciones4 = OperacionAnticipo.Observaciones4
            Operacion.Observaciones5 = OperacionAnticipo.Observaciones5

            Operacion.Observaciones6 = OperacionAnticipo.Observaciones6
            Operacion.Observaciones7 = OperacionAnticipo.Observaciones7
            Operacion.Observaciones8 = OperacionAnticipo.Observaciones8
            Operacion.Observaciones9 = OperacionAnticipo.Observaciones9
            Operacion.Observaciones10 = OperacionAnticipo.Observaciones10

            ' Keeps an ExtraNumerico1 set in the license branch. If it is zero,
            ' OperacionAnticipo's value is used instead, and the non-listed branch sets that value
            ' to 0 whenever it ran.
            Operacion.ExtraNumerico1 = IIf(CDec(Operacion.ExtraNumerico1) = 0, OperacionAnticipo.ExtraNumerico1, Operacion.ExtraNumerico1)
            Operacion.ExtraNumerico2 = OperacionAnticipo.ExtraNumerico2
            Operacion.ExtraNumerico3 = OperacionAnticipo.ExtraNumerico3
            Operacion.ExtraNumerico4 = OperacionAnticipo.ExtraNumerico4
            Operacion.ExtraNumerico5 = OperacionAnticipo.ExtraNumerico5

            Operacion.ExtraNumerico6 = OperacionAnticipo.ExtraNumerico6
            Operacion.ExtraNumerico7 = OperacionAnticipo.ExtraNumerico7
            Operacion.ExtraNumerico8 = OperacionAnticipo.ExtraNumerico8
            Operacion.ExtraNumerico9 = OperacionAnticipo.ExtraNumerico9
            Operacion.ExtraNumerico10 = OperacionAnticipo.ExtraNumerico10

            ' Id is set only from a positive id returned by OperacionBAL.Save, and the method
            ' returns Operacion only when that Id is positive, otherwise Nothing. InvoiceDate and
            ' TipoComprobante are assigned only after Save runs.
            Dim NewId As Integer = OperacionBAL.Save(Operacion)
            If NewId > 0 Then
                Operacion.Id = NewId
            End If
            Operacion.InvoiceDate = Date.Now
            Operacion.TipoComprobante = OperacionAnticipo.TipoComprobante

            Return IIf(Operacion.Id > 0, Operacion, Nothing)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sets the comprobante's relation status directly through the DAO, without the balance check
    ''' that CheckEstatusRelacion performs.
    ''' </summary>
    Public Sub SetEstatusRelacion(ComprobanteInfo As CLS_ComprobanteInfo, Estatus As Boolean)
        Try
            m_TipoDAO.SetEstatusRelacion(ComprobanteInfo, Estatus)

        Catch ex As Exception
            Dim Err As String = String.Format("CLS_DocumentoRelacionBAL.SetEstatusRelacion: {0}", ex.Message)
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
    End Sub

End Class
