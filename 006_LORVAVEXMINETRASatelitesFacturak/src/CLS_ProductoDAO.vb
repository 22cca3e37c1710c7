' Provides data access for the eProduct book and reuses the inherited product DAO's Insert and
' GetEntityObject. Shared helpers find or create the product help entry and look up field
' bindings. Instance methods query the header table, resolved through CLS_MAESTRA on each call, by
' Clave, by recurrence flag or by missing account. VerifyDefaultProduct seeds fixed products
' through the lookup by Clave. The remaining methods reshape the book: they drop three detail
' columns and their template entries, and reposition header fields on the book's template.
Imports BL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports CE = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports DL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports eBook = LORVAVEX.MINETRA.CoreFoundation.eBOOK

Public Class CLS_ProductoDAO
    Inherits DL.DefaultBooks.CLS_ProductDAO

    Private Const m_BookNamePrefix As String = "eProduct"

    ''' <summary>
    ''' This is the Description that GetProductosHelp searches for, and the one it gives the entry
    ''' it creates.
    ''' </summary>
    Private Const ProductosHelp As String = "AYUDA-eFact_Productos"
    Private Const BindingProductos As String = "Binding-eFact_Productos"

    ''' <summary>
    ''' Returns the id of the product help entry and creates the entry on first use. An existing
    ''' entry with the fixed description is returned as is. Otherwise a new entry is inserted that
    ''' shows Clave and DescripcionLarga with Code AF4- plus the book id, so book 12 gives AF4-12,
    ''' and the insert's id is returned.
    ''' </summary>
    Public Shared Function GetProductosHelp() As Integer
        Try

            Dim BookId As Integer = New DL.CLS_Conf_Bloq().GetBookId(m_BookNamePrefix)
            ' When the book id is not above zero, no entry is sought or created, and the function
            ' ends without a Return, so it yields 0.
            If BookId > 0 Then
                Dim dao As New eBook.DataLayer.CLS_TAB_EST
                Dim entity As New eBook.EntityObjects.CLS_TabEstInfo
                entity.Description = ProductosHelp
                Dim LstHelps As List(Of eBook.EntityObjects.CLS_TabEstInfo) = dao.FindBy(entity)

                If (Not LstHelps Is Nothing) AndAlso LstHelps.Count > 0 Then
                    Return LstHelps(0).Id
                End If

                Dim MaestraDl As New DL.CLS_MAESTRA

                entity.Field1 = "Clave"
                entity.Field2 = "DescripcionLarga"
                entity.Code = "AF4-" & BookId
                entity.Header1 = "Clave"
                entity.Header2 = "Producto"

                entity.TableName = MaestraDl.GetHeaderTableName(m_BookNamePrefix)
                Return dao.Insert(entity)

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Gets the binding id of a field in the eProduct book from CLS_TAB_EST. No error handling is
    ''' added here.
    ''' </summary>
    Public Shared Function GetBindingProductos(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        Dim BindingId As Integer = New eBook.DataLayer.CLS_TAB_EST().GetBindingId(m_BookNamePrefix, FieldName, FieldDescription)

        Return BindingId
    End Function

    ''' <summary>
    ''' Returns the first product whose Clave equals the trimmed key, or Nothing. Any error is
    ''' passed on to the caller, so a failed query is not taken for a missing product.
    ''' </summary>
    Public Function GetProductoByClaveIdentificacion(ByVal Clave As String) As CE.DefaultBooks.CLS_ProductInfo
        Dim Producto As CE.DefaultBooks.CLS_ProductInfo = Nothing

        Try

            Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)

            Dim DT As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (Clave='{1}')and(num_doc>0)", tbName, Clave.Trim.Replace("'", "''")), ConnectionString)

            If (Not DT Is Nothing) AndAlso (DT.Rows.Count > 0) Then
                Producto = GetEntityObject(DT.Rows(0))
            End If

        Catch
            Throw
        End Try

        Return Producto
    End Function

    ''' <summary>
    ''' Returns products with num_doc above zero whose CveCtaContable is empty or null, as a raw
    ''' DataTable. There is no Try block, so database errors reach the caller unchanged.
    ''' </summary>
    Public Function cxc_ObtenProductosSinCuenta() As DataTable
        Dim DT As DataTable

        Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim tbName As String
        tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)

        DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable _
        (String.Format("select * from {0} where (CveCtaContable = '' or CveCtaContable is null) and num_doc >0;", tbName), ConnectionString)

        Return DT
    End Function


    ''' <summary>
    ''' Returns every product row whose Clave matches; despite the method's name, it filters on
    ''' Clave rather than num_doc. Unlike GetProductoByClaveIdentificacion, the key is not trimmed,
    ''' so surrounding spaces take part in the match.
    ''' </summary>
    Public Function cxc_ObtenProductosByNum_Doc(ByVal Clave As String) As DataTable
        Dim DT As DataTable

        Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim tbName As String
        tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)

        DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable _
        (String.Format("select * from {0} where Clave = '{1}' and num_doc >0;", tbName, Replace(Clave, "'", "''")), ConnectionString)

        Return DT
    End Function

    ''' <summary>
    ''' Seeds the demo product P001 and the advance products ANT001 and ANT002, each only when
    ''' its key is not found. Products already present are left untouched. A lookup error is
    ''' passed on, so a failing query stops the seeding instead of leading to an insert.
    ''' </summary>
    Public Sub VerifyDefaultProduct()
        Const IdentificationCode As String = "P001"

        Dim p As CE.DefaultBooks.CLS_ProductInfo = GetProductoByClaveIdentificacion(IdentificationCode)

        If p Is Nothing Then

            p = New CE.DefaultBooks.CLS_ProductInfo
            p.Code = "P001"
            p.Name = "Producto Demo"
            p.BarCode = "P001"
            p.MeasureUnit = "PZ"
            p.Price = "10"
            p.CategoryId = 1
            Insert(p)
        End If


        'ANT001 - es el producto anticipo, campos necesarios:Clave,descripcion
        's manejara al exportar anticipos

        'ANT002 - es el producto aplicacion anticipo, campos necesarios:Clave,descripcion
        's manejara al exportar aplicacion anticipos, y solamente deberia de aparecer en el campo
        'relacion
        Dim p1 As CE.DefaultBooks.CLS_ProductInfo = GetProductoByClaveIdentificacion("ANT001")

        If p1 Is Nothing Then

            p1 = New CE.DefaultBooks.CLS_ProductInfo
            p1.Code = "ANT001"
            p1.Name = "Anticipo del bien o servicio"
            ' ANT001 and ANT002 share ClaveProdServ, ClaveUnidad and a Tax of 16, and differ only
            ' in Code and Name.
            p1.ClaveProdServ = "84111506"
            p1.ClaveUnidad = "ACT"
            p1.Tax = 16
            Insert(p1)
        End If
        Dim p2 As CE.DefaultBooks.CLS_ProductInfo = GetProductoByClaveIdentificacion("ANT002")

        If p2 Is Nothing Then

            p2 = New CE.DefaultBooks.CLS_ProductInfo
            p2.Code = "ANT002"
            p2.Name = "Aplicación de anticipo"
            p2.ClaveProdServ = "84111506"
            p2.ClaveUnidad = "ACT"
            p2.Tax = 16
            Insert(p2)
        End If

    End Sub

    ''' <summary>
    ''' Drops the ClaveProdServ, ClaveUnidad and Descuento columns from the detail table, not from
    ''' the header table used elsewhere. Each drop is guarded by IF EXISTS, so columns that are
    ''' already gone are skipped and a second call changes nothing. All three drops run in one
    ''' transaction, and the helper's result is converted to Boolean.
    ''' </summary>
    Public Function DeleteUnnecessaryFieldsFromTable() As Boolean
        Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim tbName As String
        tbName = MaestraDal.GetDetailTableName(m_BookNamePrefix)

        Dim sSQL As String = String.Format("BEGIN TRANSACTION;" &
                                           "IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = 'ClaveProdServ') " &
                                           " BEGIN " &
                                           "   ALTER TABLE {0} DROP COLUMN ClaveProdServ; " &
                                           " End " &
                                           "IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = 'ClaveUnidad') " &
                                           " BEGIN " &
                                           "   ALTER TABLE {0} DROP COLUMN ClaveUnidad; " &
                                           " End " &
                                           "IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = 'Descuento') " &
                                           " BEGIN " &
                                           "   ALTER TABLE {0} DROP COLUMN Descuento; " &
                                           " End " &
                                           "COMMIT TRANSACTION;", tbName)

        Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sSQL, ConnectionString)

    End Function

    ''' <summary>
    ''' Removes the detail-section ('D') template entries for the same three fields from the system
    ''' database named in the global configuration. ClaveProdServ and ClaveUnidad are removed from
    ''' dbDOC_CVE02, and Descuento from dbDOC_NUM03.
    ''' </summary>
    Public Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
        Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim tbName As String
        tbName = MaestraDal.GetDetailTableName(m_BookNamePrefix)

        ' The book id is the detail table name minus its first five characters. The name must
        ' therefore be at least five characters long, or Substring throws. The id is inserted
        ' unquoted into the comparison with CVE_DOC.
        Dim book_id As String = tbName.Substring(5, Len(tbName) - 5)
        Dim sSQL As String = String.Format("DELETE [{0}].[dbo].[dbDOC_CVE02] WHERE CVE_DOC = {1} AND TIPO_SEC = 'D' AND CLAVE IN ('ClaveProdServ','ClaveUnidad'); " &
                                            "DELETE [{0}].[dbo].[dbDOC_NUM03] WHERE CVE_DOC = {1} AND TIPO_SEC = 'D' AND DATO_NUM = 'Descuento';", PROCNASA.GLOBAL.CONFIG.DbSystem, book_id)

        Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sSQL, ConnectionString)
    End Function

    ''' <summary>
    ''' Tells whether the product with this Clave is marked as recurrent. The CASE turns a 1 in
    ''' Esrecurrente into 1 and any other value, null included, into 0, and the Boolean assignment
    ''' turns that into True or False. Errors are rethrown with the method name prefixed and carry
    ''' only the message.
    ''' </summary>
    Public Function ValidarProductoRecurrente(ByVal clave As String) As Boolean
        Dim resp As Boolean = False
        Try

            Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)

            resp = PROCNASA.DataAccess.SqlHelper.ExecuteScalar _
                    (String.Format("select CASE WHEN Esrecurrente = 1 THEN 1 ELSE 0 END AS EsRecurrente from {0} where Clave = '{1}' and num_doc >0;", tbName, Replace(clave, "'", "''")), ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("ValidarProductoRecurrente: {0}", ex.Message))
        End Try
        Return resp
    End Function

    ''' <summary>
    ''' Positions the header fields of the product template through one FieldFormat call per field,
    ''' giving an x, a y and a width; any field missing from the template is skipped. The fields
    ''' form a left group with x between 230 and 282 and a right group at x 517, and y rises by 20
    ''' per row. DescripcionLarga spans width 625 at y 45, and Impuestos sits apart at y 455.
    ''' </summary>
    Public Sub UpdateFieldsProduct()
        'Encabezados
        FieldFormat("Departamento", 282, 5, 112)
        FieldFormat("DescDepartamento", 282, 25, 112)
        FieldFormat("ClaveProdServ", 517, 5, 112)
        FieldFormat("ClaveUnidad", 517, 25, 112)
        FieldFormat("DescripcionLarga", 4, 45, 625)
        FieldFormat("RFCProveedor", 282, 65, 112)
        FieldFormat("RazonSocialProveedor", 269, 85, 112)
        FieldFormat("CveDeptoContable", 282, 105, 112)
        FieldFormat("ValidaCtaContable", 280, 125, 112)
        FieldFormat("CveCtaEfectivam", 230, 145, 112)
        FieldFormat("CveCtaContable", 281, 165, 112)
        FieldFormat("Esrecurrente", 517, 65, 112)
        FieldFormat("CuentaCompaq", 517, 85, 112)
        FieldFormat("CostoFijo", 517, 105, 112)
        FieldFormat("ObjetoImp", 517, 125, 112)
        FieldFormat("DescCtaContable", 517, 145, 112)

        FieldFormat("Impuestos", 350, 455, 112)
    End Sub

    ''' <summary>
    ''' Sets the position and width of the first header-section ('E') field with this name on the
    ''' book's template, then saves it. The book is loaded again on every call, so
    ''' UpdateFieldsProduct loads it once per field. Failures are rethrown with the method name and
    ''' the original exception as the inner exception.
    ''' </summary>
    Private Sub FieldFormat(ByVal NameFIeld As String,
                            ByVal Coord_x As Integer,
                            ByVal Coord_y As Integer,
                            ByVal Width As Integer)
        Try
            Dim book As Lorvavex.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(m_BookNamePrefix)
            Dim fiedls As BL.CLS_Template_Field_Collection = Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {.FieldName = NameFIeld,
                                                                                                                                                                                                                    .SectionType = "E"c,
                                                                                                                                                                                                                    .TemplateId = book.TemplateId})
            If Not fiedls Is Nothing AndAlso fiedls.Count > 0 Then
                With fiedls(0)
                    .Coord_X = Coord_x
                    .Coord_Y = Coord_y
                    .Width = Width
                    .Save()
                End With
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("FieldFormat: {0}", ex.Message), ex)
        End Try

    End Sub
End Class
