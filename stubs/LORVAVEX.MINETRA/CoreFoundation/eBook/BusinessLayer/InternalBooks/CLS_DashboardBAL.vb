' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL: the
' dashboards with their questions, kept as rows of dbDashboard and dbDashboardQuestion.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_DashboardBAL
        Private Const Dashboards As String = "dbDashboard"
        Private Const Questions As String = "dbDashboardQuestion"
        Public Property ConnectionString As String = ""

        Private Sub EnsureTables()
            Ensure(Dashboards, GetType(CLS_DashboardInfo), "Id int not null primary key", ConnectionString)
            Ensure(Questions, GetType(CLS_DashboardQuestionInfo), "DashboardId int not null, Id int not null", ConnectionString)
        End Sub

        ''' <summary>The id of the dashboard of this name, 0 when there is none.</summary>
        Public Function GetId(name As String) As Integer
            EnsureTables()
            Dim d = Load(Of CLS_DashboardInfo)(Dashboards, "Name = @p0", ConnectionString, name).FirstOrDefault()
            Return If(d Is Nothing, 0, d.Id)
        End Function

        ''' <summary>The dashboard of this id, Nothing when there is none.</summary>
        Public Function GetEntityObject(id As Integer) As CLS_DashboardInfo
            EnsureTables()
            Return Load(Of CLS_DashboardInfo)(Dashboards, "Id = @p0", ConnectionString, id).FirstOrDefault()
        End Function

        ''' <summary>Stores the dashboard (the one of the same name when its Id is 0) with its questions; returns its id.</summary>
        Public Function Save(info As CLS_DashboardInfo, questionList As List(Of CLS_DashboardQuestionInfo)) As Integer
            EnsureTables()
            If info.Id <= 0 Then info.Id = GetId(info.Name)
            Dim id = EntityRows.Save(Dashboards, info, ConnectionString)
            Exec(String.Format("delete from {0} where DashboardId = @p0", Questions), ConnectionString, id)
            For i = 0 To If(questionList Is Nothing, 0, questionList.Count) - 1
                questionList(i).Id = i + 1
                Insert(Questions, "DashboardId, Id", {CObj(id), i + 1}, questionList(i), ConnectionString)
            Next
            Return id
        End Function
    End Class
End Namespace
