' Stores the sheet version of each catalogue in the book c_CartaPorteCatalogosVersiones. The write
' uses the caller's connection and transaction, so it commits or rolls back with the load that
' calls it.
Imports System.Data.SqlClient
Imports CartaPorteCore.EntityObjects.Catalogos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace BusinessLayer.Catalogos
    Public Class CLS_CartaPorteCatalogosVersiones_BAL
        Inherits CLS_CatalogoCP_BAL
        Public Sub New()
            MyBase.New("c_CartaPorteCatalogosVersiones", GetType(CLS_CartaPorteCatalogosVersiones_Info.FieldName))
        End Sub

        ''' <summary>Records the version of the sheet a catalogue was loaded from, in the caller's transaction.</summary>
        Public Sub UpdateVersionCatalogo(Catalogo As String, Version As String, Transaccion As LORVAVEX.PROCNASA.DataAccess.CLS_SqlCommandWithTransaction)
            ' The table name comes from CLS_MAESTRA for this book, resolved inside the same
            ' transaction, not from BookName directly.
            Dim table As String = New CLS_MAESTRA().GetHeaderTableName(BookName, Transaccion)
            Using cmd As New SqlCommand(String.Format("UPDATE {0} SET {1} = @version WHERE {2} = @catalogo", table,
                                                      CLS_CartaPorteCatalogosVersiones_Info.FieldName.Version, CLS_CartaPorteCatalogosVersiones_Info.FieldName.Catalogo),
                                        Transaccion.Connection, Transaccion.Transaction)
                ' A Nothing version is stored as an empty string. A catalogue name with no row
                ' updates zero rows and raises no error.
                cmd.Parameters.AddWithValue("@version", If(Version, ""))
                cmd.Parameters.AddWithValue("@catalogo", Catalogo)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
