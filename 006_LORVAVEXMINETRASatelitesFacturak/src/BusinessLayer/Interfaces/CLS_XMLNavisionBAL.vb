' Defines the Navision interface's configuration book and imports a Navision XML invoice file as a
' saved operation. GetBookStructure wraps the nine fields from GetFieldCollectionStructure in a
' book named by BookName. LoadGeneralConfiguracion reads the stored settings into a
' CLS_XMLNavisionInfo. ImportXMLMGARZA takes one file plus those settings and builds a header from
' the first Invoice row, one detail per Lines row, then saves the operation and moves the file
' into a month-and-series folder under the output directory. Import failures are not rethrown: the
' file goes to an error folder and a message is posted.
Imports System.Xml

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces
Public Class CLS_XMLNavisionBAL
    Public Const BookName As String = "NavisionCfg"

    ''' <summary>
    ''' Set by LoadGeneralConfiguracion, which replaces it on every call; no other shown method
    ''' reads it.
    ''' </summary>
    Private m_ConfigurationNavisionDAO As CLS_XMLNavisionDAO

    Private dtCatalagoProductos As DataTable

    ''' <summary>
    ''' The first seven fields sit at X 5, with Y rising by 20 (5 to 125) and TabIndex rising by 5
    ''' (0 to 30). The two directory fields move to X 25 at Y 145 and 165, share TabIndex 50, are
    ''' 500 wide with length 1000, and are the only optional ones. NUMERO fields take letters A, B
    ''' and C in order, and TEXTO fields get an empty letter.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try

            Dim p_FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
            Dim p_Field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 5
            ' CStr(1) yields "1", the same text form the other numeric defaults use.
            p_Field.DefaultValue = CStr(1)
            p_Field.Description = "Id Sucursal"
            p_Field.Documentation = "Establece el id de la sucursal a utilizar para la interfaz."
            p_Field.FieldName = "SucursalId"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "A"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 0
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 25
            p_Field.Description = "Serie"
            p_Field.Documentation = "Establece la serie que se utilizará en la interfaz."
            p_Field.FieldName = "Serie"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 5
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 45
            p_Field.DefaultValue = "30 Dias"
            p_Field.Description = "Condiciones Pago"
            p_Field.Documentation = "Establece las condiciones de pago otorgadas para este cliente."
            p_Field.FieldName = "CondicionesPago"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 10
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 65
            p_Field.DefaultValue = "Pago en una sola exhibición"
            p_Field.Description = "Forma de Pago"
            p_Field.Documentation = "Establece la forma en la cual se realizará el pago de esta factura."
            p_Field.FieldName = "FormaPago"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 15
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 85
            p_Field.DefaultValue = "Efectivo"
            p_Field.Description = "Metodo de Pago"
            p_Field.Documentation = "Establece el método de pago que se utilizará para pagar esta factura."
            p_Field.FieldName = "MetodoPago"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 20
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 105
            ' Default 3 here; the QR layout uses 2 for the same field name.
            p_Field.DefaultValue = "3"
            p_Field.Description = "ISH Porciento"
            p_Field.Documentation = "Establece el porcentaje de impuesto sobre hospedaje que se utilizará en esta interface."
            p_Field.FieldName = "ISHPorciento"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "B"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 25
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 5
            p_Field.Coord_Y = 125
            p_Field.DefaultValue = "1"
            p_Field.Description = "Paridad"
            p_Field.Documentation = "Establece el tipo de cambio a utilizar en esta interface."
            p_Field.FieldName = "Paridad"
            p_Field.FieldType = "NUMERO"
            p_Field.isMandatory = True
            p_Field.Length = 50
            p_Field.Letter = "C"
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 30
            p_FieldCollection.Add(p_Field)

            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 25
            p_Field.Coord_Y = 145
            p_Field.Description = "Directorio de Entrada"
            p_Field.Documentation = "Directorio donde se almacenan los XML a procesar por la interfaz"
            p_Field.FieldName = "DirectorioDeEntrada"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = False
            p_Field.Length = 1000
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            p_Field.TabIndex = 50
            p_Field.Width = 500
            p_FieldCollection.Add(p_Field)


            p_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            p_Field.Coord_X = 25
            p_Field.Coord_Y = 165
            p_Field.Description = "Directorio de Salida"
            p_Field.Documentation = "Directorio donde se depositan los archivos XML procesados"
            p_Field.FieldName = "DirectorioDeSalida"
            p_Field.FieldType = "TEXTO"
            p_Field.isMandatory = False
            p_Field.Length = 1000
            p_Field.Letter = ""
            p_Field.Read_Only = False
            p_Field.SectionType = "E"
            ' This has the same TabIndex 50 as the input directory field, so TabIndex alone does
            ' not order these two fields.
            p_Field.TabIndex = 50
            p_Field.Width = 500
            p_FieldCollection.Add(p_Field)

            Return p_FieldCollection

        Catch ex As System.Exception
            ' Only the prefixed text reaches the caller; the original exception object is not
            ' attached.
            Dim msg As String = String.Format("CLS_XMLNavisionBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Built the same way as the other interface books: info with both folios at 1 and the global
    ''' user's login, plus a template described by BookName holding the nine-field layout. A failure
    ''' from the field builder is prefixed a second time here.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            ' create the information of the book
            Dim p_Description As String = "Book para almacenar la configuración de la interfaz con XML de Navision"
            Dim p_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            p_BookInfo.ActualFolio = 1
            p_BookInfo.InitialFolio = 1
            p_BookInfo.LastUser = gUsuario.Login
            p_BookInfo.Name = BookName
            p_BookInfo.Description = "Confiuguración Interfaz Navision"
            p_BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

            ' Create its template
            Dim p_Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            p_Template.Description = BookName
            p_Template.Fields = GetFieldCollectionStructure()

            ' create the book
            Dim p_book As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure( _
                                                AssemblyName, _
                                                p_BookInfo, _
                                                p_Description, _
                                                p_Template)

            ' return the book
            Return p_book
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_XMLNavisionBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Creates a new DAO per call; with no Try, errors pass straight to the caller.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Dim _dao As New CLS_XMLNavisionDAO
        Return _dao.GetDocumentId
    End Function

    ''' <summary>
    ''' Replaces m_ConfigurationNavisionDAO with a new DAO each time and returns that DAO's
    ''' NavisionConfiguration result, which is the type ImportXMLMGARZA takes as its second
    ''' argument.
    ''' </summary>
    Public Function LoadGeneralConfiguracion() As CLS_XMLNavisionInfo
        Me.m_ConfigurationNavisionDAO = New CLS_XMLNavisionDAO
        Return Me.m_ConfigurationNavisionDAO.NavisionConfiguration()
    End Function

    ''' <summary>
    ''' Turns one XML file into one saved operation. The order matters: the operation is saved
    ''' before the file is moved, so a save failure sends the file down the error path instead of
    ''' into the processed folder. A file with no detail rows is neither saved nor moved.
    ''' </summary>
    Public Sub ImportXMLMGARZA(ByVal fileInfo As System.IO.FileInfo, ByVal NavisionConfigInfo As CLS_XMLNavisionInfo)
        Dim dtHdr As New DataTable
        Dim dtDtl As New DataTable
        Try
            ' A zero-length file skips reading and leaves dtHdr as the empty table created above.
            ' The first header read below then throws, and the Catch handles the file.
            If Not fileInfo Is Nothing AndAlso fileInfo.Length > 0 Then
                Dim fiArchivo As New FileInfo(fileInfo.FullName)
                Dim dsXml As New DataSet
                ' InferTypedSchema infers column types from the XML content, and the tables are
                ' named after the elements they come from, which is why header and lines are
                ' fetched as Invoice and Lines. A name that is absent gives Nothing: a missing
                ' Invoice table fails at the first header read, and a missing Lines table reaches
                ' the no-details message.
                dsXml.ReadXml(fiArchivo.FullName, XmlReadMode.InferTypedSchema)
                If Not dsXml Is Nothing AndAlso dsXml.Tables.Count > 0 Then
                    dtHdr = dsXml.Tables("Invoice")
                    dtDtl = dsXml.Tables("Lines")
                End If
            End If

            Dim operacion As New CLS_OperacionInfo
            ' The invoice date is the moment of import, not a value taken from the file.
            operacion.FechaFactura = Now
            operacion.FormaPago = NavisionConfigInfo.FormaPago
            operacion.CondicionesPago = NavisionConfigInfo.CondicionesPago
            operacion.MetodoPago = NavisionConfigInfo.MetodoPago

            ' Header values come only from the first Invoice row; any further Invoice rows are
            ' ignored.
            operacion.Moneda = CStr(dtHdr.Rows(0)("currencyID".ToString))
            ' The exchange rate is the one configured for this interface.
            operacion.Paridad = NavisionConfigInfo.Paridad
            operacion.NumeroControl = dtHdr.Rows(0)("referencenumber").ToString

            operacion.NumeroOrden = dtHdr.Rows(0)("sellToPersonalaccountID").ToString

            Dim _Tipo As New CLS_TipoComprobanteBAL
            ' The type is looked up by key F, and then its Descripcion is overwritten with F on
            ' the returned object.
            operacion.TipoComprobante = _Tipo.GetTipoComprobanteByClave("F")
            operacion.TipoComprobante.Descripcion = "F"

            Dim _Sucursal As New CLS_SucursalBAL
            ' Branch and series are resolved from the configured values. ExpedidoEn points to the
            ' same branch object, and Observaciones1 keeps the file name without its folder.
            operacion.Sucursal = _Sucursal.GetSucursal(NavisionConfigInfo.Sucursal)
            Dim _series As New CLS_SerieBAL
            operacion.Serie = _series.GetSeriesBySerie(NavisionConfigInfo.Serie)
            operacion.ExpedidoEn = operacion.Sucursal
            operacion.Observaciones1 = fileInfo.Name


            ' Cleared before filling, so the detail list holds only this file's rows.
            operacion.Detalle.Clear()
            If Not dtDtl Is Nothing AndAlso dtDtl.Rows.Count > 0 Then
                For Each Row As DataRow In dtDtl.Rows
                    Dim detalle As New CLS_OperacionDetalleInfo
                    ' Each CDec needs the column present and convertible; a missing or non-numeric
                    ' value throws, and the Catch handles the whole file with nothing saved.
                    detalle.Cantidad = CDec(Row("quantity"))
                    ' Joins Type and accountID with a comma and a space; for example, Type Room
                    ' and accountID 101 give "Room, 101".
                    detalle.Descripcion = $"{Row("Type")}, {Row("accountID")}"
                    ' Amount takes amountForeignCurrency, and the unit value is that amount divided
                    ' by quantity. For quantity 2 and amount 150, the line amount is 150 and
                    ' Subtotal grows by 150.
                    detalle.ValorUnitario = If(detalle.Cantidad <> 0, CDec(Row("amountForeignCurrency")) / detalle.Cantidad, CDec(Row("amountForeignCurrency")))
                    detalle.Importe = CDec(Row("amountForeignCurrency"))
                    ' Every line is saved with the fixed unit Servicio.
                    detalle.Unidades = "Servicio"
                    operacion.Detalle.Add(detalle)
                    operacion.Subtotal += detalle.Importe
                    ' TotalIva is reset to 0 on each row, so the total below equals the subtotal;
                    ' lines of 150 and 50 give Subtotal 200 and TotalImporte 200.
                    operacion.TotalIva = 0
                Next
            Else
                ' With no Lines table or no rows, a message box is shown and the method returns,
                ' so nothing is saved and the file stays where it was.
                MessageBox.Show($"No se encontraron detalles en el archivo: {fileInfo.FullName}")
                Exit Sub
            End If

            operacion.TotalImporte = operacion.Subtotal + operacion.TotalIva
            ' The book id comes from the series found above; if no series was returned this
            ' throws, and the file goes to the error path.
            operacion.BookId = operacion.Serie.BookId

            Dim dao As New CLS_OperacionBAL
            dao.Save(operacion.Serie, operacion)

            ' The folder is mod_path_ applied to the configured output directory, directly
            ' followed by an underscore with a four-digit year and two-digit month, then the
            ' series name, so processed files are grouped by import month and series.
            Dim sDir As String = $"{mod_path_(NavisionConfigInfo.DirectorioSalida)}{Format(Now, "_yyyyMM")}\{operacion.Serie.Serie}\"
            ' CreateDirectory also creates any missing parent folders.
            If Not System.IO.Directory.Exists(sDir) Then System.IO.Directory.CreateDirectory(sDir)

            'Mover Archivo
            Dim sDestFile = Path.Combine(sDir, fileInfo.Name)
            ' File.Move throws when the destination exists, so an earlier file with the same name
            ' is deleted first and the new one replaces it.
            If (System.IO.File.Exists(sDestFile)) Then System.IO.File.Delete(sDestFile)
            System.IO.File.Move(fileInfo.FullName, $"{mod_path_(sDir)}{fileInfo.Name}")
        Catch ex As Exception
            ' The error is not rethrown. The file is moved to the error folder, the text
            ' "ErrorImportacion: name: message" is posted through SetNewMensaje, and the method
            ' returns normally to its caller.
            Dim msg As String = String.Format("ErrorImportacion: {0}: {1}", fileInfo.Name, ex.Message)
            ex = New CoreException(ex.Message, msg)
            ' The error folder is the output directory passed through mod_path_ with \error
            ' appended.
            Call CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name, $"{mod_path_(NavisionConfigInfo.DirectorioSalida)}\error")
            SetNewMensaje(msg)
        End Try
    End Sub

End Class
End Namespace
