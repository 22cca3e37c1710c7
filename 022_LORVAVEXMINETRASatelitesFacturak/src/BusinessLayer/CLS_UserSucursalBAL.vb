Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The branches assigned to each user (book eFact_UserSucursal: AsignadoAUsuario, Sucursal). Once the
    ''' book holds any row, users see only the branches assigned to them.
    ''' </summary>
    Public Class CLS_UserSucursalBAL
        Private ReadOnly m_DAO As New CLS_UserSucursalDAO

        Public Property ConnectionString As String
            Get
                Return m_DAO.ConnectionString
            End Get
            Set(value As String)
                m_DAO.ConnectionString = value
            End Set
        End Property

        ''' <summary>The assignments matching Filtro, a SQL condition on the book's columns.</summary>
        Public Function GetUserSucursal(Filtro As String) As List(Of CLS_UserSucursalInfo)
            Return m_DAO.GetUserSucursal(Filtro)
        End Function

        ''' <summary>Inserts the assignment, or updates it when it has an Id.</summary>
        Public Function Save(Info As CLS_UserSucursalInfo) As Integer
            If Info.Id > 0 Then Return m_DAO.Update(Info)
            Return m_DAO.Insert(Info)
        End Function

        Public Function DeleteByUser(Filtro As String) As Integer
            Return m_DAO.DeleteByUser(Filtro)
        End Function

        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim fields As New CLS_Template_Field_Collection
            Dim names As String() = {"AsignadoAUsuario", "Sucursal"}
            For i As Integer = 0 To names.Length - 1
                fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = names(i), .FieldName = names(i),
                    .FieldType = "TEXTO", .Hide = False, .Length = 100, .Letter = "", .Read_Only = False, .SectionType = "E"c,
                    .TabIndex = 5 + 5 * i, .Width = 112, .ActualizaChecka = True})
            Next
            Dim book As New CLS_BookInfo With {.Description = "Branches por usuario", .IsForModule = True, .Name = CLS_UserSucursalDAO.m_BookNamePrefix, .HeaderTableName = CLS_UserSucursalDAO.m_BookNamePrefix}
            Dim template As New CLS_Template With {.Description = CLS_UserSucursalDAO.m_BookNamePrefix, .Fields = fields, .Version = "1.0.0.0"}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, template)
        End Function
    End Class
End Namespace
