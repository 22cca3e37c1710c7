' Describes the "CFDIPais" country catalogue book, checks country keys against it and links its
' lookup help into client and series templates. ExisteEnCatalogo keeps the catalogue in dtPais
' after its first load, so later checks reuse that table. GetData and VerifyData both read a
' temporary workbook in the current directory. GetData downloads it when it can, while VerifyData
' only uses the embedded resource and passes the rows to the DAL. The two Ayuda subs set the DAL's
' help id on the "PAIS" field of "eClient" and on the "ResidenciaFiscal" field of each series
' book, changing nothing when the id is not positive or the field is absent.
Option Strict On
Option Explicit On
Imports System.Data
Imports System.IO
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace Business
Public Class CLS_CFDIPaisBAL
    Public Const m_Version As String = "4.4.5.9"
    Public Const m_BookName As String = "CFDIPais"
    Dim m_CFDIPaisDAL As CLS_CFDIPaisDAL
    ''' <summary>
    ''' Cached catalogue for ExisteEnCatalogo. It is filled lazily and never cleared in this class.
    ''' </summary>
    Dim dtPais As DataTable
    Sub New()
        m_CFDIPaisDAL = New CLS_CFDIPaisDAL

    End Sub

    ''' <summary>
    ''' Returns True when any current row has a Clave equal to the key. DataTable.Select compares
    ''' strings case-insensitively unless the table's CaseSensitive is set.
    ''' </summary>
    Public Function ExisteEnCatalogo(ClavePais As String) As Boolean
        ' A missing or empty cache triggers a reload, so an empty catalogue is queried again on
        ' every call.
        If dtPais Is Nothing OrElse dtPais.Rows.Count <= 0 Then

            dtPais = m_CFDIPaisDAL.GetCatalogo()
        End If
        ' Nothing becomes an empty key, and single quotes are doubled for the filter. For example,
        ' "MEX" gives Clave = 'MEX' and O'X gives Clave = 'O''X'. CurrentRows leaves out deleted
        ' rows.
        Dim drs As DataRow() = dtPais.Select(String.Format("{1} = '{0}'", If(ClavePais, "").Replace("'", "''"), "Clave"), "", DataViewRowState.CurrentRows)
        Return drs IsNot Nothing AndAlso drs.Length > 0
    End Function

    ''' <summary>
    ''' Builds six header ("E") fields, stacked 20 units apart from Y 5 to Y 105 and all 112 wide.
    ''' Clave alone has length 50 and tab index 5; the other five share length 100 and tab index 10.
    ''' Failures are rethrown with the message only.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection
        Dim child As CLS_Template_Fields
        Try
            result = New CLS_Template_Field_Collection
            child = New CLS_Template_Fields
            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 5
            child.Description = "Clave"
            child.FieldName = "Clave"
            child.FieldType = "CLAVE"
            child.Hide = False
            child.Length = 50
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 5
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)

            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 25
            child.Description = "Descripcion"
            child.FieldName = "Descripcion"
            child.FieldType = "TEXTO"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 10
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)


            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 45
            child.Description = "FormatoCP"
            child.FieldName = "FormatoCP"
            child.FieldType = "TEXTO"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 10
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)

            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 65
            child.Description = "FormatoIdentidadTributaria"
            child.FieldName = "FormatoIdentidadTributaria"
            child.FieldType = "TEXTO"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 10
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)

            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 85
            child.Description = "ValidacionIdentidadTributaria"
            child.FieldName = "ValidacionIdentidadTributaria"
            child.FieldType = "TEXTO"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 10
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)

            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 105
            child.Description = "Agrupaciones"
            child.FieldName = "Agrupaciones"
            child.FieldType = "TEXTO"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 10
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Uses m_BookName as both book name and header table and stamps m_Version on the template.
    ''' "Recibos emitidos" is the third argument given to CLS_BookStructure. Errors keep the
    ''' original as the inner exception.
    ''' </summary>
    Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim result As CLS_BookStructure = Nothing
        Try

            Dim book As New CLS_BookInfo
            With book

                .Description = "Pais CFDI"
                .IsForModule = True
                .Name = m_BookName
                .HeaderTableName = m_BookName
            End With


            Dim template As New CLS_Template
            With template
                .Description = m_BookName
                .Fields = GetTemplateFieldCollection()
                .Version = m_Version
            End With


            result = New CLS_BookStructure(AssemblyName, book, "Recibos emitidos", template)
        Catch ex As Exception
            Dim exStr As String = String.Format("GetBookStructure: {0}", ex.Message)
            Throw New Exception(exStr, ex)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Reads the catalogue only from the embedded resource, never from the web. It hands the first
    ''' table to the DAL's VerifyData when that table has rows.
    ''' </summary>
    Public Function VerifyData() As Boolean

        Dim excelFileName As String = Path.Combine(Environment.CurrentDirectory, "CFDIPais.xlsx")
        CLS_FileAccess.WriteFile(excelFileName, My.Resources.CfdiPais)
        Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(excelFileName)
        If File.Exists(excelFileName) Then
            File.Delete(excelFileName)
        End If
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim dt As DataTable = ds.Tables(0)

            m_CFDIPaisDAL.VerifyData(dt)
            Return True

        End If

        ' Inside the function, VerifyData names its own return variable, which is never set here.
        ' This line therefore returns False when the workbook gave no table or no rows.
        Return VerifyData
    End Function

    Public Function GetData() As DataTable

        ' The download and the fallback share this name, so the file is overwritten on each call
        ' and removed after reading.
        Dim ExcelFileName As String = "CFDIPais.xlsx"
        Dim ExcelFilePath As String = Path.Combine(Environment.CurrentDirectory, ExcelFileName)

        Dim webpage As String = String.Format("{0}{1}", MOD_General.gCatalogosSATWebFolder, ExcelFileName)

        Dim wb As New WebClient
        Dim exit_code As Boolean = False
        Try

            wb.DownloadFile(New Uri(webpage), ExcelFilePath)
            exit_code = True
        Catch ex As Exception

        End Try
        ' Any download failure leaves exit_code False, and the embedded resource is written
        ' instead.
        If Not exit_code Then
            CLS_FileAccess.WriteFile(ExcelFilePath, My.Resources.CfdiPais)
        End If


        Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(ExcelFilePath)
        If File.Exists(ExcelFilePath) Then
            File.Delete(ExcelFilePath)
        End If
        ' Assumes the workbook yields at least one table; only the first is returned.
        Return ds.Tables(0)

    End Function

    Sub GetOrCreatePaisAyuda()
        Dim book As CLS_BookInfo
        Dim bookBO As New CLS_Book

        book = bookBO.GetBook("eClient")
        If book Is Nothing Then
            Return
        End If
        Dim field As New CLS_Template_Fields
        Dim DAL As New CLS_CFDIPaisDAL
        Dim helpId As Integer = 0
        helpId = DAL.GetPaisHelp()
        Try
            ' A non-positive help id leaves the client "PAIS" field unchanged.
            If helpId <= 0 Then
                Return
            Else
                field.FieldName = "PAIS"
                field.SectionType = "E"c
                field.TemplateId = book.TemplateId
                ' Only the first field matching "PAIS", section "E" and the client template id
                ' gets the help id. Its other properties are saved as loaded.
                Dim fieldBO As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(field)
                If fieldBO IsNot Nothing AndAlso fieldBO.Count > 0 Then
                    field = fieldBO(0)
                    field.HelpId = helpId
                    field.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' For each series, the book is found by the series' BookId, and its "ResidenciaFiscal" header
    ''' field gets the country help id. The help id is reread each time, and a non-positive id skips
    ''' only that series.
    ''' </summary>
    Sub GetOrCreatePaisPefacturaAyuda()
        Dim bookBO As New CLS_Book
        Dim bl As New CLS_SerieBAL
        Dim enumer As List(Of CLS_SerieInfo) = bl.GetSeries()
        For Each serie As CLS_SerieInfo In enumer
            Dim book As CLS_BookInfo
            book = bookBO.GetBook(serie.BookId)

            Dim field As New CLS_Template_Fields
            Dim DAL As New CLS_CFDIPaisDAL
            Dim helpId As Integer = 0
            helpId = DAL.GetPaisHelp()
            Try
                If helpId <= 0 Then
                    Continue For
                Else
                    field.FieldName = "ResidenciaFiscal"
                    field.SectionType = "E"c
                    field.TemplateId = book.TemplateId
                    Dim fieldBO As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(field)
                    If fieldBO IsNot Nothing AndAlso fieldBO.Count > 0 Then
                        field = fieldBO(0)
                        field.HelpId = helpId
                        field.Save()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try

        Next
    End Sub

End Class
End Namespace
