' Keeps a multi-company setup stored as XML: a flat list of projects (code, RFC and numeric id)
' and named groups that refer to projects by code. The shared LoadConfig and SaveConfig read and
' write the whole object through XmlSerializer. The instance lookups then find a project by code
' or RFC, either across all projects or within one group. A group's membership is resolved by
' matching each listed code against the project list, and every match trims both sides and
' compares case-sensitively. Each method with a Try rethrows failures as a new Exception whose
' message is prefixed with the method name.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace EntityObjects
    Public Class CLS_MultiCompanyConfigInfo

        ''' <summary>
        ''' LoadConfig and SaveConfig both combine this name with Environment.CurrentDirectory, so
        ''' they use the process's working directory at the moment of the call.
        ''' </summary>
        Public Const FileName As String = "MultiCompanyConfig.xml"

        Public Class ProjectConfigInfo
            Public Property Code As String
            Public Property RFC As String
            Public Property ProjectId As Integer
        End Class

        ''' <summary>
        ''' ProjectsCodeList holds Code values of ProjectConfigInfo entries; a group refers to
        ''' projects by code and does not hold the project objects.
        ''' </summary>
        Public Class ProjectGroupInfo
            Public Property GroupName As String
            Public Property ProjectsCodeList As List(Of String)
        End Class

        ''' <summary>
        ''' Both lists stay Nothing until assigned or filled by deserialization, which is why every
        ''' lookup below tests them for Nothing first.
        ''' </summary>
        Public Property ProjectsConfigList As List(Of ProjectConfigInfo)
        Public Property ProjectsGroupsList As List(Of ProjectGroupInfo)

        ''' <summary>
        ''' Carga la configuración a partir del archivo "MultiCompanyConfig.xml" colocado a lado del ejecutable
        ''' </summary>
        ''' <returns>Retorna la configuración a partir del archivo, de lo contrario Nothing</returns>
        Public Shared Function LoadConfig() As CLS_MultiCompanyConfigInfo
            Try
                Dim CompanyConfig As CLS_MultiCompanyConfigInfo = Nothing
                ' A missing file is not treated as an error: CompanyConfig stays Nothing and is
                ' returned as is.
                Dim ConfigPath As String = Path.Combine(Environment.CurrentDirectory, FileName)
                If File.Exists(ConfigPath) Then

                    Using reader As New StreamReader(ConfigPath)
                        ' Reads the public properties, nested list items included; any element
                        ' absent from the XML leaves its property Nothing.
                        Dim serializer As New XmlSerializer(GetType(CLS_MultiCompanyConfigInfo))
                        CompanyConfig = serializer.Deserialize(reader)
                    End Using
                End If
                Return CompanyConfig
            Catch ex As Exception
                ' Only the caught exception's message is kept, behind a "LoadConfig:" prefix; the
                ' new exception carries no inner exception.
                Throw New Exception(String.Format("LoadConfig: {0}", ex.Message))
            End Try
        End Function

        Public Shared Sub SaveConfig(Config As CLS_MultiCompanyConfigInfo)
            Try

                ' Passing Nothing writes a default instance whose two lists are Nothing,
                ' overwriting any existing file.
                If Config Is Nothing Then
                    Config = New CLS_MultiCompanyConfigInfo()
                End If

                ' Serializes into a memory buffer and then writes the buffer's bytes in one call;
                ' File.WriteAllBytes creates the file or replaces its whole content.
                Using ms As New MemoryStream

                    Using sw As New StreamWriter(ms, Encoding.UTF8)
                        Dim serializer As New XmlSerializer(Config.GetType)
                        serializer.Serialize(sw, Config)
                        Dim txtXML As String = Encoding.UTF8.GetString(ms.ToArray)

                        File.WriteAllBytes(Path.Combine(Environment.CurrentDirectory, FileName), ms.ToArray)
                    End Using
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("SaveConfig: {0}", ex.Message))
            End Try
        End Sub

        Public Function GroupExists(GroupName As String) As Boolean
            Try
                If String.IsNullOrWhiteSpace(GroupName) Then
                    Return False
                End If

                ' A missing or empty group list gives False without searching.
                If ProjectsGroupsList Is Nothing OrElse ProjectsGroupsList.Count <= 0 Then
                    Return False
                End If

                ' Both names are trimmed before comparing, so " G " matches "G", but "g" does not.
                ' A group whose GroupName is Nothing makes Trim throw, and that failure comes back
                ' wrapped.
                Return (ProjectsGroupsList.Find(Function(x) x.GroupName.Trim = GroupName.Trim) IsNot Nothing)


            Catch ex As Exception
                Throw New Exception(String.Format("GroupExists: {0}", ex.Message))
            End Try
        End Function

        Public Function GetProyectConfigByCode(Code As String) As ProjectConfigInfo
            Try
                If String.IsNullOrWhiteSpace(Code) Then
                    Return Nothing
                End If

                If ProjectsConfigList Is Nothing OrElse ProjectsConfigList.Count <= 0 Then
                    Return Nothing
                End If

                ' List.Find returns the first match, so if two projects share a trimmed code, the
                ' later one is never returned here.
                Return ProjectsConfigList.Find(Function(x) x.Code.Trim = Code.Trim)
            Catch ex As Exception
                Throw New Exception(String.Format("GetProyectConfigByCode: {0}", ex.Message))
            End Try
        End Function

        Public Function GetProyectConfigByCode(Code As String, GroupName As String) As ProjectConfigInfo
            Try
                If String.IsNullOrWhiteSpace(Code) Then
                    Return Nothing
                End If

                ' Searches only the projects listed in the group. A blank group name, an unknown
                ' group, or a group with no existing projects all give Nothing.
                Dim subConfig As List(Of ProjectConfigInfo) = GetProyectsConfigList(GroupName)

                If subConfig Is Nothing OrElse subConfig.Count <= 0 Then
                    Return Nothing
                End If

                Return subConfig.Find(Function(x) x.Code.Trim = Code.Trim)


            Catch ex As Exception
                Throw New Exception(String.Format("GetProyectConfigByCode: {0}", ex.Message))
            End Try
        End Function

        Public Function GetProyectConfigByRfc(Rfc As String) As ProjectConfigInfo
            Try
                If String.IsNullOrWhiteSpace(Rfc) Then
                    Return Nothing
                End If

                If ProjectsConfigList Is Nothing OrElse ProjectsConfigList.Count <= 0 Then
                    Return Nothing
                End If

                ' Same trimming and first-match rule as the code lookup, applied to the RFC field.
                Return ProjectsConfigList.Find(Function(x) x.RFC.Trim = Rfc.Trim)
            Catch ex As Exception
                Throw New Exception(String.Format("GetProyectConfigByRfc: {0}", ex.Message))
            End Try
        End Function

        Public Function GetProyectConfigByRfc(Rfc As String, GroupName As String) As ProjectConfigInfo
            Try
                If String.IsNullOrWhiteSpace(Rfc) Then
                    Return Nothing
                End If

                Dim subConfig As List(Of ProjectConfigInfo) = GetProyectsConfigList(GroupName)

                If subConfig Is Nothing OrElse subConfig.Count <= 0 Then
                    Return Nothing
                End If

                Return subConfig.Find(Function(x) x.RFC.Trim = Rfc.Trim)


            Catch ex As Exception
                Throw New Exception(String.Format("GetProyectConfigByRfc: {0}", ex.Message))
            End Try
        End Function

        Public Function GetProyectsConfigList() As List(Of ProjectConfigInfo)


            Try
                ' An empty list is reported as Nothing, just like a missing one, so callers need
                ' only one check.
                Return If(ProjectsConfigList IsNot Nothing AndAlso ProjectsConfigList.Count > 0, ProjectsConfigList, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("GetProyectsConfigList: {0}", ex.Message))
            End Try
        End Function

        Public Function GetProyectsConfigList(GroupName As String) As List(Of ProjectConfigInfo)


            Try
                If String.IsNullOrWhiteSpace(GroupName) Then
                    Return Nothing
                End If

                ' The found group's ProjectsCodeList is not tested. If it is Nothing, the For Each
                ' below throws and the error is rethrown with this method's prefix.
                If ProjectsConfigList Is Nothing OrElse ProjectsGroupsList Is Nothing Then
                    Return Nothing
                End If

                Dim childGroup As ProjectGroupInfo = ProjectsGroupsList.Find(Function(x) x.GroupName.Trim = GroupName.Trim)
                If childGroup Is Nothing Then
                    Return Nothing
                End If

                Dim projects As New List(Of ProjectConfigInfo)

                ' The result follows the order of the group's code list: codes with no matching
                ' project are skipped, and a code listed twice is added twice. Example: a group
                ' listing "B", "X", "A" with projects A and B yields B then A.
                For Each item As String In childGroup.ProjectsCodeList
                    Dim subItem = ProjectsConfigList.Find(Function(x) x.Code.Trim = item.Trim)
                    If subItem IsNot Nothing Then
                        projects.Add(subItem)
                    End If
                Next

                Return If(projects IsNot Nothing AndAlso projects.Count > 0, projects, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("GetProyectsConfigList: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other lookups, this method throws instead of returning Nothing. It has no
        ''' Try, so its messages reach the caller without a prefix.
        ''' </summary>
        Public Function FindProyectConfig(Code As String, Optional GroupName As String = Nothing) As ProjectConfigInfo
            ' The lookup without a group runs first so that, when the group search fails, the
            ' error can tell "not in this group" apart from "does not exist". Example: code "A"
            ' exists and group "G" exists without it, so the message says it does not belong; code
            ' "Z" exists nowhere, so the message says no configuration exists.
            Dim config As ProjectConfigInfo = GetProyectConfigByCode(Code)
            Dim proyectCodeExists As Boolean = config IsNot Nothing

            ' A blank or Nothing group means no restriction: the project found across all groups
            ' is returned, and an unknown code throws.
            If String.IsNullOrWhiteSpace(GroupName) Then

                If config Is Nothing Then
                    Throw New Exception(String.Format("No existe la configuración de proyecto con la clave [{0}]", Code))
                End If

            Else

                If GroupExists(GroupName) = True Then
                    config = GetProyectConfigByCode(Code, GroupName)

                    If config Is Nothing Then
                        If proyectCodeExists Then
                            Throw New Exception(String.Format("El proyecto con la clave [{0}] no pertenece a la agrupación [{1}]", Code, GroupName))
                        Else
                            Throw New Exception(String.Format("No existe la configuración de proyecto con la clave [{0}]", Code, GroupName))
                        End If
                    End If

                Else
                    Throw New Exception(String.Format("No existe la agrupación de proyectos con el nombre [{0}]", GroupName))
                End If
            End If

            Return config
        End Function

        ''' <summary>
        ''' Removes every project with that trimmed code, then removes that code from every group's
        ''' list, so no group keeps listing a code with no project. The change lives in memory only
        ''' until SaveConfig is called.
        ''' </summary>
        Public Sub DeleteProyectConfig(Code As String)
            Try
                If String.IsNullOrWhiteSpace(Code) Then
                    Return
                End If

                If ProjectsConfigList IsNot Nothing Then
                    ProjectsConfigList.RemoveAll(Function(x) x.Code.Trim = Code.Trim)
                End If

                If ProjectsGroupsList IsNot Nothing Then

                    For Each item In ProjectsGroupsList
                        If item.ProjectsCodeList IsNot Nothing AndAlso item.ProjectsCodeList.Count > 0 Then
                            item.ProjectsCodeList.RemoveAll(Function(x) x.Trim = Code.Trim)
                        End If
                    Next

                End If

            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProyectConfig: {0}", ex.Message))
            End Try
        End Sub

    End Class
End Namespace
