Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Business
    ''' <summary>
    ''' Catalogue of the time zones a branch (sucursal) issues from (book CFDIZonaHoraria: Identificador and
    ''' ZonaHoraria), filled from the resource spreadsheet ZonasHorarias; its help serves the branches' ZonaHoraria field.
    ''' </summary>
    Public Class CLS_CFDIZonaHorariaBAL
        Public Const m_BookName As String = "CFDIZonaHoraria"
        Public Const HelpName As String = "AYUDA-ZonaHoraria"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = m_BookName, .HeaderTableName = m_BookName, .IsForModule = True, .Description = "Zonas horarias"}
            Dim fields As New CLS_Template_Field_Collection From {
                New CLS_Template_Fields With {.FieldName = "Identificador", .FieldType = "TEXTO", .Length = 100, .Description = "Identificador", .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5, .TabIndex = 0},
                New CLS_Template_Fields With {.FieldName = "ZonaHoraria", .FieldType = "TEXTO", .Length = 300, .Description = "Zona horaria", .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 30, .TabIndex = 1}}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = m_BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>Loads the time zones from the resource spreadsheet (column 0 Identificador, column 1 ZonaHoraria) while the book is empty.</summary>
        Public Sub InsertarRegistrosDefault()
            Dim ds As New CLS_BookDataset(m_BookName, "num_doc > 0")
            If ds.HeaderTable.Rows.Count > 0 Then Return
            Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ZonasHorarias.xls")
            LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(file, My.Resources.ZonasHorarias)
            Try
                For Each row As DataRow In LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(file).Tables(0).Rows
                    Dim r = ds.HeaderTable.NewRow
                    r("Identificador") = row(0).ToString.Trim
                    r("ZonaHoraria") = row(1).ToString.Trim
                    ds.HeaderTable.Rows.Add(r)
                Next
                ds.Update()
            Finally
                IO.File.Delete(file)
            End Try
        End Sub

        ''' <summary>The help listing the time zones; created once, then found by its name. 0 while the book does not exist.</summary>
        Public Function GetHelp_ZonaHoraria() As Integer
            Dim bookId As Integer = (New CLS_Book).GetId(m_BookName)
            If bookId <= 0 Then Return 0
            Dim helpDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP
            Dim help As New CLS_TabEstInfo With {.Description = HelpName}
            Dim found = helpDAL.FindBy(help)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            help.Field1 = "ZonaHoraria" : help.Header1 = "Zona horaria"
            help.Field2 = "Identificador" : help.Header2 = "Identificador"
            help.Code = String.Format("AF4-{0}", bookId)
            help.TableName = (New CLS_MAESTRA).GetHeaderTableName(m_BookName)
            Return helpDAL.Insert(help)
        End Function
    End Class
End Namespace
