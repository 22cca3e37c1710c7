' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button: the buttons
' parts install in program sections, kept as rows of dbButton (icons as file-field attachments), written under one transaction
' between BeginTransaction and CommitTransaction/RollBackTransaction (an open shared transaction is joined, and its owner ends it).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_Button
        Private Const TableName As String = "dbButton"
        Public Property ConnectionString As String = ""
        Private Work As CLS_CHKConnections

        ''' <summary>The buttons matching the criteria's configuration, program, section and prompt (those given).</summary>
        Public Function FindBy(criteria As CLS_ButtonInfo) As List(Of CLS_ButtonInfo)
            Ensure(TableName, GetType(CLS_ButtonInfo), "Id int not null primary key", ConnectionString)
            Return Load(Of CLS_ButtonInfo)(TableName, "(@p0 = '0' or IdConfiguracion = @p0) and (@p1 = '' or ProgramName = @p1) and (@p2 = '' or ProgramSectionName = @p2) and (@p3 = '' or Prompt = @p3) order by Id",
                                           ConnectionString, CStr(criteria.IdConfiguracion), If(criteria.ProgramName, ""), If(criteria.ProgramSectionName, ""), If(criteria.Prompt, ""))
        End Function

        ''' <summary>Stores the button (new when its Id is 0); returns its Id.</summary>
        Public Function Save(info As CLS_ButtonInfo) As Integer
            Return EntityRows.Save(TableName, info, ConnectionString)
        End Function

        ''' <summary>Stores the icon file of the button.</summary>
        Public Function UploadIconImageFile(buttonId As Integer, filePath As String, userName As String) As Boolean
            Return New CLS_FileFieldAttachmentBAL With {.ConnectionString = ConnectionString}.UploadFile(0, "B", buttonId, "Icon", userName, filePath)
        End Function

        ''' <summary>Joins the open shared transaction (SqlHelper.CHKConnections, e.g. a setup's) or begins one of its own.</summary>
        Public Sub BeginTransaction()
            If SqlHelper.CHKConnections IsNot Nothing AndAlso SqlHelper.CHKConnections.ConnectionEbook IsNot Nothing Then Return
            Work = New CLS_CHKConnections
            Work.StartConnectionsAndTransactions()
            SqlHelper.CHKConnections = Work
        End Sub

        Public Sub CommitTransaction()
            If Work IsNot Nothing Then Work.CloseWithCommit()
            Work = Nothing
        End Sub

        Public Sub RollBackTransaction()
            If Work IsNot Nothing Then Work.CloseWithRollBack()
            Work = Nothing
        End Sub
    End Class
End Namespace
