Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Interfaces
    ''' <summary>
    ''' Configuration book and single-file import for Navision invoice XML. ImportXMLMGARZA reads
    ''' one file, saves it as an invoice operation, and then moves the file into a month and series
    ''' folder under the output directory.
    ''' </summary>
    Public Class CLS_XMLNavisionBAL
        Public Const BookName As String = "NavisionCfg"


        ''' <summary>
        ''' Set by LoadGeneralConfiguracion, which replaces it with a new DAO on every call.
        ''' </summary>
        Dim m_ConfigurationNavisionDAO As CLS_XMLNavisionDAO
        Dim dtCatalagoProductos As DataTable

        ''' <summary>
        ''' Uses the same layout rules as the other interfaces: rows 20 units apart and tab stops 5
        ''' apart. The numeric fields get macro letters A to C.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 5                    'Posición Y o Renglón de la forma
                    ' This default is numeric, while the other defaults in this template are
                    ' strings.
                    .DefaultValue = 1                     'Valor default del campo. Puede ser vacio. Si no se define se toma como vacio.
                    .Description = "Id Sucursal"    'Descripcion del campo
                    .Documentation = "Establece el id de la sucursal a utilizar para la interfaz."    'Documentación del campo
                    .FieldName = "SucursalId"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "A"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 00                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 25                    'Posición Y o Renglón de la forma
                    .Description = "Serie"    'Descripcion del campo
                    .Documentation = "Establece la serie que se utilizará en la interfaz."    'Documentación del campo
                    .FieldName = "Serie"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 05                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 45                    'Posición Y o Renglón de la forma
                    .Description = "Condiciones Pago"    'Descripcion del campo
                    .DefaultValue = "30 Dias"
                    .Documentation = "Establece las condiciones de pago otorgadas para este cliente."    'Documentación del campo
                    .FieldName = "CondicionesPago"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 10                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 65                    'Posición Y o Renglón de la forma
                    .Description = "Forma de Pago"    'Descripcion del campo
                    .DefaultValue = "Pago en una sola exhibición"
                    .Documentation = "Establece la forma en la cual se realizará el pago de esta factura."    'Documentación del campo
                    .FieldName = "FormaPago"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 15                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 85                    'Posición Y o Renglón de la forma
                    .Description = "Metodo de Pago"    'Descripcion del campo
                    .DefaultValue = "Efectivo"
                    .Documentation = "Establece el método de pago que se utilizará para pagar esta factura."    'Documentación del campo
                    .FieldName = "MetodoPago"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 20                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 105                    'Posición Y o Renglón de la forma
                    .Description = "ISH Porciento"    'Descripcion del campo
                    ' A whole-number percentage, so "3" means 3 %.
                    .DefaultValue = "3"
                    .Documentation = "Establece el porcentaje de impuesto sobre hospedaje que se utilizará en esta interface."    'Documentación del campo
                    .FieldName = "ISHPorciento"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "B"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 25                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 5                    'Posición X o Columna de la forma
                    .Coord_Y = 125                    'Posición Y o Renglón de la forma
                    .Description = "Paridad"    'Descripcion del campo
                    .DefaultValue = "1"
                    .Documentation = "Establece el tipo de cambio a utilizar en esta interface."    'Documentación del campo
                    .FieldName = "Paridad"             'Nombre del campo
                    .FieldType = "NUMERO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = True                     'Determina si el campo es obligatorio
                    .Length = 50                           'Longitud del campo
                    .Letter = "C"                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 30                          'Indice del tabulador
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                ' The two folder fields sit at Coord_X 25 and are optional. They are widened to
                ' 500 with Length 1000 for full paths, and both use TabIndex 50.
                With field
                    .Coord_X = 25                    'Posición X o Columna de la forma
                    .Coord_Y = 145                    'Posición Y o Renglón de la forma
                    .Description = "Directorio de Entrada"    'Descripcion del campo
                    .Documentation = "Directorio donde se almacenan los XML a procesar por la interfaz"    'Documentación del campo
                    .FieldName = "DirectorioDeEntrada"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = False                     'Determina si el campo es obligatorio
                    .Length = 1000                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 50                          'Indice del tabulador
                    .Width = 500
                End With
                fields.Add(field)
                field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With field
                    .Coord_X = 25                    'Posición X o Columna de la forma
                    .Coord_Y = 165                    'Posición Y o Renglón de la forma
                    .Description = "Directorio de Salida"    'Descripcion del campo
                    .Documentation = "Directorio donde se depositan los archivos XML procesados"    'Documentación del campo
                    .FieldName = "DirectorioDeSalida"             'Nombre del campo
                    .FieldType = "TEXTO"                    'Tipo de campo NUMERO,TEXTO,DTPICKER,MEMO
                    .isMandatory = False                     'Determina si el campo es obligatorio
                    .Length = 1000                           'Longitud del campo
                    .Letter = ""                            'Letra del campo para poder obtenerlo via macro
                    .Read_Only = False                      'Determina si el campo es de solo lectura
                    .SectionType = "E"                      'Seccion del registro
                    .TabIndex = 50                          'Indice del tabulador
                    .Width = 500
                End With
                fields.Add(field)
                Return fields
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_XMLNavisionBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim strComment As String = "Book para almacenar la configuración de la interfaz con XML de Navision"
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Dim tpl As New CoreFoundation.eBook.BusinessLayer.CLS_Template

                With BookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "Confiuguración Interfaz Navision"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
                End With

                With tpl
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, strComment, tpl)
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_XMLNavisionBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        Public Function GetDocumentId() As Integer
            Dim XMLNavisionDAO As New CLS_XMLNavisionDAO
            Return XMLNavisionDAO.GetDocumentId()
        End Function

        ''' <summary>
        ''' Reads the stored Navision configuration through a new DAO and keeps that DAO in
        ''' m_ConfigurationNavisionDAO.
        ''' </summary>
        Public Function LoadGeneralConfiguracion() As CLS_XMLNavisionInfo

            m_ConfigurationNavisionDAO = New CLS_XMLNavisionDAO
            Return m_ConfigurationNavisionDAO.NavisionConfiguration()

        End Function

        ''' <summary>
        ''' Imports one invoice XML. It expects an "Invoice" table whose first row holds currencyID,
        ''' referencenumber and sellToPersonalaccountID, and a "Lines" table with quantity, Type,
        ''' accountID and amountForeignCurrency. Errors are reported and never rethrown, so a caller
        ''' looping over a folder goes on with the next file.
        ''' </summary>
        Public Sub ImportXMLMGARZA(fileInfo As FileInfo, NavisionConfigInfo As CLS_XMLNavisionInfo)
            Dim dtInvoice As New DataTable
            Dim dtLines As New DataTable
            Dim operacionInfo As CLS_OperacionInfo
            Dim tipocomprobanteBAL As CLS_TipoComprobanteBAL
            Dim sucursalBAL As CLS_SucursalBAL
            Dim serieBAL As CLS_SerieBAL
            Dim operacionDetalleInfo As CLS_OperacionDetalleInfo
            Dim operacionBAL As CLS_OperacionBAL


            Try
                ' A missing or zero-length file skips the read. dtInvoice then stays an empty
                ' table, Rows(0) below throws, and control lands in the Catch.
                If Not fileInfo Is Nothing AndAlso fileInfo.Length > 0 Then
                    Dim Reader As New FileInfo(fileInfo.FullName)
                    Dim dsMain As New DataSet

                    ' ReadXml names each table after its repeated element, which is where
                    ' "Invoice" and "Lines" come from. Column types are inferred from the values.
                    dsMain.ReadXml(Reader.FullName, XmlReadMode.InferTypedSchema)

                    If Not dsMain Is Nothing AndAlso dsMain.Tables.Count > 0 Then
                        ' If the XML has no Invoice element, this is Nothing and its first use
                        ' below throws into the Catch.
                        dtInvoice = dsMain.Tables("Invoice")
                        dtLines = dsMain.Tables("Lines")
                    End If


                End If
                ' Payment terms, form and method come from the configuration. Currency and both
                ' reference numbers come only from the first Invoice row, so any later Invoice
                ' rows are ignored.
                operacionInfo = New CLS_OperacionInfo
                operacionInfo.FechaFactura = Now
                operacionInfo.FormaPago = NavisionConfigInfo.FormaPago
                operacionInfo.CondicionesPago = NavisionConfigInfo.CondicionesPago
                operacionInfo.MetodoPago = NavisionConfigInfo.MetodoPago
                operacionInfo.Moneda = CStr(dtInvoice.Rows(0)("currencyID".ToString()))
                operacionInfo.Paridad = CDec(NavisionConfigInfo.Paridad)
                operacionInfo.NumeroControl = dtInvoice.Rows(0)("referencenumber").ToString
                operacionInfo.NumeroOrden = dtInvoice.Rows(0)("sellToPersonalaccountID").ToString

                tipocomprobanteBAL = New CLS_TipoComprobanteBAL
                ' The voucher type is looked up by key "F", and its Descripcion is then also set
                ' to "F".
                operacionInfo.TipoComprobante = tipocomprobanteBAL.GetTipoComprobanteByClave("F")
                operacionInfo.TipoComprobante.Descripcion = "F"

                sucursalBAL = New CLS_SucursalBAL
                operacionInfo.Sucursal = sucursalBAL.GetSucursal(NavisionConfigInfo.Sucursal)

                serieBAL = New CLS_SerieBAL
                operacionInfo.Serie = serieBAL.GetSeriesBySerie(NavisionConfigInfo.Serie)
                ' The issuing place is the same branch object as Sucursal.
                operacionInfo.ExpedidoEn = operacionInfo.Sucursal

                ' Stores the source file name on the operation so the saved invoice can be traced
                ' back to its XML.
                operacionInfo.Observaciones1 = fileInfo.Name


                ' Empties the detail first so the saved lines are exactly the lines in this file.
                operacionInfo.Detalle.Clear()

                If Not dtLines Is Nothing AndAlso dtLines.Rows.Count > 0 Then

                    For Each dr As DataRow In dtLines.Rows
                        operacionDetalleInfo = New CLS_OperacionDetalleInfo
                        With operacionDetalleInfo
                            ' Importe takes amountForeignCurrency as it is, and ValorUnitario is
                            ' that amount divided by Cantidad. For example, quantity 2 with
                            ' amount 100 gives ValorUnitario 50 and Importe 100.
                            .Cantidad = CDec(dr("quantity"))
                            .Descripcion = String.Format("{0}, {1}", dr("Type"), dr("accountID"))
                            .ValorUnitario = If(.Cantidad <> 0, CDec(dr("amountForeignCurrency")) / .Cantidad, CDec(dr("amountForeignCurrency")))
                            .Importe = CDec(dr("amountForeignCurrency"))
                            .Unidades = "Servicio"
                        End With

                        operacionInfo.Detalle.Add(operacionDetalleInfo)

                        ' Running sum: lines of 100 and 50 give a Subtotal of 150. TotalIva is
                        ' held at 0, so these invoices carry no VAT.
                        operacionInfo.Subtotal = CDec(operacionInfo.Subtotal + operacionDetalleInfo.Importe)
                        operacionInfo.TotalIva = CDec(0)
                    Next

                Else

                    ' With no lines, nothing is saved and the file is not moved, so it stays where
                    ' it was. The message box blocks until the user closes it.
                    MessageBox.Show(String.Format("No se encontraron detalles en el archivo: {0}", fileInfo.FullName))
                    Return
                End If

                ' Continuing the example, TotalImporte = 150 + 0 = 150.
                operacionInfo.TotalImporte = CDec(operacionInfo.Subtotal + operacionInfo.TotalIva)
                ' BookId comes from the series found for the configured Serie. If that lookup
                ' yields nothing, this throws into the Catch before anything is saved.
                operacionInfo.BookId = operacionInfo.Serie.BookId
                operacionBAL = New CLS_OperacionBAL()
                ' Save runs before the move. If Save throws, the XML is not filed as processed and
                ' takes the error route in the Catch instead.
                operacionBAL.Save(operacionInfo.Serie, operacionInfo)

                Dim strPathDestino As String
                Dim strDestinoNuevo As String

                ' The target is the output folder, then "_yyyyMM" of the current date, then the
                ' series and "\". This gives one folder per month and series. The month is the
                ' month of the import, not of the invoice.
                strPathDestino = String.Format("{0}{1}\{2}", mod_path_(NavisionConfigInfo.DirectorioSalida), Format(Now, "_yyyyMM"), operacionInfo.Serie.Serie + "\")

                ' CreateDirectory also creates any missing parent folders.
                If Not (Directory.Exists(strPathDestino)) Then
                    Directory.CreateDirectory(strPathDestino)
                End If
                strDestinoNuevo = Path.Combine(strPathDestino, fileInfo.Name)

                ' File.Move throws when the target already exists. Deleting it first means a
                ' re-imported file with the same name replaces the earlier copy.
                If (File.Exists(strDestinoNuevo)) Then
                    File.Delete(strDestinoNuevo)
                End If

                File.Move(fileInfo.FullName, String.Format("{0}{1}", mod_path_(strPathDestino), fileInfo.Name))

            Catch ex As Exception
                ' The file name and the "error" folder under the output directory go to
                ' CoreException_MoverArchivosImportacion_AError. The message is passed to
                ' SetNewMensaje instead of being thrown.
                Dim Message As String = String.Format("ErrorImportacion: {0}: {1}", fileInfo.Name, ex.Message)
                Dim MyMsg As CoreException
                MyMsg = New CoreException(ex.Message, Message)

                CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name, String.Format("{0}\error", mod_path_(NavisionConfigInfo.DirectorioSalida)))

                SetNewMensaje(Message)

            End Try
        End Sub
    End Class
End Namespace
