' Business layer over ClS_EstatusPagadoDAL for the paid-status catalog, together with the book
' structure that describes it. Each data method forwards to the one DAL built in the constructor.
' ConnectionString reads and writes that DAL's setting, so setting it here affects every later
' call. GetEstatusPagadoBookStructure builds book info and a two-field template from the BookName
' and TemplateVersion constants.
Imports System.data
Imports Minetra.Componentes.BaseDatos.Clases
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class ClS_EstatusPagadoBAL
    ''' <summary>
    ''' Assigned only in New, so all methods share this one DAL and its connection string.
    ''' </summary>
    Private m_EstatusPagadoDAL As ClS_EstatusPagadoDAL

    Public Property ConnectionString() As String
        Get
            Return m_EstatusPagadoDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_EstatusPagadoDAL.ConnectionString = value
        End Set
    End Property

    Public Sub New()

        m_EstatusPagadoDAL = New ClS_EstatusPagadoDAL
    End Sub

    Public Function Insert(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer

        Return m_EstatusPagadoDAL.Insert(EstatusPagadoInfo)
    End Function

    Public Function Update(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Return m_EstatusPagadoDAL.Update(EstatusPagadoInfo)
    End Function

    Public Function GetentityObject(ByVal Row As DataRow) As ClS_EstatusPagadoInfo

        Return m_EstatusPagadoDAL.GetentityObject(Row)
    End Function

    Private Function GetentityObject() As List(Of ClS_EstatusPagadoInfo)
        Return m_EstatusPagadoDAL.GetentityObject()
    End Function

    Public Function InstallDefaultValues() As Boolean

        Return m_EstatusPagadoDAL.InstallDefaultValues()
    End Function

    Public Function GetEstadosPagado() As DataTable
        Return m_EstatusPagadoDAL.GetEstadosPagado
    End Function
    ''' <summary>
    ''' Accepts any object and converts it with CInt before the lookup. For example, the string "2"
    ''' becomes 2 and Nothing becomes 0, while DBNull or non-numeric text throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function GetEstado(ByVal id As Object) As String
        Return m_EstatusPagadoDAL.GetEstado(CInt(id))
    End Function

#Region "Bitacora"
    Public Const BookName As String = "Estatus Pagado"
    Public Const TemplateVersion As String = "4.4.0.8"

    Public Function GetEstatusPagadoBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim __BookDescription As String = "Book Estatus Pagado."


            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' Read from the global gUsuario, which must hold a user at this point. An error
                ' here is caught below and rethrown.
                .LastUser = gUsuario.Login
                .Name = BookName
                ' In this book, BookInfo.Description is set to its own text and differs from
                ' __BookDescription, which is passed separately to CLS_BookStructure.
                .Description = "Catalogo de estatus Pagado"
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName
                .Status = CLS_BookInfo.eStatus.Activo
            End With

            Dim EstatusPagadosFields As New CLS_Template_Field_Collection
            ' The template has two mandatory text fields, each with a length of 500, placed at
            ' Coord_Y 20 and 40.
            Dim f As New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Nombre :"
                .Documentation = "Nombre del estatus"
                .FieldName = "Nombre"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 500
            End With
            EstatusPagadosFields.Add(f)

            f = New CLS_Template_Fields
            With f
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Descripcion :"
                .Documentation = "Descripción del estatus Pagado."
                .FieldName = "Descripcion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 500
            End With
            EstatusPagadosFields.Add(f)


            Dim template As New CLS_Template
            With template
                ' The template takes its name from BookInfo.Name, so it always matches BookName.
                .Description = BookInfo.Name
                .Fields = EstatusPagadosFields
                .Version = TemplateVersion
            End With

            Return New CLS_BookStructure(_AssemblyName, BookInfo, __BookDescription, template)

        Catch err As Exception
            ' The error is prefixed with this method's name, written to the console and rethrown
            ' as a new Exception that carries only that text.
            Dim msg = "eFact.GetEstatusPagadoBookStructure(): " & err.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

#End Region 'Bitacora

End Class
