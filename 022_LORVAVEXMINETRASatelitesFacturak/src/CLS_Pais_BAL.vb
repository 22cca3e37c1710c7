' Manages a catalog book of countries keyed by Clave with a Descripcion. GetFieldCollection
' defines the two template fields, and GetBookStructure wraps them with book metadata.
' InsertarRegistrosDefault seeds the book from an embedded spreadsheet when it is empty.
' GetSimpleHelpTable reads the valid rows using the ConnectionString set on the instance, and
' ExisteCodigoPais checks a code against them. GetOrCreateHelp finds or inserts the help bound to
' the book's header table, with BookName tying every method to the same book.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.IO
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA

Public Class CLS_Pais_BAL

    ''' <summary>
    ''' Builds a new collection on each call with two mandatory fields: Clave (CLAVE, length 4, tab
    ''' 0 at 5,5) and Descripcion (TEXTO, length 200, tab 4 at 5,25). These FieldName values must
    ''' match the column names that the seeding, query and help code use.
    ''' </summary>
    Public Shared Function GetFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim pTmpFields As New CLS_Template_Field_Collection
            Dim pfield As New CLS_Template_Fields
            With pfield
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Código"
                .Documentation = "Código de país"
                .FieldName = "Clave"
                .FieldType = "CLAVE"
                .isMandatory = True
                .Length = 4
                .Letter = ""
                .Read_Only = False
                .SectionType = CType("E", Char)
                .TabIndex = 0
            End With
            pTmpFields.Add(pfield)
            pfield = New CLS_Template_Fields
            With pfield
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Tipo Retencion"
                .Documentation = "Nombre del país"
                .FieldName = "Descripcion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 200
                .Letter = ""
                .Read_Only = False
                .SectionType = CType("E", Char)
                .TabIndex = 4
            End With
            pTmpFields.Add(pfield)
            Return pTmpFields
        Catch ex As Exception
            Dim _Message As String = "CLS_Pais_BAL.GetFieldCollection: " & ex.Message
            Throw New Exception(_Message)
        End Try
    End Function

#Region "Variables"

    ''' <summary>
    ''' Serves as the key for GetHeaderTableName, CLS_Book.GetId and CLS_BookDataset, and also names
    ''' the book and template, so changing it points every method at a different book.
    ''' </summary>
    Public Const BookName As String = "ePaises-Retencion"
    ''' <summary>
    ''' In this class the DAL instance only holds the connection string, which GetSimpleHelpTable
    ''' reads; the other data objects used below are created without it.
    ''' </summary>
    Private m_PaisDAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_Pais_DAL

    ''' <summary>
    ''' Para cambiar el cambio es necesario cambiar en la vista de SQL para VB y C#
    ''' </summary>
    Public Const TemplateVersion As String = "4.1.8.8"
#End Region

#Region "Propiedades"
    Public Property ConnectionString() As String
        Get
            Return m_PaisDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_PaisDAL.ConnectionString = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Combines book metadata with a template stamped with TemplateVersion. The metadata has both
    ''' folios starting at 1, active status and the current user's login as LastUser. The assembly
    ''' name passes unchanged to CLS_BookStructure, and any failure is rethrown as a plain Exception
    ''' prefixed with the class name.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssamblyName As String) As CLS_BookStructure
        Try
            Dim _message As String = "Book para almacenar los países"
            Dim pBookEntity As New CLS_BookInfo
            With pBookEntity
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Paises"
                .Status = CLS_BookInfo.eStatus.Activo
            End With

            Dim pTmpTemplate As New CLS_Template
            With pTmpTemplate
                .Description = BookName
                .Fields = GetFieldCollection()
                .Version = TemplateVersion
            End With

            Return New CLS_BookStructure(AssamblyName, pBookEntity, _message, pTmpTemplate)

        Catch ex As Exception
            Dim _Message As String = String.Format("CLS_Pais_BAL: {0}", ex.Message)
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds rows only when the header table is empty, so a second run adds no duplicates. The
    ''' embedded Paises resource is written to a Temp folder under the current directory and read
    ''' back with CLS_Excel.GetExcelData. Its first table is copied row by row, and one Update call
    ''' saves all the new rows.
    ''' </summary>
    Public Sub InsertarRegistrosDefault()
        Try
            ' The second argument is the same num_doc > 0 text that GetSimpleHelpTable puts in its
            ' WHERE clause.
            Dim pBookDataset As New CoreFoundation.eBOOK.BusinessLayer.CLS_BookDataset(BookName, "num_doc > 0")
            If pBookDataset IsNot Nothing Then
                Dim strFolder As String = Path.Combine(Environment.CurrentDirectory, "Temp")
                Dim TmplName As String = "Paises.xls"
                If Not System.IO.Directory.Exists(strFolder) Then
                    System.IO.Directory.CreateDirectory(strFolder)
                End If
                Dim strFile As String = Path.Combine(strFolder, TmplName)
                Call CLS_FileAccess.WriteFile(strFile, My.Resources.Paises)

                Dim pData = PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(strFile)
                Dim dt = pData.Tables(0)
                If dt IsNot Nothing Then
                    If pBookDataset.HeaderTable.Rows.Count = 0 Then
                        Dim row As DataRow
                        Dim rowNew As DataRow
                        For Each row In dt.Rows
                            rowNew = pBookDataset.HeaderTable.NewRow
                            ' Column 0 of each sheet row becomes Clave and column 1 becomes
                            ' Descripcion, both trimmed, so a cell holding " ABC " is stored as
                            ' "ABC".
                            rowNew.Item("Clave") = row(0).ToString.Trim
                            rowNew.Item("Descripcion") = row(1).ToString.Trim
                            pBookDataset.HeaderTable.Rows.Add(rowNew)
                        Next
                        pBookDataset.Update()
                    End If
                End If
                ' A failed delete is swallowed, so a seeding run that already reached Update is
                ' not reported as an error.
                Try 'borramos el archivo para que no se quede en la carpeta de instalación
                    System.IO.File.Delete(strFile)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' When the book's header table is named T, this runs "select Clave,Descripcion from T where
    ''' NUM_DOC &gt; 0;" against this instance's ConnectionString.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim pTableName As String
        Dim pEntidadMaesta As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        pTableName = pEntidadMaesta.GetHeaderTableName(BookName)
        'Se agrega la condicipon de registros validos porque hay registros incompletos (los que trae visual "nuevo")
        Dim SQL As String = String.Format("select {0},{1} from {2} where {3} > 0;", "Clave", "Descripcion", pTableName, "NUM_DOC")
        Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
    End Function

    ''' <summary>
    ''' Loads the whole help table on every call and filters it in memory. A Nothing code is treated
    ''' as an empty string, and single quotes are doubled for the filter expression, so O'A becomes
    ''' Clave = 'O''A'. Returns True when at least one row matches.
    ''' </summary>
    Public Function ExisteCodigoPais(ByVal codigo As String) As Boolean
        Dim pData = GetSimpleHelpTable()
        Dim pRows = pData.Select(String.Format("{0} = '{1}'", "Clave", If(codigo, "").Replace("'", "''")), "", DataViewRowState.CurrentRows)
        If pRows IsNot Nothing AndAlso pRows.Length > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Obtiene el identificador de una ayuda nueva con los maestros de Paises-Retencion
    ''' </summary>
    ''' <returns>El identificador de la ayuda</returns>
    Public Function GetOrCreateHelp() As Integer
        ' Returns 0 when the book id is not positive. Otherwise it returns the Id of the first
        ' help whose Description matches, or inserts a new help and returns that Id.
        Dim pBooksBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim pBookId = pBooksBAL.GetId(BookName)
        Dim pEntidadMaesta As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim pTableName = pEntidadMaesta.GetHeaderTableName(BookName)
        Dim pTabEstId As Integer = 0
        If pBookId > 0 Then
            Dim pHELP_DAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim pTabEstInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            With pTabEstInfo
                .Description = "AYUDA-Paises-Retencion"
            End With
            ' FindBy receives the object with only Description set. The same object is then
            ' completed and inserted, so the new help keeps this Description, and changing that
            ' text makes the next call insert another help.
            Dim pRes = pHELP_DAL.FindBy(pTabEstInfo)
            If pRes IsNot Nothing AndAlso pRes.Count > 0 Then
                pTabEstId = pRes.Item(0).Id
            Else
                With pTabEstInfo
                    .Field1 = "Clave"
                    .Field2 = "Descripcion"
                    ' Produces AF4- followed by the book id, so book id 12 gives AF4-12.
                    .Code = String.Format("{0}-{1}", "AF4", pBookId)
                    .Header1 = "Clave"
                    .Header2 = "Nombre de País"
                    .TableName = pTableName
                    ' The id returned by Insert is stored on the entity and becomes the return
                    ' value.
                    .Id = pHELP_DAL.Insert(pTabEstInfo)
                    pTabEstId = pTabEstInfo.Id
                End With
            End If
        End If
        Return pTabEstId
    End Function

End Class
