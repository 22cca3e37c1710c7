' Stores and loads mappings that tie a product's source book and fields to a destination book and
' fields, and describes that mapping book to the eBOOK framework. Persistence goes through a DAL
' object made in the constructor, which the ConnectionString property reads and writes. On import,
' ImportarCSV hands embedded CSV text to ImportarCSVsABookDeEquivalencias. That method parses the
' text with LeerCSVaDT and deletes the stored records of every product it finds. It then saves one
' header entity per distinct product/origin/destination triple, with its detail rows, through
' Save. GetBookStructure builds the book description, taking its field layout from
' GetTemplateFieldCollection.
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK


Namespace BusinessLayer
Public Class CLS_FieldsImport_BAL
    Public Const Version As String = "1.0.0.0"
    Public Const BookName As String = "gFieldsImport"
    ''' <summary>
    ''' Created in the constructor, so it exists before any member can reach it; every data
    ''' operation here goes through it.
    ''' </summary>
    Private FieldsImportDAL As DataLayer.CLS_FieldsImport_DAL

    ''' <summary>
    ''' Passes through to the DAL, so setting it after construction replaces the value given to New.
    ''' </summary>
    Public Property ConnectionString As String
        Set(value As String)
            FieldsImportDAL.ConnectionString = value
        End Set
        Get
            Return FieldsImportDAL.ConnectionString
        End Get
    End Property

    Public Sub New(Optional ConnectionString As String = "")
        FieldsImportDAL = New DataLayer.CLS_FieldsImport_DAL(ConnectionString)
    End Sub

    ''' <summary>
    ''' Callers get a plain Exception carrying only the original message, not the original exception
    ''' type.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_FieldsImport_Info
        Try
            Return FieldsImportDAL.GetEntityObject(Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' An ID of 0 marks a new record, so it is inserted; any other ID updates. A Nothing argument
    ''' returns 0 and touches no data; otherwise the DAL's return value comes back unchanged.
    ''' </summary>
    Public Function Save(FieldsImportInfo As EntityObjects.CLS_FieldsImport_Info) As Integer
        Try
            If FieldsImportInfo IsNot Nothing Then
                If FieldsImportInfo.ID = 0 Then
                    Return FieldsImportDAL.Insert(FieldsImportInfo)
                Else
                    Return FieldsImportDAL.Update(FieldsImportInfo)
                End If
            End If
            Return 0
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The import calls this and DeleteDetailTable for each stored record of a product, to clear it
    ''' before reinserting.
    ''' </summary>
    Public Function DeleteHeaderTable(Id As Integer) As Integer
        Return FieldsImportDAL.DeleteHeaderTable(Id)
    End Function

    Public Function DeleteDetailTable(Id As Integer) As Integer
        Return FieldsImportDAL.DeleteDetailTable(Id)
    End Function

    Public Function GetFieldsByProduct(productName As String) As List(Of EntityObjects.CLS_FieldsImport_Info)
        Return FieldsImportDAL.GetFieldsByProduct(productName)
    End Function
    ''' <summary>
    ''' Parses CSV text, not a file path, into a table of string columns named by the first line.
    ''' </summary>
    Private Function LeerCSVaDT(FileContent As String) As DataTable
        Dim RenglonNo As Integer
        Try
            Dim DT As New DataTable("Equivalencias")
            ' Removing carriage returns first lets CRLF and LF text split the same way on line
            ' feeds.
            Dim Arreglo() As String = FileContent.Replace(Chr(13), String.Empty).Split(Chr(10))
            Dim Temp() As String
            Temp = Arreglo(0).Split(",")
            For Each Col In Temp
                DT.Columns.Add(New DataColumn() With {.ColumnName = Col, .DataType = GetType(String)})
            Next
            ' The loop stops one short of the last element, which expects the text to end with a
            ' newline. For example, "H\na\nb\n" splits into header, a, b and an empty string, so
            ' rows 1 to 2 are read.
            For RenglonNo = 1 To Arreglo.Length - 2 Step 1
                Temp = Arreglo(RenglonNo).Split(",")
                Dim dr As DataRow = DT.NewRow
                ' Exactly the first seven values are copied, so every data line and the header
                ' need at least seven columns. A shorter line raises an index error, which is
                ' caught below.
                dr.Item(0) = Temp(0)
                dr.Item(1) = Temp(1)
                dr.Item(2) = Temp(2)
                dr.Item(3) = Temp(3)
                dr.Item(4) = Temp(4)
                dr.Item(5) = Temp(5)
                dr.Item(6) = Temp(6)
                DT.Rows.Add(dr)
            Next
            Return DT
        Catch ex As Exception
            ' RenglonNo is the split-line index reached, with 1 being the first line after the
            ' header. It stays 0 if the header itself failed.
            Throw New Exception(String.Format("Error En El Indice {0}", RenglonNo))
        End Try
    End Function

    Private Sub ImportarCSVsABookDeEquivalencias(File As String)
        Try
            Dim Maestra As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Maestra = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim DT As DataTable = LeerCSVaDT(File)
            ' Distinct products drive the deletion pass, and distinct product/origin/destination
            ' triples drive the insert pass.
            Dim DT_Productos As DataTable = DT.DefaultView.ToTable(True, "Producto")
            Dim DT_Books As DataTable = DT.DefaultView.ToTable(True, "Producto", "BookOrigen", "BookDestino")
            ' Every stored record for each product in the CSV is deleted before inserting, so
            ' running the import again replaces the mappings instead of duplicating them.
            If DT_Productos IsNot Nothing AndAlso DT_Productos.Rows.Count > 0 Then
                For Each DR As DataRow In DT_Productos.Rows
                    Dim info As List(Of EntityObjects.CLS_FieldsImport_Info) = GetFieldsByProduct(DR("Producto").ToString())
                    If info IsNot Nothing AndAlso info.Count > 0 Then
                        For Each Book In info
                            Dim Eliminado As Integer = DeleteHeaderTable(Book.ID)
                            Dim Eliminado2 As Integer = DeleteDetailTable(Book.ID)
                        Next
                    End If
                Next
            End If
            Dim Temp As EntityObjects.CLS_FieldsImport_Info
            Dim TempDet As EntityObjects.CLS_FieldsImportDetail_Info
            For Indice As Integer = 0 To DT_Books.Rows.Count - 1
                Dim DR As DataRow = DT_Books.Rows(Indice)
                Temp = New EntityObjects.CLS_FieldsImport_Info
                Temp.Producto = DR("Producto").ToString
                Temp.BookOrigen = DR("BookOrigen").ToString
                Temp.BookDestino = DR("BookDestino").ToString
                ' An origin book whose name contains "DET" in any letter case maps to the
                ' destination's detail table name; all others map to its header table name.
                If DR("BookOrigen").ToString.ToUpper.Contains("DET") Then
                    Temp.BookDestinoInterno = Maestra.GetDetailTableName(DR("BookDestino").ToString)
                Else
                    Temp.BookDestinoInterno = Maestra.GetHeaderTableName(DR("BookDestino").ToString)
                End If
                Temp.Detalle = New List(Of EntityObjects.CLS_FieldsImportDetail_Info)
                ' Every CSV row matching the current triple becomes one detail entry of that
                ' header.
                For Each DRDET As DataRow In DT.Select(String.Format("Producto = '{0}' AND BookOrigen = '{1}' AND BookDestino = '{2}'", DR("Producto").ToString, DR("BookOrigen").ToString, DR("BookDestino").ToString))
                    TempDet = New EntityObjects.CLS_FieldsImportDetail_Info
                    TempDet.CampoOrigen = DRDET("CampoOrigen").ToString
                    TempDet.CampoDestino = DRDET("CampoDestino").ToString
                    TempDet.TipoCampo = DRDET("TipoCampo").ToString
                    TempDet.Parametro = DRDET("Parametro").ToString
                    Temp.Detalle.Add(TempDet)
                Next
                ' ID is never set, so it stays 0 and Save inserts. The returned value is ignored.
                Save(Temp)
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Sub ImportarCSV()
        ' The CSV comes from a project resource string rather than from the caller.
        ImportarCSVsABookDeEquivalencias(My.Resources.EquivalenciasZalrevik)
    End Sub

    ''' <summary>
    ''' Pairs a module book named by BookName with a "FieldsImport" template whose fields and
    ''' version come from this class.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Try
            Dim BookTemp As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With BookTemp
                .Description = "Campos para importacion"
                .IsForModule = True
                .Name = BookName
            End With
            Dim BookAux As New CoreFoundation.eBook.BusinessLayer.CLS_Template("FieldsImport")
            With BookAux
                .Description = BookName
                .Fields = GetTemplateFieldCollection()
                .Version = Version
            End With
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookTemp, "FieldsImport", BookAux)
        Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure:  {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Each spec string holds comma-separated values in a fixed order. They are X, Y, field name,
    ''' description, type, width, length, mandatory, base field, hide, multiline, read-only, email,
    ''' default value and section.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Dim TemplateFieldsCollection As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Dim Fields As New List(Of String)
        ' The four book-level fields use section E and the four mapping fields use section D. Y
        ' steps by 20 from 20 to 160.
        Fields.Add(String.Format("{0},{1},{2},Producto,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 20, "Producto", 112, 100))
        Fields.Add(String.Format("{0},{1},{2},BookOrigen,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 40, "BookOrigen", 112, 100))
        Fields.Add(String.Format("{0},{1},{2},BookDestino,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 60, "BookDestino", 112, 100))
        Fields.Add(String.Format("{0},{1},{2},BookDestinoInterno,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 80, "BookDestinoInterno", 112, 100))
        Fields.Add(String.Format("{0},{1},{2},CampoOrigen,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 100, "CampoOrigen", 112, 100))
        Fields.Add(String.Format("{0},{1},{2},CampoDestino,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 120, "CampoDestino", 112, 50))
        Fields.Add(String.Format("{0},{1},{2},TipoCampo,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 140, "TipoCampo", 112, 50))
        Fields.Add(String.Format("{0},{1},{2},Parametro,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 160, "Parametro", 112, 50))
        ' Tab indexes are incremented before use, giving 5, 10, and so on up to 40 for the eight
        ' fields.
        Dim tabIndex = 0
        Dim tabIncrement = 5
        For Each item In Fields
            Dim TemplateField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim fieldAttributes = item.Split(",")
            tabIndex += tabIncrement
            TemplateField.Coord_X = Convert.ToInt32(fieldAttributes(0))
            TemplateField.Coord_Y = Convert.ToInt32(fieldAttributes(1))
            TemplateField.TabIndex = tabIndex
            TemplateField.FieldName = fieldAttributes(2)
            TemplateField.Description = fieldAttributes(3)
            ' Only the listed type words set FieldType; any other word leaves it at the object's
            ' default.
            Select Case fieldAttributes(4)
                Case "Texto"
                    TemplateField.FieldType = "TEXTO"
                Case "Clave"
                    TemplateField.FieldType = "CLAVE"
                Case "Numero"
                    TemplateField.FieldType = "NUMERO"
                    TemplateField.Letter = ""
                Case "Fecha"
                    TemplateField.FieldType = "FECHA"
                Case "Archivo"
                    TemplateField.FieldType = "ARCHIVO"
                Case "SINO"
                    TemplateField.FieldType = "SINO"
            End Select
            TemplateField.Width = Convert.ToInt32(fieldAttributes(5))
            ' A "0" length leaves Length unset. These specs give 100 or 50.
            If fieldAttributes(6) <> "0" Then
                TemplateField.Length = Convert.ToInt32(fieldAttributes(6))
            End If
            ' Only the exact text "Si" maps to 1; anything else, including "No", maps to 0.
            TemplateField.isMandatory = If(fieldAttributes(7) = "Si", 1, 0)
            If fieldAttributes(8) <> "0" Then
                TemplateField.BaseField = Convert.ToInt32(fieldAttributes(8))
            End If
            TemplateField.Hide = If(fieldAttributes(9) = "Si", 1, 0)
            TemplateField.MultiLine = If(fieldAttributes(10) = "Si", 1, 0)
            TemplateField.Read_Only = If(fieldAttributes(11) = "Si", 1, 0)
            TemplateField.IsEmail = If(fieldAttributes(12) = "Si", 1, 0)
            ' The empty slot between the last two commas makes the default an empty string.
            TemplateField.DefaultValue = fieldAttributes(13)
            ' Only E or D set the section and ActualizaChecka; any other letter leaves both
            ' untouched.
            If fieldAttributes(14) = "E" Then
                TemplateField.SectionType = "E"c
                TemplateField.ActualizaChecka = True
            ElseIf fieldAttributes(14) = "D" Then
                TemplateField.SectionType = "D"c
                TemplateField.ActualizaChecka = True
            End If
            TemplateFieldsCollection.Add(TemplateField)
        Next
        Return TemplateFieldsCollection
    End Function

End Class

End Namespace
