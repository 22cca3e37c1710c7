' Business layer for per-form component settings, held in one CLS_Configurar_Formulario_DAL
' created in the constructor and kept for the object's lifetime. Most methods pass their arguments
' straight to that DAL and return its result, and ConnectionString reads and writes the DAL's own
' value. ValidarTipoBusquedaDefaultRecibidos builds on the two-argument GetComponente.
' GetConf_FormularioBookStructure describes the eBook book and five-field template used to edit
' these settings.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_Configurar_Formulario_BAL

    Dim m_ConfigurarFacRecDAL As CLS_Configurar_Formulario_DAL
    Public Const BookName As String = "Config_Formulario"
    Public Const TemplateVersion As String = "4.4.0.8"

    ''' <summary>
    ''' Setting this changes the connection of the single DAL instance, so it applies to every later
    ''' call on this object.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_ConfigurarFacRecDAL.ConnectionString
        End Get
        Set(value As String)
            m_ConfigurarFacRecDAL.ConnectionString = value
        End Set
    End Property

    Sub New()

        ' Se crea una nueva instancia.
        Me.m_ConfigurarFacRecDAL = New CLS_Configurar_Formulario_DAL()

    End Sub

    Public Function Insert(ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer

        Return m_ConfigurarFacRecDAL.Insert(ConfigurarFacRecInfo)

    End Function
    Public Function Update(ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer

        Return m_ConfigurarFacRecDAL.Update(ConfigurarFacRecInfo)

    End Function
    Public Function GetentityObject(Row As DataRow) As CLS_Configurar_Formulario_Info

        Return m_ConfigurarFacRecDAL.GetentityObject(Row)

    End Function
    ''' <summary>
    ''' Private, parameterless overload that returns the DAL's full list; it cannot be called from
    ''' outside the class.
    ''' </summary>
    Private Function GetentityObject() As List(Of CLS_Configurar_Formulario_Info)

        Return m_ConfigurarFacRecDAL.GetentityObject

    End Function

    Public Function InstallDefaultValues() As Boolean

        Return m_ConfigurarFacRecDAL.InstallDefaultValues

    End Function
    ''' <summary>
    ''' This four-argument overload returns an Integer, while the two-argument overload below
    ''' returns a DataTable.
    ''' </summary>
    Public Function GetComponente(componente As String, Descripcion As String, Formulario As String, Tipo As String) As Integer

        Return m_ConfigurarFacRecDAL.GetComponente(componente, Descripcion, Formulario, Tipo)

    End Function
    Public Function MetodoBusquedaActual(Formulario As String) As String

        Return m_ConfigurarFacRecDAL.MetodoBusquedaActual(Formulario)

    End Function
    Public Function GetComponente(Formulario As String, Tipo As String) As DataTable

        Return m_ConfigurarFacRecDAL.GetComponente(Formulario, Tipo)

    End Function
    Public Function MetodoBusquedaActualInfo(Formulario As String) As CLS_Configurar_Formulario_Info

        Return m_ConfigurarFacRecDAL.MetodoBusquedaActualInfo(Formulario)

    End Function
    ''' <summary>
    ''' Update overload that takes individual values instead of an info object; the DAL's return
    ''' value is passed through.
    ''' </summary>
    Public Function Update(Id As Integer, Componente As String, Estatus As Integer, Formulario As String) As Integer

        Return m_ConfigurarFacRecDAL.Update(Id, Componente, Estatus, Formulario)

    End Function

    ''' <summary>
    ''' Queries form "XFEC630016" with type "B" and converts the first row's Componente to Integer;
    ''' a stored "2" gives 2. It returns 0 when no row matches. A value that cannot convert to
    ''' Integer makes CType throw.
    ''' </summary>
    Public Function ValidarTipoBusquedaDefaultRecibidos() As Integer

        Dim Result As Integer = 0
        ' This is the same instance, so the query uses this object's DAL and connection string.
        Dim BAL As CLS_Configurar_Formulario_BAL = Me

        Dim Dt As DataTable = BAL.GetComponente("XFEC630016", "B")

        If Dt.Rows.Count > 0 Then
            Result = CType(Dt.Rows(0)("Componente"), Integer)
        End If

        Return Result

    End Function
    ''' <summary>
    ''' Builds a module-scoped book, five template fields and a template, then wraps them for the
    ''' given assembly. Failures are logged and rethrown with a prefix.
    ''' </summary>
    Public Function GetConf_FormularioBookStructure(_AssemblyName As String) As CLS_BookStructure

        Try

            ' Same text as booki.Description below; this copy becomes the structure's description
            ' argument.
            Dim Descripcion As String = "Book Configurar las opciones visibles y metodo de Busqueda de un formulario."
            Dim booki As New CLS_BookInfo
            booki.ActualFolio = 1
            booki.InitialFolio = 1
            booki.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            booki.Name = BookName
            booki.Description = "Book Configurar las opciones visibles y metodo de Busqueda de un formulario."
            booki.IsForModule = True
            ' IsForModule is set together with a module name taken from the project resources.
            booki.ModuleName = My.Resources.AssemblyName
            booki.Status = CLS_BookInfo.eStatus.Activo


            'Llenar los campos del template.
            Dim Fields As New CLS_Template_Field_Collection
            Dim fieldi As CLS_Template_Fields

            fieldi = New CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 20
            fieldi.Description = "Componente"
            fieldi.Documentation = "Componente"
            fieldi.FieldName = "Componente"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = True
            fieldi.Length = 500
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"c
            fieldi.TabIndex = 0
            fieldi.Width = 500
            Fields.Add(fieldi)

            fieldi = New CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 40
            fieldi.Description = "Descripcion"
            fieldi.Documentation = "Descripcion"
            fieldi.FieldName = "Descripcion"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = True
            fieldi.Length = 500
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"c
            fieldi.TabIndex = 1
            fieldi.Width = 500
            Fields.Add(fieldi)

            fieldi = New CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 60
            fieldi.Description = "Formulario"
            fieldi.Documentation = "Formulario"
            fieldi.FieldName = "Formulario"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = True
            fieldi.Length = 20
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"c
            ' Shares TabIndex 1 with Descripcion.
            fieldi.TabIndex = 1
            fieldi.Width = 112
            Fields.Add(fieldi)

            fieldi = New CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 80
            fieldi.Description = "Tipo"
            fieldi.Documentation = "Tipo"
            fieldi.FieldName = "Tipo"
            fieldi.FieldType = "TEXTO"
            fieldi.isMandatory = True
            ' Both Tipo and Estatus have Length 1; the search above passes the single character
            ' "B" as Tipo.
            fieldi.Length = 1
            fieldi.Letter = ""
            fieldi.Read_Only = False
            fieldi.SectionType = "E"c
            fieldi.TabIndex = 2
            fieldi.Width = 50
            Fields.Add(fieldi)

            fieldi = New CLS_Template_Fields
            fieldi.Coord_X = 0
            fieldi.Coord_Y = 100
            fieldi.Description = "Estatus"
            fieldi.Documentation = "Estatus"
            fieldi.FieldName = "Estatus"
            fieldi.FieldType = "SINO"
            fieldi.isMandatory = True
            fieldi.Length = 1
            fieldi.Letter = ""
            ' Read_Only is not set in this block, so it keeps the default that CLS_Template_Fields
            ' gives it.
            fieldi.SectionType = "E"c
            fieldi.TabIndex = 3
            fieldi.Width = 1
            Fields.Add(fieldi)

            Dim TemplateI As New CLS_Template
            TemplateI.Description = booki.Name
            TemplateI.Fields = Fields
            ' The template is versioned by this class's own constant, which is separate from
            ' CLS_ConfiguracionBAL's.
            TemplateI.Version = TemplateVersion

            Return New CLS_BookStructure(_AssemblyName, booki, Descripcion, TemplateI)

        Catch ex As Exception
            Dim Msg As String = "eFact.GetConf_FormularioBookStructure(): " & ex.Message
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

    End Function

End Class
