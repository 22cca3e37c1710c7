' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL: the suppliers of
' the default book eSupplier.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_SupplierBAL
        Public Const BookName As String = "eSupplier"
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>The documents of eSupplier matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_SupplierInfo, Optional transaction As Object = Nothing) As List(Of CLS_SupplierInfo)
            Return EntityBook.FindBy(BookName, filter, ConnectionString)
        End Function

        Public Function Save(info As CLS_SupplierInfo) As Integer
            Return EntityBook.Save(BookName, info, ConnectionString)
        End Function
        ''' <summary>All the suppliers.</summary>
        Public Function GetSuppliers() As List(Of CLS_SupplierInfo)
            Return FindBy(New CLS_SupplierInfo)
        End Function

        ''' <summary>The supplier of this RFC, Nothing when there is none.</summary>
        Public Function GetEntityObjectByRfc(rfc As String) As CLS_SupplierInfo
            Return FindBy(New CLS_SupplierInfo With {.RFC = If(rfc, "").Trim()}).FirstOrDefault()
        End Function

        ''' <summary>Writes the supplier's Observaciones.</summary>
        Public Sub UpdateObservacion(id As Integer, observacion As String)
            EntityBook.UpdateColumn(BookName, id, "Observaciones", observacion, ConnectionString)
        End Sub
        ''' <summary>The book (one field per entity property) for the assembly to create.</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Proveedores", assemblyName, GetType(CLS_SupplierInfo), EntityBook.FieldsOf(GetType(CLS_SupplierInfo)))
        End Function
        ''' <summary>The structure of the default book eEndUserSupplier: the suppliers' portal users.</summary>
        Public Function GetBookStructureSupplierUsers(assemblyName As String) As CLS_BookStructure
            Return New EndUserSupplier With {.ConnectionString = ConnectionString}.GetBookStructure(assemblyName)
        End Function

        ''' <summary>The suppliers' default integrator (eIntegradorProveedores), made when missing.</summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultIntegrador.GetOrCreate("eIntegradorProveedores", "Proveedores", BookName, ConnectionString)
        End Function
    End Class
End Namespace
