' Product data access for the eProduct book, built on CLS_ProductDAO and using ConnectionString,
' Insert and GetEntityObject, which it does not declare itself. Lookups get the book's header
' table through CLS_MAESTRA and query it directly with a num_doc>0 filter. Two maintenance
' routines work on the detail table and on its metadata in the system database.
' VerifyDefaultProduct relies on the Clave lookup so that fixed products are seeded only when
' absent. The shared helpers find or create the product help entry and field binding, and
' UpdateFieldsProduct repositions fields on the book's template through FieldFormat.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Public Class CLS_ProductoDAO
    Inherits CLS_ProductDAO

    Private Const m_BookNamePrefix As String = "eProduct"
    ''' <summary>
    ''' Description that identifies the product help entry; GetProductosHelp searches by it and
    ''' assigns it to any entry it creates.
    ''' </summary>
    Private Const ProductosHelp As String = "AYUDA-eFact_Productos"
    Private Const BindingProductos As String = "Binding-eFact_Productos"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the id of the product help entry and creates the entry on first use. When the book
    ''' id is 0 or less, no branch returns a value, so the function returns the Integer default of
    ''' 0.
    ''' </summary>
    Public Shared Function GetProductosHelp() As Integer
        Try
            Dim oConfigBloq = New CLS_Conf_Bloq
            Dim iTabHelpId, iBookId As Integer
            iBookId = oConfigBloq.GetBookId(m_BookNamePrefix)

            If iBookId > 0 Then
                Dim oTabRef As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST
                ' The search object carries only the description, so FindBy matches on it. When
                ' nothing is found, the same object is filled in and inserted.
                Dim oTRefInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = ProductosHelp}
                Dim lstTRefInfo = oTabRef.FindBy(oTRefInfo)

                If lstTRefInfo IsNot Nothing AndAlso lstTRefInfo.Count > 0 Then
                    ' When several entries share the description, the first one returned by FindBy
                    ' is used.
                    Return lstTRefInfo(0).Id

                Else
                    Dim oBook As New CLS_MAESTRA
                    With oTRefInfo
                        .Field1 = "Clave"
                        .Field2 = "DescripcionLarga"
                        ' The code joins the prefix with the book id; for example, book 12 gives
                        ' "AF4-12".
                        .Code = "AF4-" & iBookId
                        .Header1 = "Clave"
                        .Header2 = "Producto"
                        ' The new entry points at the header table and shows Clave and
                        ' DescripcionLarga under the headers Clave and Producto.
                        .TableName = oBook.GetHeaderTableName(m_BookNamePrefix)
                    End With

                    iTabHelpId = oTabRef.Insert(oTRefInfo)
                    Return iTabHelpId

                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Passes the eProduct book name and the given field to CLS_TAB_EST.GetBindingId and returns
    ''' the id unchanged.
    ''' </summary>
    Public Shared Function GetBindingProductos(FieldName As String, FieldDescription As String) As Integer
        Dim oTabRef As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST
        Dim iBinding = oTabRef.GetBindingId(m_BookNamePrefix, FieldName, FieldDescription)
        Return iBinding
    End Function

    ''' <summary>
    ''' Returns Nothing when no product has this Clave. Any exception is passed on to the caller,
    ''' so a failed query is not taken for a missing product.
    ''' </summary>
    Public Function GetProductoByClaveIdentificacion(Clave As String) As CLS_ProductInfo
        Dim ProductInfo As CLS_ProductInfo = Nothing
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' Clave is trimmed and its quotes doubled, so " P001 " matches P001; Clave must not be
            ' Nothing. If several rows share a Clave, only the first is returned.
            Dim sQuery = String.Format("select * from {0} where (Clave='{1}')and(num_doc>0)", sTableName, Clave.Trim.Replace("'", "''"))
            Dim Dt As DataTable
            Dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sQuery, ConnectionString)
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Return GetEntityObject(Dt.Rows(0))
            End If

        Catch ex As Exception
            Throw
        End Try
        Return ProductInfo
    End Function

    ''' <summary>
    ''' Lists products with no CveCtaContable, treating an empty string and NULL alike.
    ''' </summary>
    Public Function cxc_ObtenProductosSinCuenta() As DataTable
        Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
        Dim sQuery = String.Format("select * from {0} where (CveCtaContable = '' or CveCtaContable is null) and num_doc >0;", sTableName)
        Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sQuery, ConnectionString)
    End Function

    ''' <summary>
    ''' Returns the rows whose Clave matches the argument exactly. Quotes are doubled, but unlike
    ''' GetProductoByClaveIdentificacion there is no trimming, so surrounding spaces must match.
    ''' </summary>
    Public Function cxc_ObtenProductosByNum_Doc(Clave As String) As DataTable
        Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
        Dim sQuery = String.Format("select * from {0} where Clave = '{1}' and num_doc >0;", sTableName, Replace(Clave, "'", "''"))
        Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sQuery, ConnectionString)
    End Function


    ''' <summary>
    ''' Seeds P001, ANT001 and ANT002, each inserted only when the lookup by its key returns
    ''' Nothing. A query error in that lookup is passed on, so a failed read stops the seeding
    ''' instead of leading to an insert.
    ''' </summary>
    Public Sub VerifyDefaultProduct()
        Dim ProductInfo = GetProductoByClaveIdentificacion("P001")
        Dim iNumDoc As Integer
        If ProductInfo Is Nothing Then
            ProductInfo = New CLS_ProductInfo
            With ProductInfo
                .Code = "P001"
                .Name = "Producto Demo"
                .BarCode = "P001"
                .MeasureUnit = "PZ"
                .Price = "10"
                .CategoryId = 1
            End With
            iNumDoc = Insert(ProductInfo)
        End If

        ' ANT001 and ANT002 share the same ClaveProdServ, ClaveUnidad and Tax and differ only in
        ' code and name. Each check runs on its own, so a missing product is recreated even when
        ' the others exist.
        ProductInfo = GetProductoByClaveIdentificacion("ANT001")
        If ProductInfo Is Nothing Then
            ProductInfo = New CLS_ProductInfo
            With ProductInfo
                .Code = "ANT001"
                .Name = "Anticipo del bien o servicio"
                .ClaveProdServ = "84111506"
                .ClaveUnidad = "ACT"
                .Tax = 16
            End With
            iNumDoc = Insert(ProductInfo)
        End If

        ProductInfo = GetProductoByClaveIdentificacion("ANT002")
        If ProductInfo Is Nothing Then
            ProductInfo = New CLS_ProductInfo
            With ProductInfo
                .Code = "ANT002"
                .Name = "Aplicación de anticipo"
                .ClaveProdServ = "84111506"
                .ClaveUnidad = "ACT"
                .Tax = 16
            End With
            iNumDoc = Insert(ProductInfo)
        End If

    End Sub

    ''' <summary>
    ''' Drops ClaveProdServ, ClaveUnidad and Descuento from the book's detail table, each only if
    ''' INFORMATION_SCHEMA still lists it, so a second run changes nothing. All three drops run in
    ''' one transaction.
    ''' </summary>
    Public Function DeleteUnnecessaryFieldsFromTable() As Boolean
        Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableName = oMaestra.GetDetailTableName(m_BookNamePrefix)
        ' DeleteUnnecessaryFieldsFromTemplate removes the same three fields from the template
        ' metadata, so calling both keeps the table and the template in step.
        Dim sQuery = String.Format("BEGIN TRANSACTION;" _
                                & "IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = 'ClaveProdServ') " _
                                & " BEGIN " _
                                & "   ALTER TABLE {0} DROP COLUMN ClaveProdServ; " _
                                & " End" _
                                & " IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = 'ClaveUnidad') " _
                                & " BEGIN " _
                                & "   ALTER TABLE {0} DROP COLUMN ClaveUnidad; " _
                                & " End" _
                                & " IF EXISTS(SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '{0}' AND COLUMN_NAME = 'Descuento') " _
                                & " BEGIN " _
                                & "   ALTER TABLE {0} DROP COLUMN Descuento; " _
                                & " End" _
                                & " COMMIT TRANSACTION;", TableName)

        Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sQuery, ConnectionString)
    End Function

    ''' <summary>
    ''' Removes the metadata rows for the same three fields from the system database named by
    ''' CONFIG.DbSystem, limited to detail-section ('D') entries of this book's document.
    ''' </summary>
    Public Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
        Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableName = oMaestra.GetDetailTableName(m_BookNamePrefix)
        Dim sNumDoc As String
        ' The document key is everything after the first five characters of the detail table name;
        ' for example, a name "ABCDE42" gives "42". The name must have at least five characters,
        ' and the key goes unquoted into CVE_DOC.
        sNumDoc = TableName.Substring(5, Len(TableName) - 5)

        Dim sQuery = String.Format("DELETE [{0}].[dbo].[dbDOC_CVE02] WHERE CVE_DOC = {1} AND TIPO_SEC = 'D' AND CLAVE IN ('ClaveProdServ','ClaveUnidad'); " &
                                   "DELETE [{0}].[dbo].[dbDOC_NUM03] WHERE CVE_DOC = {1} AND TIPO_SEC = 'D' AND DATO_NUM = 'Descuento';", PROCNASA.[GLOBAL].CONFIG.DbSystem, sNumDoc)

        Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sQuery, ConnectionString)
    End Function

    ''' <summary>
    ''' Tells whether the product with this Clave is marked recurrent. The CASE maps any
    ''' Esrecurrente value other than 1, including NULL, to 0, so CBool receives 0 or 1.
    ''' </summary>
    Public Function ValidarProductoRecurrente(clave As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim sTableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)

            Dim sQuery As String = String.Format("select CASE WHEN Esrecurrente = 1 THEN 1 ELSE 0 END AS EsRecurrente from {0} where Clave = '{1}' and num_doc >0;", sTableName, Replace(clave, "'", "''"))
            result = CBool(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sQuery, ConnectionString))
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed to the message.
            Throw New Exception(String.Format("ValidarProductoRecurrente: {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sets position and width for fields on the product book's template, one FieldFormat call per
    ''' field. Fields not found on the template are skipped, and the order of the calls does not
    ''' matter.
    ''' </summary>
    Public Sub UpdateFieldsProduct()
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
    ''' Finds the field by name in section 'E' of the book's template and, if found, saves the new
    ''' Coord_X, Coord_Y and Width on the first match. Failures are rethrown with the original
    ''' exception kept as InnerException.
    ''' </summary>
    Private Sub FieldFormat(NameFIeld As String, Coord_x As Integer, Coord_y As Integer, Width As Integer)
        Try
            Dim oBook As New CLS_Book
            Dim oBookInfo = oBook.GetBook(m_BookNamePrefix)
            Dim oTemplateField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oTemplateField.FieldName = NameFIeld
            oTemplateField.SectionType = "E"c
            oTemplateField.TemplateId = oBookInfo.TemplateId
            Dim oTemplateFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(oTemplateField)

            If oTemplateFields IsNot Nothing AndAlso oTemplateFields.Count > 0 Then
                oTemplateField = oTemplateFields(0)
                oTemplateField.Coord_X = Coord_x
                oTemplateField.Coord_Y = Coord_y
                oTemplateField.Width = Width
                oTemplateField.Save()
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("FieldFormat: {0}", ex.Message), ex)
        End Try
    End Sub

End Class
