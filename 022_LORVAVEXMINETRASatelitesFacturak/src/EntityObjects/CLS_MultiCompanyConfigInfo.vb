' Keeps the multi-company project configuration: a list of projects (code, RFC, numeric id) and
' named groups that refer to projects by code, persisted as XML in the working directory.
' LoadConfig and SaveConfig move a whole instance to and from the file, so the instance methods'
' changes stay in memory until SaveConfig runs. Lookups compare trimmed strings and take the first
' match, and the group-aware overloads first turn a group's codes into project entries. All
' methods except FindProyectConfig rethrow failures as a plain Exception prefixed with the method
' name.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace EntityObjects
Public Class CLS_MultiCompanyConfigInfo

  ''' <summary>
  ''' Combined with Environment.CurrentDirectory rather than the executable's folder, so load and
  ''' save use whatever directory the process is running in.
  ''' </summary>
  Public Const FileName As String = "MultiCompanyConfig.xml"

#Region "CLASES"

  ''' <summary>
  ''' One project entry; Code and RFC are the lookup keys, and every lookup calls Trim on the stored
  ''' value, so neither may be Nothing in a loaded file.
  ''' </summary>
  Public Class ProjectConfigInfo

    Public Property Code As String
    Public Property RFC As String
    Public Property ProjectId As Integer

  End Class


  ''' <summary>
  ''' Refers to projects by their Code strings, not by object, so a listed code with no matching
  ''' project entry is simply skipped when the group is resolved.
  ''' </summary>
  Public Class ProjectGroupInfo

    Public Property GroupName As String
    Public Property ProjectsCodeList As List(Of String)

  End Class

#End Region 'CLASES

#Region "PROPIEDADES"

  ''' <summary>
  ''' Public read/write so XmlSerializer can fill them; either stays Nothing when the file lacks its
  ''' elements, which the lookup methods check before use.
  ''' </summary>
  Public Property ProjectsConfigList As List(Of ProjectConfigInfo)
  Public Property ProjectsGroupsList As List(Of ProjectGroupInfo)

#End Region 'PROPIEDADES

#Region "CARGAR Y GUARDAR CONFIGURACIÓN"

  ''' <summary>
  ''' Returns Nothing when the file does not exist rather than an empty configuration, so callers
  ''' must handle that case themselves.
  ''' </summary>
  Public Shared Function LoadConfig() As CLS_MultiCompanyConfigInfo

    Try

      Dim Result As CLS_MultiCompanyConfigInfo = Nothing
      Dim FilePath As String = Path.Combine(Environment.CurrentDirectory, FileName)

      If File.Exists(FilePath) Then

        Using Reader As StreamReader = New StreamReader(FilePath)

          'SE DA DE ALTA UN OBJETO PARA SERIALIZAR
          Dim xs As XmlSerializer = New XmlSerializer(GetType(CLS_MultiCompanyConfigInfo))
          Result = xs.Deserialize(Reader)

        End Using 'Reader

      End If

      Return Result

    Catch ex As Exception
      Throw New Exception(String.Format("LoadConfig: {0}", ex.Message))
    End Try

  End Function 'LoadConfig

  Public Shared Sub SaveConfig(Config As CLS_MultiCompanyConfigInfo)

    Try

      If Config Is Nothing Then
        Config = New CLS_MultiCompanyConfigInfo
      End If

      ' The XML is built in memory first and written only afterwards, so a serialization failure
      ' leaves the existing file untouched; WriteAllBytes then replaces the file's whole content.
      Using Stream As MemoryStream = New MemoryStream()

        Using Writer As StreamWriter = New StreamWriter(Stream, Encoding.UTF8)

          'SE DA DE ALTA UN OBJETO PARA SERIALIZAR
          Dim xs As XmlSerializer = New XmlSerializer(Config.GetType)
          xs.Serialize(Writer, Config)
          Dim TxtResult As String = System.Text.Encoding.UTF8.GetString(Stream.ToArray())
          Dim FilePath As String = Path.Combine(Environment.CurrentDirectory, FileName)
          IO.File.WriteAllBytes(FilePath, Stream.ToArray())

        End Using 'Writer
      End Using 'Stream

    Catch ex As Exception
      Throw New Exception(String.Format("SaveConfig: {0}", ex.Message))
    End Try

  End Sub 'SaveConfig

#End Region 'CARGAR Y GUARDAR CONFIGURACIÓN

#Region "AGRUPACIONES"

  ''' <summary>
  ''' Blank names give False; otherwise a group matches when its trimmed name equals the trimmed
  ''' argument, so " Ventas " finds a group stored as "Ventas".
  ''' </summary>
  Public Function GroupExists(GroupName As String) As Boolean

    Try

      If String.IsNullOrWhiteSpace(GroupName) Then
        Return False
      End If

      If Not ProjectsGroupsList Is Nothing AndAlso ProjectsGroupsList.Count > 0 Then
        Return Not ProjectsGroupsList.Find(Function(x As ProjectGroupInfo) x.GroupName.Trim = GroupName.Trim) Is Nothing
      Else
        Return False
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("GroupExists: {0}", ex.Message))
    End Try

  End Function 'GroupExists

#End Region 'AGRUPACIONES

#Region "CONFIGURACION SIN AGRUPACIONES"

  ''' <summary>
  ''' List.Find returns the first entry whose trimmed Code equals the trimmed argument, so with
  ''' duplicate codes only the earliest entry is ever returned.
  ''' </summary>
  Public Function GetProyectConfigByCode(Code As String) As ProjectConfigInfo

    Try

      If String.IsNullOrWhiteSpace(Code) Then
        Return Nothing
      End If

      If Not ProjectsConfigList Is Nothing AndAlso ProjectsConfigList.Count > 0 Then
        Return ProjectsConfigList.Find(Function(x As ProjectConfigInfo) x.Code.Trim = Code.Trim)
      Else
        Return Nothing
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("GetProyectConfigByCode: {0}", ex.Message))
    End Try

  End Function 'GetProyectConfigByCode

  Public Function GetProyectConfigByRfc(Rfc As String) As ProjectConfigInfo

    Try

      If String.IsNullOrWhiteSpace(Rfc) Then
        Return Nothing
      End If

      If Not ProjectsConfigList Is Nothing AndAlso ProjectsConfigList.Count > 0 Then
        Return ProjectsConfigList.Find(Function(x As ProjectConfigInfo) x.RFC.Trim = Rfc.Trim)
      Else
        Return Nothing
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("GetProyectConfigByRfc: {0}", ex.Message))
    End Try

  End Function 'GetProyectConfigByRfc

  ''' <summary>
  ''' Returns the stored list itself, not a copy, so callers that add or remove entries change this
  ''' configuration; an empty list is reported as Nothing.
  ''' </summary>
  Public Function GetProyectsConfigList() As List(Of ProjectConfigInfo)

    Try

      If Not ProjectsConfigList Is Nothing AndAlso ProjectsConfigList.Count > 0 Then
        Return ProjectsConfigList
      Else
        Return Nothing
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("GetProyectsConfigList: {0}", ex.Message))
    End Try

  End Function 'GetProyectsConfigList

#End Region 'CONFIGURACION SIN AGRUPACIONES

#Region "CONFIGURACION CON AGRUPACIONES"

  Public Function GetProyectConfigByCode(Code As String, GroupName As String) As ProjectConfigInfo

    Try

      If String.IsNullOrWhiteSpace(Code) Then
        Return Nothing
      End If

      ' This local variable hides the ProjectsConfigList property inside the method, so the Find
      ' below searches only the group's projects.
      Dim ProjectsConfigList As List(Of ProjectConfigInfo) = GetProyectsConfigList(GroupName)
      If Not ProjectsConfigList Is Nothing AndAlso ProjectsConfigList.Count > 0 Then
        Return ProjectsConfigList.Find(Function(x As ProjectConfigInfo) x.Code.Trim = Code.Trim)
      Else
        Return Nothing
      End If


    Catch ex As Exception
      Throw New Exception(String.Format("GetProyectConfigByCode: {0}", ex.Message))
    End Try

  End Function 'GetProyectConfigByCode

  Public Function GetProyectConfigByRfc(Rfc As String, GroupName As String) As ProjectConfigInfo

    Try

      If String.IsNullOrWhiteSpace(Rfc) Then
        Return Nothing
      End If

      Dim ProjectsConfigList As List(Of ProjectConfigInfo) = GetProyectsConfigList(GroupName)
      If Not ProjectsConfigList Is Nothing AndAlso ProjectsConfigList.Count > 0 Then
        Return ProjectsConfigList.Find(Function(x As ProjectConfigInfo) x.RFC.Trim = Rfc.Trim)
      Else
        Return Nothing
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("GetProyectConfigByRfc: {0}", ex.Message))
    End Try

  End Function 'GetProyectConfigByRfc


  ''' <summary>
  ''' Builds a new list by mapping each of the group's codes, in the group's order, to the first
  ''' project with that trimmed code. Example: codes {"A", " B ", "Z"} with projects A and B give
  ''' [A, B]; Z is skipped, and a code listed twice appears twice. An unknown group, a missing list
  ''' or an empty result gives Nothing, and the group's ProjectsCodeList must not be Nothing because
  ''' the loop enumerates it.
  ''' </summary>
  Public Function GetProyectsConfigList(GroupName As String) As List(Of ProjectConfigInfo)

    Try

      If String.IsNullOrWhiteSpace(GroupName) Then
        Return Nothing
      End If

      If ProjectsConfigList Is Nothing OrElse ProjectsGroupsList Is Nothing Then
        Return Nothing
      End If

      Dim ProjectGroup As ProjectGroupInfo = ProjectsGroupsList.Find(Function(x As ProjectGroupInfo) x.GroupName.Trim = GroupName.Trim)
      If ProjectGroup Is Nothing Then
        Return Nothing
      End If

      Dim ProjectsConfig As List(Of ProjectConfigInfo) = New List(Of ProjectConfigInfo)
      For Each ProjectCode As String In ProjectGroup.ProjectsCodeList
        Dim ProjectConfig As ProjectConfigInfo = ProjectsConfigList.Find(Function(x As ProjectConfigInfo) x.Code.Trim = ProjectCode.Trim)
        If Not ProjectConfig Is Nothing Then
          ProjectsConfig.Add(ProjectConfig)
        End If
      Next

      If Not ProjectsConfig Is Nothing AndAlso ProjectsConfig.Count > 0 Then
        Return ProjectsConfig
      Else
        Return Nothing
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("GetProyectsConfigList: {0}", ex.Message))
    End Try

  End Function 'GetProyectsConfigList

#End Region 'CONFIGURACION CON AGRUPACIONES

  ''' <summary>
  ''' Throws instead of returning Nothing. The lookup without a group runs first so that, when a
  ''' group is given, the error can tell a project outside the group from one that does not exist:
  ''' code "P1" configured but absent from group "G" gives the "no pertenece" message.
  ''' </summary>
  Public Function FindProyectConfig(Code As String, Optional GroupName As String = Nothing) As ProjectConfigInfo

    Dim ProjectConfig As ProjectConfigInfo = GetProyectConfigByCode(Code)

    Dim ProjectFound As Boolean = Not ProjectConfig Is Nothing

    If String.IsNullOrWhiteSpace(GroupName) Then

      If ProjectConfig Is Nothing Then
        Throw New Exception(String.Format("No existe la configuración de proyecto con la clave [{0}]", Code))
      End If

    Else

      ' Existence is checked first because the grouped lookup returns Nothing both for an unknown
      ' group and for a missing project.
      If GroupExists(GroupName) Then
        ProjectConfig = GetProyectConfigByCode(Code, GroupName)
        If ProjectConfig Is Nothing Then
          If ProjectFound Then
            Throw New Exception(String.Format("El proyecto con la clave [{0}] no pertenece a la agrupación [{1}]", Code, GroupName))
          Else
            Throw New Exception(String.Format("No existe la configuración de proyecto con la clave [{0}]", Code, GroupName))
          End If
        End If
      Else
        Throw New Exception(String.Format("No existe la agrupación de proyectos con el nombre [{0}]", GroupName))
      End If

    End If

    Return ProjectConfig

  End Function 'FindProyectConfig

  ''' <summary>
  ''' Removes the project and also its code from every group, so no group keeps a dangling code;
  ''' groups left empty remain, and nothing is persisted until SaveConfig.
  ''' </summary>
  Public Sub DeleteProyectConfig(Code As String)

    Try

      If String.IsNullOrWhiteSpace(Code) Then
        Exit Sub
      End If

      If Not ProjectsConfigList Is Nothing Then
        ProjectsConfigList.RemoveAll(Function(x As ProjectConfigInfo) x.Code.Trim = Code.Trim)
      End If

      If Not ProjectsGroupsList Is Nothing Then
        For Each ProjectGroup As ProjectGroupInfo In ProjectsGroupsList
          If Not ProjectGroup.ProjectsCodeList Is Nothing AndAlso ProjectGroup.ProjectsCodeList.Count > 0 Then
            ProjectGroup.ProjectsCodeList.RemoveAll(Function(x As String) x.Trim = Code.Trim)
          End If
        Next
      End If

    Catch ex As Exception
      Throw New Exception(String.Format("DeleteProyectConfig: {0}", ex.Message))
    End Try

  End Sub 'DeleteProyectConfig


End Class 'CLS_MultiCompanyConfigInfo
End Namespace
