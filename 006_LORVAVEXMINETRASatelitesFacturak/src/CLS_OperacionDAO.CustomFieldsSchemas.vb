' Extends the operation data-access class with template maintenance, schema lookups and book
' updates. CheckFieldDetailsToAlmacen checks a fixed set of columns against a book's detail table
' and its field records for a template: it inserts any field record that is missing, collects the
' missing physical columns and adds them with one ALTER TABLE at the end. The two schema getters
' find a book by a description pattern, resolve its header or detail table name through
' CLS_MAESTRA, and read zero rows to get only the column layout. GetLastOperacion finds the
' highest control number in a series' header table. The update methods build CLS_FieldValues lists
' and pass them to Functions.UpdateinBook with a book id and record id.
Imports Procnasa.DataAccess.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region " Propiedades Customizadas "


#End Region

#Region " Funciones y Metodos Customizados "


#Region "   Chequeos de campos en el Book "


    ''' <summary>
    ''' Each column in the blocks below goes through two separate checks: whether the physical
    ''' column exists in the detail table, and whether a field record exists for the template. A
    ''' column can pass one check and fail the other, and each case is handled on its own, so
    ''' running this again on the same template adds nothing new.
    ''' </summary>
    Private Function CheckFieldDetailsToAlmacen(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        Const Cmp_Name As String = ""
        Const Doc_Name As String = ""

        ' The returned table is used only for its Columns collection, to decide which physical
        ' columns are still missing.
        Dim objTable As DataTable = GetDetailsTableSchema(BookName)

        ' Nothing is altered or inserted unless the schema came back with at least one column and
        ' TemplateId is positive. A zero or negative template id skips the whole method.
        If objTable IsNot Nothing AndAlso objTable.Columns.Count > 0 AndAlso TemplateId > 0 Then

            ' Collects the definitions of the missing columns as one comma-separated list. For
            ' example, if only Grupo and PrecioPublico are missing it ends as "[Grupo]
            ' varchar(50), [PrecioPublico] float".
            Dim strFields As String = ""
            Dim sqlAlterTable As String
            Dim strColumnDef As String
            Dim strCuencaColumnDef As String
            Dim objField As CLS_DOC_GRL01
            Dim objFieldTemp As CLS_DOC_GRL01
            Dim objFields() As CLS_DOC_GRL01

            Dim ColumnName As String
            Dim Documentacion As String
            Dim Proyecto As String

#Region "   Grupo   "
            'PRDPSS-111

            ColumnName = "Grupo"
            strColumnDef = "[" & ColumnName & "] varchar(50)"
            Documentacion = ""

            If objTable.Columns.Contains(ColumnName) = False Then
                ' The first definition is added without a leading comma and later ones get ", " in
                ' front. This keeps the ALTER TABLE list well formed whatever mix of columns is
                ' missing.
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            ' A probe object holding only Nombre, Cve_Doc and Tipo_Sec "D" is the search key. An
            ' existing record that matches on these three is kept as it is, even if its other
            ' settings differ from the values set below.
            objFieldTemp = New CLS_DOC_GRL01
            objFieldTemp.Nombre = ColumnName
            objFieldTemp.Cve_Doc = TemplateId
            objFieldTemp.Tipo_Sec = "D"
            objFields = CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldTemp)
            If objFields Is Nothing OrElse objFields.Length = 0 Then
                ' These layout values apply only when the record is created. Changing them here
                ' has no effect on templates that already have a Grupo record.
                objField = New CLS_DOC_GRL01
                objField.C_Dato = 0
                objField.Cmp_Binding = ""
                objField.Coord_X = 0
                objField.Coord_Y = 0
                objField.Cve_Doc = TemplateId
                objField.Dato_Gen = "Grupo"
                objField.Documentacion = Documentacion
                objField.Idx_Tab = 24
                objField.Llave = "No"
                objField.Nombre = ColumnName
                objField.O_Dato = "0"c
                objField.Oculto = "Si"
                objField.Plantilla = TemplateId
                objField.Tab_Bng = 0
                objField.Tipo_Sec = "D"
                objField.Width = 110
                objField.Insert()
            End If

#End Region

#Region "    Laboratorio "
            'PRDPSS-112

            ColumnName = "Laboratorio"
            strColumnDef = "[" & ColumnName & "] varchar(50)"
            Documentacion = ""

            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            ' Same pattern as Grupo, but with a different Idx_Tab, O_Dato and Width. The same
            ' values are repeated for Obsequio and Ubicacion.
            objFieldTemp = New CLS_DOC_GRL01
            objFieldTemp.Nombre = ColumnName
            objFieldTemp.Cve_Doc = TemplateId
            objFieldTemp.Tipo_Sec = "D"
            objFields = CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldTemp)
            If objFields Is Nothing OrElse objFields.Length = 0 Then
                objField = New CLS_DOC_GRL01
                objField.C_Dato = 0
                objField.Cmp_Binding = ""
                objField.Coord_X = 0
                objField.Coord_Y = 0
                objField.Cve_Doc = TemplateId
                objField.Dato_Gen = "Laboratorio"
                objField.Documentacion = Documentacion
                objField.Idx_Tab = 12
                objField.Llave = "No"
                objField.Nombre = ColumnName
                objField.O_Dato = "1"c
                objField.Oculto = "Si"
                objField.Plantilla = TemplateId
                objField.Tab_Bng = 0
                objField.Tipo_Sec = "D"
                objField.Width = 400
                objField.Insert()
            End If

#End Region

#Region "   Obsequio "
            'PRDPSS-113

            ColumnName = "Obsequio"
            strColumnDef = "[" & ColumnName & "] varchar(50)"
            Documentacion = ""

            ' Obsequio and Ubicacion are built exactly like Laboratorio: a varchar(50) column plus
            ' a hidden text field record.
            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            objFieldTemp = New CLS_DOC_GRL01
            objFieldTemp.Nombre = ColumnName
            objFieldTemp.Cve_Doc = TemplateId
            objFieldTemp.Tipo_Sec = "D"
            objFields = CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldTemp)
            If objFields Is Nothing OrElse objFields.Length = 0 Then
                objField = New CLS_DOC_GRL01
                objField.C_Dato = 0
                objField.Cmp_Binding = ""
                objField.Coord_X = 0
                objField.Coord_Y = 0
                objField.Cve_Doc = TemplateId
                objField.Dato_Gen = "Obsequio"
                objField.Documentacion = Documentacion
                objField.Idx_Tab = 12
                objField.Llave = "No"
                objField.Nombre = ColumnName
                objField.O_Dato = "1"c
                objField.Oculto = "Si"
                objField.Plantilla = TemplateId
                objField.Tab_Bng = 0
                objField.Tipo_Sec = "D"
                objField.Width = 400
                objField.Insert()
            End If

#End Region


#Region "   Ubicacion "
            'PRDPSS-114

            ColumnName = "Ubicacion"
            strColumnDef = "[" & ColumnName & "] varchar(50)"
            Documentacion = ""

            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            objFieldTemp = New CLS_DOC_GRL01
            objFieldTemp.Nombre = ColumnName
            objFieldTemp.Cve_Doc = TemplateId
            objFieldTemp.Tipo_Sec = "D"
            objFields = CLS_DOC_GRL01.SimpleHelp_FindBy(objFieldTemp)
            If objFields Is Nothing OrElse objFields.Length = 0 Then
                objField = New CLS_DOC_GRL01
                objField.C_Dato = 0
                objField.Cmp_Binding = ""
                objField.Coord_X = 0
                objField.Coord_Y = 0
                objField.Cve_Doc = TemplateId
                objField.Dato_Gen = "Ubicacion"
                objField.Documentacion = Documentacion
                objField.Idx_Tab = 12
                objField.Llave = "No"
                objField.Nombre = ColumnName
                objField.O_Dato = "1"c
                objField.Oculto = "Si"
                objField.Plantilla = TemplateId
                objField.Tab_Bng = 0
                objField.Tipo_Sec = "D"
                objField.Width = 400
                objField.Insert()
            End If


#End Region

            'PRDPSS-56
#Region "   PrecioPublico  "
            ColumnName = "PrecioPublico"
            ' The numeric columns from here on are float in the table and are described with
            ' CLS_Doc_Num03 records instead of CLS_DOC_GRL01.
            strColumnDef = "[" & ColumnName & "] float"
            Documentacion = ""

            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            ' Each numeric block declares its own probe and result variables (objField2 to
            ' objField5) because they share the scope of the If block.
            Dim objField2 As New CLS_Doc_Num03

            'Consulto si la columna del template del cuerpo ya existe.
            objField2.Nombre = ColumnName
            objField2.Cve_Doc = TemplateId
            objField2.Tipo_Sec = "D"
            Dim objFields2() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(objField2)

            If objFields2 Is Nothing OrElse objFields2.Length = 0 Then
                ' Creo el campo ya que no existe
                Dim objFld2 As New CLS_Doc_Num03
                objFld2.C_Num = 0
                objFld2.Cmp_Binding = ""
                objFld2.Coord_X = 0
                objFld2.Coord_Y = 0
                objFld2.Cve_Doc = TemplateId
                objFld2.Dato_Num = ColumnName
                objFld2.Documentacion = Documentacion
                objFld2.Idx_Tab = 4
                objFld2.Letra = "R"
                objFld2.Llave = "No"
                objFld2.Nombre = ColumnName
                objFld2.O_Num = "0"c
                objFld2.Oculto = "No"
                objFld2.Plantilla = TemplateId
                objFld2.Tab_Bng = 0
                objFld2.Tipo_Sec = "D"
                objFld2.Valida = ">0^"
                objFld2.Width = 112
                objFld2.Insert()
            End If

#End Region

#Region "   MargenFarmacia  "

            ColumnName = "MargenFarmacia"
            strColumnDef = "[" & ColumnName & "] float"
            Documentacion = ""

            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            Dim objField3 As New CLS_Doc_Num03

            objField3.Nombre = ColumnName
            objField3.Cve_Doc = TemplateId
            objField3.Tipo_Sec = "D"
            Dim objFields3() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(objField3)

            If objFields3 Is Nothing OrElse objFields3.Length = 0 Then
                ' Creo el campo ya que no existe
                Dim objFld3 As New CLS_Doc_Num03
                objFld3.C_Num = 0
                objFld3.Cmp_Binding = ""
                objFld3.Coord_X = 0
                objFld3.Coord_Y = 0
                objFld3.Cve_Doc = TemplateId
                objFld3.Dato_Num = ColumnName
                objFld3.Documentacion = Documentacion
                objFld3.Formula = ""
                objFld3.Idx_Tab = 36
                objFld3.Letra = "Q"
                objFld3.Llave = "No"
                objFld3.Nombre = ColumnName
                objFld3.O_Num = "0"c
                objFld3.Oculto = "Si"
                objFld3.OrdenCalculo = 0
                objFld3.Plantilla = TemplateId
                objFld3.SoloLectura = "Si"
                objFld3.Tab_Bng = 0
                objFld3.Tipo_Sec = "D"
                objFld3.Totalizable = True
                objFld3.Valida = ""
                objFld3.Width = 112
                objFld3.Insert()

            End If
#End Region

#Region "   PrecioOferta    "
            ColumnName = "PrecioOferta"
            strColumnDef = "[" & ColumnName & "] float"
            ' This text is stored in the Documentacion field of the new record, not in the table
            ' column.
            Documentacion = "Precio oferta de este producto."

            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            Dim objField4 As New CLS_Doc_Num03

            objField4.Nombre = ColumnName
            objField4.Cve_Doc = TemplateId
            objField4.Tipo_Sec = "D"
            Dim objFields4() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(objField4)

            If objFields4 Is Nothing OrElse objFields4.Length = 0 Then
                ' Creo el campo ya que no existe
                Dim objFld4 As New CLS_Doc_Num03
                objFld4.C_Num = 0
                objFld4.Cmp_Binding = ""
                objFld4.Coord_X = 0
                objFld4.Coord_Y = 0
                objFld4.Cve_Doc = TemplateId
                objFld4.Dato_Num = ColumnName
                objFld4.Documentacion = Documentacion
                objFld4.Formula = ""
                objFld4.Idx_Tab = 36
                objFld4.Letra = "BF"
                objFld4.Llave = "No"
                objFld4.Nombre = ColumnName
                objFld4.O_Num = "0"c
                objFld4.Oculto = "Si"
                objFld4.OrdenCalculo = 0
                objFld4.Plantilla = TemplateId
                objFld4.SoloLectura = "Si"
                objFld4.Tab_Bng = 0
                objFld4.Tipo_Sec = "D"
                objFld4.Totalizable = True
                objFld4.Valida = ""
                objFld4.Width = 112
                objFld4.Insert()

            End If
#End Region

#Region "   PrecioDescuento "
            ColumnName = "PrecioDescuento"
            strColumnDef = "[" & ColumnName & "] float"
            Documentacion = "Precio descuento adicional de este producto."

            If objTable.Columns.Contains(ColumnName) = False Then
                strFields &= IIf(strFields.Trim = "", strColumnDef, ", " & strColumnDef)
            End If

            Dim objField5 As New CLS_Doc_Num03

            objField5.Nombre = ColumnName
            objField5.Cve_Doc = TemplateId
            objField5.Tipo_Sec = "D"
            Dim objFields5() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(objField5)

            If objFields5 Is Nothing OrElse objFields5.Length = 0 Then
                ' Creo el campo ya que no existe
                Dim objFld5 As New CLS_Doc_Num03
                objFld5.C_Num = 0
                objFld5.Cmp_Binding = ""
                objFld5.Coord_X = 0
                objFld5.Coord_Y = 0
                objFld5.Cve_Doc = TemplateId
                objFld5.Dato_Num = ColumnName
                objFld5.Documentacion = Documentacion
                objFld5.Formula = ""
                objFld5.Idx_Tab = 36
                objFld5.Letra = "BG"
                objFld5.Llave = "No"
                objFld5.Nombre = ColumnName
                objFld5.O_Num = "0"c
                objFld5.Oculto = "Si"
                objFld5.OrdenCalculo = 0
                objFld5.Plantilla = TemplateId
                objFld5.SoloLectura = "Si"
                objFld5.Tab_Bng = 0
                objFld5.Tipo_Sec = "D"
                objFld5.Totalizable = True
                objFld5.Valida = ""
                objFld5.Width = 112
                objFld5.Insert()

            End If
#End Region

            ' Runs only when at least one column was missing, so an empty ADD list is never sent.
            ' The table name comes from CLS_MAESTRA.GetDetailTableName for the same BookName.
            ' Field records are inserted before this ALTER TABLE runs, so they stay in place even
            ' if the ALTER TABLE fails.
            If strFields.Trim <> "" Then
                Dim objMAESTRA As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' All missing columns are added in one statement, for example "alter table <detail
                ' table> add [Grupo] varchar(50), [PrecioPublico] float".
                sqlAlterTable = "alter table " & objMAESTRA.GetDetailTableName(BookName) & " add " & strFields
                ExecuteNonQuery(sqlAlterTable, Nothing, Nothing)
            End If


        End If

    End Function

    Private Function CheckFieldsHeaderToValsa()

    End Function

    Private Function CheckFieldsDetailsToValsa()

    End Function


#End Region


    ''' <summary>
    ''' Returns an empty DataTable whose columns match the header table of the operation book. The
    ''' book is found by a dbCONF_BLOQ lookup, not passed in by the caller.
    ''' </summary>
    Public Function GetOperacionTableSchema() As DataTable

        Dim sql As String = ""
        Dim BookId As String = ""

        Try
            ' Picks the first cve_bloq whose des_bloq starts with 'eFact_S', excluding the book
            ' named by CLS_SucursalDAO.BookName. Only the {1} placeholder appears in the format
            ' string, so BookId does not affect the query.
            sql = String.Format("select top 1 cve_bloq from dbCONF_BLOQ where (des_bloq like 'eFact_S%' and des_bloq<>'{1}');", BookId, CLS_SucursalDAO.BookName)
            Dim IdBook As Integer = ExecuteScalar(sql, Nothing, Nothing)

            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' The book id is turned into its physical header table name before the query is built,
            ' because the table name cannot be passed as a parameter.
            Dim objTable As String = objMaestra.GetHeaderTableName(IdBook)

            ' The condition 1>2 is never true, so the query returns no rows but still carries the
            ' full column list.
            sql = String.Format("select * from {0} where (1>2);", objTable)
            Return ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Works the same way as GetOperacionTableSchema, with the same book lookup, but resolves the
    ''' detail table instead of the header table.
    ''' </summary>
    Public Function GetOperacionDetailTableSchema() As DataTable

        Dim sql As String = ""
        Dim BookId As String = ""

        Try
            sql = String.Format("select top 1 cve_bloq from dbCONF_BLOQ where (des_bloq like 'eFact_S%' and des_bloq<>'{1}');", BookId, CLS_SucursalDAO.BookName)
            Dim IdBook As Integer = ExecuteScalar(sql, Nothing, Nothing)

            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim objTableTemp As String = objMaestra.GetDetailTableName(IdBook)

            sql = String.Format("select * from {0} where (1>2);", objTableTemp)
            Return ExecuteDatatable(sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest control number already used in the header table of the book linked to
    ''' the given series. A caller can base the next number on this value.
    ''' </summary>
    Public Function GetLastOperacion(ByVal serie As String) As Integer

        Dim objSerieBL As New CLS_SerieBAL
        ' The series is resolved through the business layer to get its BookId. That id picks which
        ' header table is read.
        Dim objSerieInfo As CLS_SerieInfo = objSerieBL.GetSeriesBySerie(serie)

        Dim sql As String
        Try
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' ABS makes negative control numbers count by their size, and only rows with num_doc >
            ' 0 are included. Example: rows with Nocontrol 5, -7 and 3 give 7. When no row
            ' qualifies, isnull turns the NULL max into 0.
            sql = String.Format("Select convert(int, isnull(max(ABS(Nocontrol)), 0)) as NoControl from {0} where num_doc > 0;", objMaestra.GetHeaderTableName(objSerieInfo.BookId))
            ' Runs through SqlHelper with this object's ConnectionString instead of the inherited
            ' ExecuteScalar.
            Return SqlHelper.ExecuteScalar(sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes only the EstadoPagado field of one operation record and returns the result of
    ''' Functions.UpdateinBook.
    ''' </summary>
    Public Function UpdateStatusPagado2(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        ' Linea stays Nothing, so no detail lines are passed along with the header update.
        Dim Linea As List(Of List(Of CLS_FieldValues)) = Nothing
        Try
            Dim Fields As New List(Of CLS_FieldValues)

            ' The value is sent as a string built with CStr but marked as Numerico. UpdateinBook
            ' uses the field type to decide how the value is written.
            Fields.Add(New CLS_FieldValues("EstadoPagado", CStr(OperacionInfo.EstadoPagado), ModEnums.FieldType.Numerico))

            ' No connection string is passed here, unlike UpdatePrepagoTEMP, so this call uses
            ' UpdateinBook's overload without one.
            Return Functions.UpdateinBook(OperacionInfo.BookId, Fields, Linea, OperacionInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Stores four text values from the comprobante (certificate, digital seal, certificate serial
    ''' number and original string) in Observaciones22 to Observaciones25 of the record with
    ''' ComprobanteInfo.Id in the series' book. Because it is Overridable, a derived class can
    ''' replace this mapping.
    ''' </summary>
    Public Overridable Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Dim Fields As New List(Of CLS_FieldValues)

        With ComprobanteInfo

            ' The field names are fixed, so these four observation columns must exist in the
            ' target book for the update to work.
            Fields.Add(New CLS_FieldValues("Observaciones22", .CertificadoSAT, ModEnums.FieldType.Texto))
            Fields.Add(New CLS_FieldValues("Observaciones23", .DigitalSeal, ModEnums.FieldType.Texto))
            Fields.Add(New CLS_FieldValues("Observaciones24", .CertificateSerialNumber, ModEnums.FieldType.Texto))
            Fields.Add(New CLS_FieldValues("Observaciones25", .OriginalString, ModEnums.FieldType.Texto))

        End With

        ' Turns the update result into the record's id on success and 0 otherwise. For example, if
        ' UpdateinBook returns 1 for Id 42 the method returns 42, and if it returns 0 the method
        ' returns 0. This update passes this object's ConnectionString explicitly.
        Return IIf(Functions.UpdateinBook(SerieInfo.BookId, Fields, Nothing, ComprobanteInfo.Id, ConnectionString) > 0, ComprobanteInfo.Id, 0)

    End Function

#End Region


End Class
