Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The groups of projects each user may work with (book of CLS_UsuarioAgrupacion_DAL), as the
    ''' users' groupings screen edits them. The book is created the first time it is needed.
    ''' </summary>
    Public Class CLS_UsuarioAgrupacion_BAL
        Private ReadOnly m_DAL As New CLS_UsuarioAgrupacion_DAL

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return Complementos.GetComplementoBookStructure(AssemblyName, CLS_UsuarioAgrupacion_DAL.BookName, "Agrupaciones por usuario", "1.0.0.0", New String(,) {
                {CLS_UsuarioAgrupacion_Info.FieldName.IdUsuario, "TEXTO", "50", "E", ""},
                {CLS_UsuarioAgrupacion_Info.FieldName.IdAgrupacion, "NUMERO", "10", "E", ""},
                {CLS_UsuarioAgrupacion_Info.FieldName.NombreAgrupacion, "TEXTO", "250", "E", ""}})
        End Function

        Private Sub VerifyBook()
            Dim Book As New CLS_Book(ConnectionString)
            If Book.GetBook(CLS_UsuarioAgrupacion_DAL.BookName) Is Nothing Then Book.VerifyBookStruct(GetBookStructure(My.Resources.AssemblyName))
        End Sub

        ''' <summary>
        ''' Every user's grouping rows.
        ''' </summary>
        Public Function getEntityObject() As List(Of CLS_UsuarioAgrupacion_Info)
            VerifyBook()
            Return m_DAL.GetEntityObjects()
        End Function

        ''' <summary>
        ''' Stores the row (new when its Id is 0); returns its id.
        ''' </summary>
        Public Function Save(ByVal Info As CLS_UsuarioAgrupacion_Info) As Integer
            VerifyBook()
            If Info.Id > 0 Then
                m_DAL.Update(Info)
                Return Info.Id
            End If
            Return m_DAL.Insert(Info)
        End Function

        ''' <summary>
        ''' Deletes the user's rows (only the given group's when IdAgrupacion is set).
        ''' </summary>
        Public Function Delete(ByVal Info As CLS_UsuarioAgrupacion_Info) As Integer
            VerifyBook()
            Return m_DAL.Delete(Info)
        End Function
    End Class
End Namespace
