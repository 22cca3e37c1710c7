' Manages the CFDIPais country catalogue book: its template, its source data and the attachment of
' its help to client and series templates. GetBookStructure wraps the six header fields from
' GetTemplateFieldCollection with the book-name and version constants. GetData reads the catalogue
' from a downloaded spreadsheet or from the embedded copy, while VerifyData reads only the
' embedded copy and hands its first sheet to the data layer. ExisteEnCatalogo checks a Clave
' against a catalogue table that is cached in dtPais after the first non-empty load. The two
' GetOrCreatePais subs take a help id from the data layer and store it on the PAIS field of the
' eClient template and on the ResidenciaFiscal field of each series book.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Dalvatix.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Dalvatix.BusinessLayer
Imports System.Net
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace Global.LORVAVEX.MINETRA.Satelites.Dalvatix.Business
Public Class CLS_CFDIPaisBAL
    ''' <summary>
    ''' GetBookStructure copies this into the template's Version.
    ''' </summary>
    Public Const m_Version As String = "4.4.5.9"
    ''' <summary>
    ''' Serves as the book name, the header table name and the template description.
    ''' </summary>
    Public Const m_BookName As String = "CFDIPais"
    Private m_CFDIPaisDAL As CLS_CFDIPaisDAL
    ''' <summary>
    ''' Cache used by ExisteEnCatalogo. It is filled from the data layer on first use and kept for
    ''' the lifetime of the instance.
    ''' </summary>
    Private dtPais As DataTable

    Sub New()
        m_CFDIPaisDAL = New CLS_CFDIPaisDAL
    End Sub

    Public Function ExisteEnCatalogo(ByVal ClavePais As String) As Boolean
        ' Reloads when nothing is cached or the cached table has no rows, so an empty catalogue is
        ' fetched again on every call.
        If dtPais Is Nothing OrElse dtPais.Rows.Count <= 0 Then
            dtPais = m_CFDIPaisDAL.GetCatalogo()
        End If

        ' Builds a filter on the Clave column with the argument as a quoted literal. Nothing
        ' becomes an empty string and single quotes are doubled, so MEX gives Clave = 'MEX' and
        ' O'X gives Clave = 'O''X'. Only current rows are searched.
        Dim drs() As DataRow = dtPais.Select(String.Format("{1} = '{0}'",
                                                             If(ClavePais, "").Replace("'", "''"), "Clave"),
                                                             "", DataViewRowState.CurrentRows)
        ' Returns True when at least one row matches.
        Return drs IsNot Nothing AndAlso drs.Length > 0
    End Function

    ''' <summary>
    ''' Se devuelve la colección de campos del template del libro
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim templateFieldCollection As New CLS_Template_Field_Collection
            Dim templateFieldInfo As New CLS_Template_Fields

            ' Fields stack at X=5 with Y stepping by 20, from 5 to 105. Clave is limited to length
            ' 50, while the other five allow 100.
            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 5
            templateFieldInfo.Description = "Clave"
            templateFieldInfo.FieldName = "Clave"
            templateFieldInfo.FieldType = "CLAVE"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 50
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            ' Clave gets TabIndex 5, and the remaining five fields all share TabIndex 10.
            templateFieldInfo.TabIndex = 5
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 25
            templateFieldInfo.Description = "Descripcion"
            templateFieldInfo.FieldName = "Descripcion"
            templateFieldInfo.FieldType = "TEXTO"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 10
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 45
            templateFieldInfo.Description = "FormatoCP"
            templateFieldInfo.FieldName = "FormatoCP"
            templateFieldInfo.FieldType = "TEXTO"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 10
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 65
            templateFieldInfo.Description = "FormatoIdentidadTributaria"
            templateFieldInfo.FieldName = "FormatoIdentidadTributaria"
            templateFieldInfo.FieldType = "TEXTO"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 10
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 85
            templateFieldInfo.Description = "ValidacionIdentidadTributaria"
            templateFieldInfo.FieldName = "ValidacionIdentidadTributaria"
            templateFieldInfo.FieldType = "TEXTO"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 10
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 105
            templateFieldInfo.Description = "Agrupaciones"
            templateFieldInfo.FieldName = "Agrupaciones"
            templateFieldInfo.FieldType = "TEXTO"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 10
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            GetTemplateFieldCollection = templateFieldCollection
        Catch exc As Exception
            ' Rethrows only the message, without the original exception and without the method
            ' name.
            Throw New Exception(exc.Message())
        End Try
    End Function

    ''' <summary>
    ''' Se obtienen la estructura del libro
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado donde se encuentra la plantilla</param>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        GetBookStructure = Nothing
        Try
            Dim bookInfo As New CLS_BookInfo
            Dim templateInfo As CLS_Template
            bookInfo.Description = "Pais CFDI"
            bookInfo.IsForModule = True
            bookInfo.Name = m_BookName
            bookInfo.HeaderTableName = m_BookName
            templateInfo = New CLS_Template
            templateInfo.Description = m_BookName
            templateInfo.Fields = GetTemplateFieldCollection()
            templateInfo.Version = m_Version
            GetBookStructure = New CLS_BookStructure(AssemblyName, bookInfo, "Recibos emitidos", templateInfo)
        Catch exc As Exception
            ' Unlike the template method, this keeps the original exception as the inner
            ' exception.
            Throw New Exception(String.Format("GetBookStructure: {0}", exc.Message), exc)
        End Try
    End Function

    Public Function VerifyData() As Boolean
        ' Uses only the embedded resource, never the download that GetData tries first.
        Dim fileName = IO.Path.Combine(Environment.CurrentDirectory, "CFDIPais.xlsx")
        CLS_FileAccess.WriteFile(fileName, My.Resources.CfdiPais)
        Dim ds As DataSet
        ds = CLS_Excel.GetExcelDataXLSX(fileName)
        If IO.File.Exists(fileName) Then IO.File.Delete(fileName)
        ' The data layer is called only when a first sheet exists and has at least one row;
        ' otherwise the method returns False.
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim Dt As DataTable = ds.Tables(0)
            ' Passes the whole first table to the data layer's VerifyData; True is returned once
            ' that call completes without throwing.
            Call m_CFDIPaisDAL.VerifyData(Dt)
            Return True
        End If
        Return False
    End Function

    Public Function GetData() As DataTable
        Dim fileName As String = "CFDIPais.xlsx"
        Dim downlodedFileName = IO.Path.Combine(Environment.CurrentDirectory, fileName)
        Dim urlPath = String.Format("{0}{1}", "https://catalogos.example/catalogosSAT/", fileName)
        Dim webClientBrowser As New WebClient
        Dim excelFileDownloaded As Boolean = False
        Try
            ' A failed download is ignored here and leaves excelFileDownloaded set to False.
            webClientBrowser.DownloadFile(New Uri(urlPath), downlodedFileName)
            excelFileDownloaded = True
        Catch exc As Exception
        End Try

        If Not excelFileDownloaded Then
            ' The fallback writes the embedded resource to the same path, so reading continues
            ' from one location.
            CLS_FileAccess.WriteFile(downlodedFileName, My.Resources.CfdiPais)
        End If
        Dim ds As DataSet
        ds = CLS_Excel.GetExcelDataXLSX(downlodedFileName)
        ' The staged file is deleted after reading, and the first table is returned.
        If IO.File.Exists(downlodedFileName) Then IO.File.Delete(downlodedFileName)
        Return ds.Tables(0)
    End Function

    Public Sub GetOrCreatePaisAyuda()
        ' Nothing happens when no eClient book exists.
        Dim eclientBookInfo As CLS_BookInfo = (New CLS_Book).GetBook("eClient")
        If eclientBookInfo IsNot Nothing Then
            Dim campos As CLS_Template_Field_Collection
            Dim campoInfo As New CLS_Template_Fields
            Dim interBAL As New CLS_CFDIPaisDAL
            Dim intHelpId As New Integer
            ' A help id of zero or less from the data layer leaves the template unchanged.
            intHelpId = interBAL.GetPaisHelp()
            Try
                If intHelpId > 0 Then
                    campoInfo.FieldName = "PAIS"
                    campoInfo.SectionType = "E"
                    campoInfo.TemplateId = eclientBookInfo.TemplateId
                    ' The probe passed to FindBy carries header field PAIS and the eClient
                    ' template id. Only HelpId of the first match is changed before saving.
                    campos = CLS_Template_Fields.FindBy(campoInfo)
                    If campos IsNot Nothing AndAlso campos.Count > 0 Then
                        campoInfo = campos(0)
                        campoInfo.HelpId = intHelpId
                        campoInfo.Save()
                    End If
                End If
            Catch Exc As Exception
                Throw Exc
            End Try
        End If
    End Sub

    Public Sub GetOrCreatePaisPefacturaAyuda()

        Dim interBAL As New CLS_Book
        Dim serieBAL As New CLS_SerieBAL
        ' Runs once per series, reading each series' book and linking the country help to its
        ' header ResidenciaFiscal field.
        For Each StrInfo As CLS_SerieInfo In serieBAL.GetSeries
            Dim partidasBookInfo As CLS_BookInfo = interBAL.GetBook(StrInfo.BookId)
            Dim docInfo As New CLS_Template_Fields
            Dim docBAL As New CLS_CFDIPaisDAL
            Dim intHelpId As Integer = 0
            ' The help id is read again from the data layer on every iteration.
            intHelpId = docBAL.GetPaisHelp()
            Try
                If intHelpId > 0 Then
                    docInfo.FieldName = "ResidenciaFiscal"
                    docInfo.SectionType = "E"
                    docInfo.TemplateId = partidasBookInfo.TemplateId
                    Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(docInfo)
                    If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                        docInfo = Campos(0)
                        ' Only HelpId is set before saving. The ObjetoImpuesto detail field, by
                        ' contrast, also receives binding and visibility settings.
                        docInfo.HelpId = intHelpId
                        docInfo.Save()
                    End If
                End If
            Catch exc As Exception
                Throw exc
            End Try
        Next
    End Sub

End Class
End Namespace
