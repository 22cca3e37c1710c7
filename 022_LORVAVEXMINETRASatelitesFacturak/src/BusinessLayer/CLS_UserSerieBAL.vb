Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The series assigned to each user (book eFact_UserSerie: AsignadoAUsuario, Serie). Once the
    ''' book holds any row, users see only the series assigned to them.
    ''' </summary>
    Public Class CLS_UserSerieBAL
        Private ReadOnly m_DAO As New CLS_UserSerieDAO

        Public Property ConnectionString As String
            Get
                Return m_DAO.ConnectionString
            End Get
            Set(value As String)
                m_DAO.ConnectionString = value
            End Set
        End Property

        ''' <summary>The assignments matching Filtro, a SQL condition on the book's columns.</summary>
        Public Function GetUserSerie(Filtro As String) As List(Of CLS_UserSerieInfo)
            Return m_DAO.GetUserSerie(Filtro)
        End Function

        ''' <summary>The active series joined with their assignments matching Filtro.</summary>
        Public Function GetUserSerieAsDataTable(Filtro As String) As DataTable
            Return m_DAO.GetUserSerieAsDataTable(Filtro)
        End Function

        ''' <summary>Inserts the assignment, or updates it when it has an Id.</summary>
        Public Function Save(Info As CLS_UserSerieInfo) As Integer
            If Info.Id > 0 Then Return m_DAO.Update(Info)
            Return m_DAO.Insert(Info)
        End Function

        Public Function DeleteByUser(Filtro As String) As Integer
            Return m_DAO.DeleteByUser(Filtro)
        End Function

        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim fields As New CLS_Template_Field_Collection
            Dim names As String() = {"AsignadoAUsuario", "Serie"}
            For i As Integer = 0 To names.Length - 1
                fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = names(i), .FieldName = names(i),
                    .FieldType = "TEXTO", .Hide = False, .Length = 100, .Letter = "", .Read_Only = False, .SectionType = "E"c,
                    .TabIndex = 5 + 5 * i, .Width = 112, .ActualizaChecka = True})
            Next
            Dim book As New CLS_BookInfo With {.Description = "Series por usuario", .IsForModule = True, .Name = CLS_UserSerieDAO.m_BookNamePrefix, .HeaderTableName = CLS_UserSerieDAO.m_BookNamePrefix}
            Dim template As New CLS_Template With {.Description = CLS_UserSerieDAO.m_BookNamePrefix, .Fields = fields, .Version = "1.0.0.0"}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, template)
        End Function
    End Class
End Namespace
