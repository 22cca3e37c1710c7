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

        Public Function SetFoliosControl() As CLS_FoliosControlInfo
            Return m_DAO.SetFoliosControl()
        End Function

        ''' <summary>
        ''' Adds folios to the bought ones (a negative amount gives them back): one purchase row of the
        ''' amount today, and the tally's check key rebuilt, in a new tally when there is none yet.
        ''' </summary>
        Public Sub AddFolios(ByVal Cantidad As Double)
            Dim Control As CLS_FoliosControlInfo = m_DAO.GetEntityObject()
            Control.FoliosComprados += Cantidad
            Control.Folios.Add(New CLS_FoliosControlDetalleInfo With {.FechaCompra = Now, .Cantidad = Cantidad})
            If Control.Id > 0 Then
                m_DAO.Update(Control)
            Else
                m_DAO.Insert(Control)
            End If
        End Sub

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

        ''' <summary>
        ''' The book of the stamping folios (CLS_FoliosControlDAO.BookName): the folios bought and
        ''' consumed with their check key in the header, one detail row per purchase.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return Complementos.GetComplementoBookStructure(AssemblyName, CLS_FoliosControlDAO.BookName, "Control de Folios", "1.0.0.0", New String(,) {
                {CLS_FoliosControlInfo.FieldNames.FolioConsumidos, "NUMERO", "10", "E", ""},
                {CLS_FoliosControlInfo.FieldNames.FoliosComprados, "NUMERO", "10", "E", ""},
                {CLS_FoliosControlInfo.FieldNames.SerialKeyENC, "TEXTO", "500", "E", "1"},
                {"FechaCompra", "FECHA", "10", "D", ""}, {"Cantidad", "NUMERO", "10", "D", ""}, {"SerialKeyDET", "TEXTO", "500", "D", "1"}})
        End Function
    End Class
End Namespace
