' A thin layer over CLS_MailTemplateDAO: each query and save goes straight to the DAO, and the DAO
' holds the only copy of the connection string. It also checks for the templates book and creates
' it when it is missing, filling in its fields only after the create succeeds.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The e-mail templates, one per operation type (book eFact_EmailCfg), through CLS_MailTemplateDAO.
    ''' </summary>
    Public Class CLS_MailTemplateBAL
        ''' <summary>
        ''' The DAO owns the connection string; the property below only forwards to it, so a value
        ''' set here is the one every DAO call uses.
        ''' </summary>
        Private ReadOnly m_DAO As New CLS_MailTemplateDAO

        Public Property ConnectionString As String
            Get
                Return m_DAO.ConnectionString
            End Get
            Set(value As String)
                m_DAO.ConnectionString = value
            End Set
        End Property

        Public Function GetMailTemplateByTipoComprobante(TipoInfo As CLS_TipoComprobanteInfo) As CLS_MailTemplateInfo
            Return m_DAO.GetMailTemplateByTipoComprobante(TipoInfo)
        End Function

        Public Function GetMailTemplates() As List(Of CLS_MailTemplateInfo)
            Return m_DAO.GetMailTemplates()
        End Function

        ''' <summary>Inserts the template, or updates it when it has an Id.</summary>
        Public Function Save(TemplateInfo As CLS_MailTemplateInfo) As Integer
            ' An Id above 0 means an update; a new template must arrive with Id 0 or less to be
            ' inserted.
            If TemplateInfo.Id > 0 Then Return m_DAO.Update(TemplateInfo)
            Return m_DAO.Insert(TemplateInfo)
        End Function

        Public Function CheckFields() As Integer
            Return m_DAO.CheckFields()
        End Function

        Public Shared Sub VerifyDefaultTemplatesCfg()
            CLS_MailTemplateDAO.VerifyDefaultTemplatesCfg()
        End Sub

        Public Function CheckIfBookExists() As Boolean
            ' Checked by book name on this instance's connection, the same name the DAO and
            ' CreateBook use.
            Return New CLS_Book With {.ConnectionString = ConnectionString}.ChkifBookExists(CLS_MailTemplateDAO.BookName)
        End Function

        ''' <summary>Creates the templates book when it is missing, then its fields.</summary>
        Public Function CreateBook() As Integer
            ' Returns 0 when the book already exists, so repeating the call does nothing.
            If CheckIfBookExists() Then Return 0
            Dim created As Integer = MOD_Funciones.CreateBook(CLS_MailTemplateDAO.BookName, "Plantillas de correo", True, False, 370, ConnectionString)
            ' Fields are checked only after a positive result from the create, so a failed create
            ' leaves the book without them.
            If created > 0 Then CheckFields()
            Return created
        End Function

        ''' <summary>The templates book; its fields are added by CheckFields once the book exists.</summary>
        Public Function GetEmailBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.Description = "Plantillas de correo", .IsForModule = True, .Name = CLS_MailTemplateDAO.BookName, .HeaderTableName = CLS_MailTemplateDAO.BookName}
            ' The template starts with an empty field collection; the fields are filled in later
            ' against the created book, not from this structure.
            Dim template As New CLS_Template With {.Description = CLS_MailTemplateDAO.BookName, .Fields = New CLS_Template_Field_Collection, .Version = "1.0.0.0"}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, template)
        End Function
    End Class
End Namespace
