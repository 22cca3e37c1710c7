' Exposes the form-configuration operations of a data-access object and describes the matching
' book structure. Every data method forwards straight to the one CLS_Configurar_Formulario_DAL
' created in the constructor, and the BAL adds no checks of its own. ConnectionString reads and
' writes that DAL's own setting, so a value set here affects every later call.
' ValidarTipoBusquedaDefaultRecibidos builds on the DataTable overload of GetComponente.
' GetConf_FormularioBookStructure assembles book info and a five-field template from the BookName
' and TemplateVersion constants.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.LorvavexFramework
Imports LORVAVEX.PROCNASA.[GLOBAL]

''' <summary>
''' Modulo Usado para poder configurar las opciones de busqueda en FacturaK
''' y eDocs asi como las opciones de que campos mostrarán y cuales no.
''' </summary>
''' <remarks></remarks>
Public Class CLS_Configurar_Formulario_BAL
    ''' <summary>
    ''' Assigned only in New and never replaced, so every method and the ConnectionString property
    ''' share this one DAL instance and its connection string.
    ''' </summary>
    Private m_ConfigurarFacRecDAL As CLS_Configurar_Formulario_DAL

    Public Property ConnectionString() As String
        Get
            Return m_ConfigurarFacRecDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConfigurarFacRecDAL.ConnectionString = value
        End Set
    End Property

    Public Sub New()

        m_ConfigurarFacRecDAL = New CLS_Configurar_Formulario_DAL
    End Sub

    Public Function Insert(ByVal ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer

        Return m_ConfigurarFacRecDAL.Insert(ConfigurarFacRecInfo)
    End Function

    Public Function Update(ByVal ConfigurarFacRecInfo As CLS_Configurar_Formulario_Info) As Integer
        Return m_ConfigurarFacRecDAL.Update(ConfigurarFacRecInfo)
    End Function

    Public Function GetentityObject(ByVal Row As DataRow) As CLS_Configurar_Formulario_Info

        Return m_ConfigurarFacRecDAL.GetentityObject(Row)
    End Function

    Private Function GetentityObject() As List(Of CLS_Configurar_Formulario_Info)
        Return m_ConfigurarFacRecDAL.GetentityObject()
    End Function

    Public Function InstallDefaultValues() As Boolean

        Return m_ConfigurarFacRecDAL.InstallDefaultValues()
    End Function

    ''' <summary>
    ''' This overload takes all four values and returns an Integer from the DAL. The two-argument
    ''' overload below returns a DataTable instead, and VB picks between them by the number of
    ''' arguments passed.
    ''' </summary>
    Public Function GetComponente(ByVal componente As String, ByVal Descripcion As String, ByVal Formulario As String, ByVal Tipo As String) As Integer

        Return m_ConfigurarFacRecDAL.GetComponente(componente, Descripcion, Formulario, Tipo)

    End Function
    Public Function MetodoBusquedaActual(ByVal Formulario As String) As String
        Return m_ConfigurarFacRecDAL.MetodoBusquedaActual(Formulario)
    End Function

    Public Function GetComponente(ByVal Formulario As String, ByVal Tipo As String) As DataTable

        Return m_ConfigurarFacRecDAL.GetComponente(Formulario, Tipo)

    End Function
    Public Function MetodoBusquedaActualInfo(ByVal Formulario As String) As CLS_Configurar_Formulario_Info
        Return m_ConfigurarFacRecDAL.MetodoBusquedaActualInfo(Formulario)
    End Function
#Region "Instalar"

    ''' <summary>
    ''' This overload of Update takes the key and individual values rather than an info object. The
    ''' single-argument overload above is chosen when only a CLS_Configurar_Formulario_Info is
    ''' passed.
    ''' </summary>
    Public Function Update(ByVal Id As Integer, ByVal Componente As String, ByVal Estatus As Integer, ByVal Formulario As String) As Integer

        Return m_ConfigurarFacRecDAL.Update(Id, Componente, Estatus, Formulario)
    End Function

#End Region

    Public Const BookName As String = "Config_Formulario"
    Public Const TemplateVersion As String = "4.4.0.8"

    ''' <summary>
    ''' Queries the DataTable overload of GetComponente for form XFEC630016 and type "B", then
    ''' converts the Componente column of the first row to an Integer. With no rows it returns 0.
    ''' For example, a first row whose Componente is "3" yields 3, while non-numeric text makes CInt
    ''' throw InvalidCastException.
    ''' </summary>
    Public Function ValidarTipoBusquedaDefaultRecibidos() As Integer ''4.3.0.17
        Dim NuevoVal As Integer = 0
        ' Alias of the current instance, so the lookup runs on this object's DAL and connection
        ' string.
        Dim ConfigFormularioBAL As CLS_Configurar_Formulario_BAL = Me
        Dim dtb As DataTable = ConfigFormularioBAL.GetComponente("XFEC630016", "B")
        If dtb.Rows.Count > 0 Then
            NuevoVal = CInt(dtb.Rows(0)("Componente"))
        End If
        Return NuevoVal
    End Function

    Public Function GetConf_FormularioBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            ' This text is used twice: it is stored in BookInfo.Description and also passed
            ' separately to the CLS_BookStructure constructor.
            Dim __BookDescription As String = "Book Configurar las opciones visibles y metodo de Busqueda de un formulario."


            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' Taken from the global gUsuario, so that global must hold a user when this runs.
                ' Any failure here lands in the Catch below.
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = __BookDescription
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName
                .Status = CLS_BookInfo.eStatus.Activo
            End With

            ' Fields are added with Coord_X fixed at 0 and Coord_Y rising by 20, from 20 to 100,
            ' in the order they are added.
            Dim BookConf_Formulario As New CLS_Template_Field_Collection
            Dim f As New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Componente"
                .Documentation = "Componente"
                .FieldName = "Componente"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 500
            End With
            BookConf_Formulario.Add(f)

            f = New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Descripcion"
                .Documentation = "Descripcion"
                .FieldName = "Descripcion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 1
                .Width = 500
            End With
            BookConf_Formulario.Add(f)

            f = New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Formulario"
                .Documentation = "Formulario"
                .FieldName = "Formulario"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 1
                .Width = 112
            End With
            BookConf_Formulario.Add(f)

            f = New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Tipo"
                .Documentation = "Tipo"
                .FieldName = "Tipo"
                .FieldType = "TEXTO"
                .isMandatory = True
                ' A length of 1 fits single-character type codes such as the "B" that
                ' ValidarTipoBusquedaDefaultRecibidos passes as Tipo.
                .Length = 1
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 2
                .Width = 50
            End With
            BookConf_Formulario.Add(f)

            f = New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Estatus"
                .Documentation = "Estatus"
                .FieldName = "Estatus"
                ' Estatus is the only SINO field in this template, and the only one that leaves
                ' Read_Only at its default.
                .FieldType = "SINO"
                .isMandatory = True
                .Length = 1
                .Letter = ""
                .SectionType = "E"c
                .TabIndex = 3
                .Width = 1
            End With
            BookConf_Formulario.Add(f)

            Dim template As New CLS_Template
            With template
                ' The template is named after BookInfo.Name, which is BookName, and stamped with
                ' TemplateVersion, so book and template both stay tied to the two constants.
                .Description = BookInfo.Name
                .Fields = BookConf_Formulario
                .Version = TemplateVersion
            End With

            Return New CLS_BookStructure(_AssemblyName, BookInfo, __BookDescription, template)

        Catch err As Exception
            ' Any error is prefixed with the method name, echoed to the console and rethrown as a
            ' plain Exception that holds only that message.
            Dim msg = "eFact.GetConf_FormularioBookStructure(): " & err.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
