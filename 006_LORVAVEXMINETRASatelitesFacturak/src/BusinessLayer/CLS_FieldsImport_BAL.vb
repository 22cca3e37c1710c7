' Manages import mappings that link a product's source book to a destination book, each mapping
' carrying a list of field-to-field details. Persistence goes through a data-layer object created
' in the constructor, whose connection string the property reads and writes. The CSV import reads
' an embedded resource into a DataTable and deletes every stored mapping for each product the file
' names. It then groups the rows by product, source book and destination book, and saves one
' mapping per group with its details. GetBookStructure and GetTemplateFieldCollection describe the
' same mapping as a book template with header and detail fields.
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects


Namespace BusinessLayer
    Public Class CLS_FieldsImport_BAL
        ''' <summary>
        ''' Used as the template version in GetBookStructure.
        ''' </summary>
        Public Const Version = "1.0.0.0"
        ''' <summary>
        ''' Serves as both the book name and the template description.
        ''' </summary>
        Public Const BookName = "gFieldsImport"
        ''' <summary>
        ''' Created in the constructor and used by every data call, so a change through
        ''' ConnectionString affects all later calls.
        ''' </summary>
        Private FieldsImportDAL As DataLayer.CLS_FieldsImport_DAL

        Public Property ConnectionString() As String
            Get
                Return Me.FieldsImportDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                Me.FieldsImportDAL.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' An omitted connection string is passed to the data layer unchanged; it can be set later
        ''' through ConnectionString.
        ''' </summary>
        Public Sub New(Optional ConnectionString As String = "")
            FieldsImportDAL = New DataLayer.CLS_FieldsImport_DAL(ConnectionString)
        End Sub

        Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_FieldsImport_Info
            Try
                Return Me.FieldsImportDAL.GetEntityObject(Id)
            Catch ex As Exception
                ' The rethrown exception keeps only the original message, not its type or inner
                ' exception.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns the data layer's Insert result when ID is 0 and its Update result otherwise; a
        ''' Nothing argument skips both and returns 0.
        ''' </summary>
        Public Function Save(FieldsImportInfo As EntityObjects.CLS_FieldsImport_Info) As Integer
            Try
                If FieldsImportInfo IsNot Nothing Then
                    If FieldsImportInfo.ID = 0 Then
                        Return Me.FieldsImportDAL.Insert(FieldsImportInfo)
                    Else
                        Return Me.FieldsImportDAL.Update(FieldsImportInfo)
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return 0
        End Function

        ''' <summary>
        ''' The import calls this together with DeleteDetailTable for each stored mapping ID. Unlike
        ''' the methods above, errors here propagate unwrapped.
        ''' </summary>
        Public Function DeleteHeaderTable(Id As Integer) As Integer
            Return Me.FieldsImportDAL.DeleteHeaderTable(Id)
        End Function
        Public Function DeleteDetailTable(Id As Integer) As Integer
            Return Me.FieldsImportDAL.DeleteDetailTable(Id)
        End Function
        Public Function GetFieldsByProduct(productName As String) As List(Of EntityObjects.CLS_FieldsImport_Info)
            Return Me.FieldsImportDAL.GetFieldsByProduct(productName)
        End Function


        ''' <summary>
        ''' Builds an all-string table whose column names come from the first line, copying the
        ''' first seven values of each later line by position.
        ''' </summary>
        Private Function LeerCSVaDT(FileContent As String) As DataTable
            Dim RowNumber As Integer = 0

            Try
                Dim dtEq As New DataTable("Equivalencias")
                ' Carriage returns are dropped so CRLF and LF line endings split into the same
                ' lines.
                Dim rows = FileContent.Replace(vbCr, String.Empty).Split(vbLf)
                ' The import later looks up columns named Producto, BookOrigen, BookDestino,
                ' CampoOrigen, CampoDestino, TipoCampo and Parametro, so the header line must use
                ' these names.
                Dim headers = rows(0).Split(","c)


                'Leer las columnas
                For Each header As String In headers
                    Dim dc As New DataColumn()
                    dc.ColumnName = header
                    dc.DataType = GetType(String)
                    dtEq.Columns.Add(dc)
                Next

                'Leer renglones
                For RowNumber = 1 To rows.Length - 2
                    Dim row As String = rows(RowNumber)

                    ' Values are split on every comma and read by position. Each line needs at
                    ' least seven values and the header at least seven columns, or the assignments
                    ' below throw inside the Try.
                    Dim rowColumns As String() = row.Split(","c)
                    Dim dataRow As DataRow = dtEq.NewRow()

                    dataRow(0) = rowColumns(0)
                    dataRow(1) = rowColumns(1)
                    dataRow(2) = rowColumns(2)
                    dataRow(3) = rowColumns(3)
                    dataRow(4) = rowColumns(4)
                    dataRow(5) = rowColumns(5)
                    dataRow(6) = rowColumns(6)

                    dtEq.Rows.Add(dataRow)
                Next

                Return dtEq
            Catch ex As Exception
                ' RowNumber points at the failing line in the split array, or stays 0 when the
                ' header step failed; the original message is dropped.
                Throw New Exception($"Error En El Indice {RowNumber}")
            End Try

        End Function

        ''' <summary>
        ''' File holds the CSV text itself, not a path.
        ''' </summary>
        Private Sub ImportarCSVsABookDeEquivalencias(File As String)
            Try
                Dim BookdalInfo As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                Dim dtEQ = LeerCSVaDT(File)

                ' Distinct products decide which stored mappings are cleared. Distinct
                ' product/source/destination triples decide which mappings are created, one per
                ' triple.
                Dim dtProd As DataTable = dtEQ.DefaultView.ToTable(True, "Producto")
                Dim dtBookOrigen As DataTable = dtEQ.DefaultView.ToTable(True, "Producto", "BookOrigen", "BookDestino")


                ' borrar todos importadores para empezar a cargar
                If dtProd IsNot Nothing AndAlso dtProd.Rows.Count > 0 Then
                    For Each row As DataRow In dtProd.Rows()
                        Dim lstFilds = GetFieldsByProduct(row("Producto").ToString())

                        If lstFilds IsNot Nothing AndAlso lstFilds.Count > 0 Then
                            For Each FieldImport As EntityObjects.CLS_FieldsImport_Info In lstFilds
                                DeleteHeaderTable(FieldImport.ID)
                                DeleteDetailTable(FieldImport.ID)
                            Next
                        End If
                    Next
                End If

                For j = 0 To dtBookOrigen.Rows.Count - 1
                    Dim rowFieldsImport = dtBookOrigen.Rows(j)
                    ' ID is not set here, so Save takes the Insert branch as long as a new
                    ' object's ID is 0.
                    Dim fieldsImport1 As New EntityObjects.CLS_FieldsImport_Info
                    Dim fieldsImportDetail As EntityObjects.CLS_FieldsImportDetail_Info

                    fieldsImport1.Producto = rowFieldsImport("Producto").ToString
                    fieldsImport1.BookOrigen = rowFieldsImport("BookOrigen").ToString
                    fieldsImport1.BookDestino = rowFieldsImport("BookDestino").ToString

                    ' A source book whose name contains DET, in any letter case, resolves the
                    ' destination's detail table name. Any other source book resolves its header
                    ' table name.
                    If rowFieldsImport("BookOrigen").ToString().ToUpper().Contains("DET") Then
                        fieldsImport1.BookDestinoInterno = BookdalInfo.GetDetailTableName(rowFieldsImport("BookDestino").ToString())
                    Else
                        fieldsImport1.BookDestinoInterno = BookdalInfo.GetHeaderTableName(rowFieldsImport("BookDestino").ToString())
                    End If

                    fieldsImport1.Detalle = New List(Of EntityObjects.CLS_FieldsImportDetail_Info)

                    ' Matched on product, source book and target book, so only rows of this
                    ' mapping are attached. Single quotes are doubled inside the filter literals.
                    For Each rowDETALLES As DataRow In dtEQ.Select($"Producto = '{rowFieldsImport("Producto").ToString().Replace("'", "''")}' AND BookOrigen = '{rowFieldsImport("BookOrigen").ToString().Replace("'", "''")}' AND BookDestino = '{rowFieldsImport("BookDestino").ToString().Replace("'", "''")}'")
                        fieldsImportDetail = New EntityObjects.CLS_FieldsImportDetail_Info
                        fieldsImportDetail.CampoOrigen = rowDETALLES("CampoOrigen").ToString
                        fieldsImportDetail.CampoDestino = rowDETALLES("CampoDestino").ToString
                        fieldsImportDetail.TipoCampo = rowDETALLES("TipoCampo").ToString
                        fieldsImportDetail.Parametro = rowDETALLES("Parametro").ToString
                        fieldsImport1.Detalle.Add(fieldsImportDetail)
                    Next
                    ' Each mapping is saved together with all its details, and the returned value
                    ' is not used.
                    Me.Save(fieldsImport1)

                Next

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Sub


        Public Sub ImportarCSV()
            ' Runs the import on the CSV text stored as a project resource.
            ImportarCSVsABookDeEquivalencias(My.Resources.EquivalenciasZalrevik)
        End Sub

        ''' <summary>
        ''' Describes the mapping as a module book whose template is named FieldsImport, using
        ''' BookName and Version. Any failure is rethrown with the method name prefixed.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                Dim OBook_Infoo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                OBook_Infoo.Description = "Campos para importacion"
                OBook_Infoo.IsForModule = True
                OBook_Infoo.Name = BookName

                Dim OTemplate As New CLS_Template("FieldsImport")
                OTemplate.Description = BookName
                OTemplate.Fields = Me.GetTemplateFieldCollection()
                OTemplate.Version = Version

                Return New CLS_BookStructure(AssemblyName, OBook_Infoo, "FieldsImport", OTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure:  {0}", ex.Message))
            End Try
        End Function

        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim OTemplateField_Collection As New CLS_Template_Field_Collection()

            ' Each string holds 15 comma-separated values in the order read below: X, Y, field
            ' name, description, type, width, length, mandatory, base field, hidden, multiline,
            ' read-only, e-mail, default value and section. For example, the first string gives X
            ' 0, Y 20, width 112, length 100 and section E.
            Dim fieldsBookInfo As New List(Of String)
            fieldsBookInfo.Add(String.Format("{0},{1},{2},Producto,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 20, "Producto", 112, 100))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},BookOrigen,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 40, "BookOrigen", 112, 100))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},BookDestino,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 60, "BookDestino", 112, 100))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},BookDestinoInterno,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 80, "BookDestinoInterno", 112, 100))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},CampoOrigen,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 100, "CampoOrigen", 112, 100))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},CampoDestino,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 120, "CampoDestino", 112, 50))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},TipoCampo,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 140, "TipoCampo", 112, 50))
            fieldsBookInfo.Add(String.Format("{0},{1},{2},Parametro,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 160, "Parametro", 112, 50))

            Dim n As Integer = 0
            ' TabIndex grows by 5 per field, so the eight fields get 5, 10 and so on up to 40, in
            ' list order.
            Dim sumNum As Integer = 5

            For Each row In fieldsBookInfo
                Dim OTemplateField_Fields As New CLS_Template_Fields
                Dim aFields() = row.Split(","c)
                n = n + (sumNum)

                OTemplateField_Fields.Coord_X = Convert.ToInt32(aFields(0))
                OTemplateField_Fields.Coord_Y = Convert.ToInt32(aFields(1))
                OTemplateField_Fields.TabIndex = n
                OTemplateField_Fields.FieldName = aFields(2)
                OTemplateField_Fields.Description = aFields(3)


                ' Only Texto appears in this list; a type with no matching case leaves FieldType
                ' unset.
                Select Case aFields(4)
                    Case "Texto" : OTemplateField_Fields.FieldType = "TEXTO"
                    Case "Clave" : OTemplateField_Fields.FieldType = "CLAVE"
                    Case "Numero"
                        OTemplateField_Fields.FieldType = "NUMERO"
                        OTemplateField_Fields.Letter = ""
                    Case "Fecha" : OTemplateField_Fields.FieldType = "FECHA"
                    Case "Archivo" : OTemplateField_Fields.FieldType = "ARCHIVO"
                    Case "SINO" : OTemplateField_Fields.FieldType = "SINO"

                End Select

                OTemplateField_Fields.Width = Convert.ToInt32(aFields(5))
                ' A value of 0 for length or base field leaves that property at whatever the new
                ' field object starts with.
                If aFields(6) <> "0" Then OTemplateField_Fields.Length = Convert.ToInt32(aFields(6))
                OTemplateField_Fields.isMandatory = (aFields(7) = "Si")
                If aFields(8) <> "0" Then OTemplateField_Fields.BaseField = Convert.ToInt32(aFields(8))
                OTemplateField_Fields.Hide = (aFields(9) = "Si")
                OTemplateField_Fields.MultiLine = (aFields(10) = "Si")
                OTemplateField_Fields.Read_Only = (aFields(11) = "Si")
                OTemplateField_Fields.IsEmail = (aFields(12) = "Si")
                ' Index 13 is empty in every entry here, yet the split still yields 15 values, so
                ' the section letter stays at index 14.
                OTemplateField_Fields.DefaultValue = aFields(13)

                ' E marks the four mapping-level fields and D the four per-detail fields, matching
                ' the header and detail tables. Either letter sets ActualizaChecka; any other
                ' letter leaves both SectionType and ActualizaChecka unset.
                If aFields(14) = "E" Then
                    OTemplateField_Fields.SectionType = "E"c
                    OTemplateField_Fields.ActualizaChecka = True

                ElseIf aFields(14) = "D" Then
                    OTemplateField_Fields.SectionType = "D"c
                    OTemplateField_Fields.ActualizaChecka = True
                End If

                OTemplateField_Collection.Add(OTemplateField_Fields)

            Next

            Return OTemplateField_Collection

        End Function
    End Class
End Namespace
