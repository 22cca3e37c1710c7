Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
    ''' <summary>
    ''' The stamping folios bought and consumed (book of CLS_FoliosControlDAO), and the warning mail
    ''' when most of them are used, written like CLS_SerieBAL.NotifyCantidadFolios.
    ''' </summary>
    Public Class CLS_FoliosControlBAL
        Private ReadOnly m_DAO As New CLS_FoliosControlDAO

        Public Property ConnectionString As String
            Get
                Return m_DAO.ConnectionString
            End Get
            Set(value As String)
                m_DAO.ConnectionString = value
            End Set
        End Property

        Public Function GetEntityObject() As CLS_FoliosControlInfo
            Return m_DAO.GetEntityObject()
        End Function

        Public Function GetFoliosControl() As CLS_FoliosControlInfo
            Return m_DAO.GetFoliosControl()
        End Function

        Public Function GetFoliosControl(Transaction As CLS_SqlCommandWithTransaction) As CLS_FoliosControlInfo
            Return m_DAO.GetFoliosControl(Transaction)
        End Function

        ''' <summary>The book eFact_FoliosControl: bought and consumed counts with their key, and one detail line per purchase.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = CLS_FoliosControlDAO.BookName, .HeaderTableName = CLS_FoliosControlDAO.BookName, .DetailTableName = CLS_FoliosControlDAO.BookName & "_DET",
                .IsForModule = True, .Description = "Control de folios"}
            Dim defs = {({"FoliosComprados", "NUMERO", "Folios comprados", "E"}), ({"FoliosConsumidos", "NUMERO", "Folios consumidos", "E"}),
                        ({"SerialKeyENC", "TEXTO", "Llave", "E"}), ({"FechaCompra", "FECHA", "Fecha de compra", "D"}),
                        ({"Cantidad", "NUMERO", "Cantidad", "D"}), ({"SerialKeyDET", "TEXTO", "Llave de la compra", "D"})}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To defs.Length - 1
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .Length = If(defs(i)(1) = "TEXTO", 500, 50), .SectionType = CChar(defs(i)(3)), .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i, .Read_Only = True})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = CLS_FoliosControlDAO.BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        Public Function SetFoliosControl() As CLS_FoliosControlInfo
            Return m_DAO.SetFoliosControl()
        End Function

        ''' <summary>
        ''' Once more than 80% of the bought folios are consumed, mails the administrator (at most
        ''' once a day, the day kept in the project variable Facturak/Folios/CantidadFolios).
        ''' </summary>
        Public Function NotifyCantidadFolios(FoliosInfo As CLS_FoliosControlInfo, GeneralCfg As Estuder.EntityObjects.CLS_EstuderConfigurationInfo) As Boolean
            If FoliosInfo Is Nothing OrElse FoliosInfo.FoliosComprados <= 0 OrElse FoliosInfo.FolioConsumidos / FoliosInfo.FoliosComprados * 100 <= 80 Then Return False
            Dim variables As New eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            Dim pVar As eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo = variables.GetProjectVariable("Facturak", "Folios", "CantidadFolios")
            If pVar IsNot Nothing AndAlso pVar.FechaValue.Date = Today Then Return False
            Try
                Dim compania As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo
                Dim strTo() As String = {GeneralCfg.AdministratorEmail}
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, GeneralCfg.SmtpLogin, "FACTURAK", strTo, String.Format("Folios {0}", compania.NombreComercial), String.Format("IMPORTANTE: Unicamente le restan {0} folios. Considere la solicitud de mas folios ya que de lo contrario se puede quedar sin folios.", FoliosInfo.FoliosComprados - FoliosInfo.FolioConsumidos), True, True, Nothing, GeneralCfg.SmtpSSL)
                If pVar Is Nothing Then
                    pVar = New eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo With {.ProgramName = "Facturak", .SectionName = "Folios", .VariableName = "CantidadFolios", .ValueType = "FECHA"}
                End If
                pVar.FechaValue = Now
                variables.Save(pVar)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
