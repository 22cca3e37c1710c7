' Exposes the paid-status catalog to callers by forwarding inserts, updates, row-to-entity
' conversion, default-value installation and status lookups to one data-access instance. It also
' builds the eBook structure that registers this catalog as a module book with a template of two
' header text fields. The constructor creates the data-access object that every member and the
' ConnectionString property rely on.
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class ClS_EstatusPagadoBAL

#Region "Variables"

    ''' <summary>
    ''' Created once in the constructor and shared by every method, so all calls run against the
    ''' same connection string.
    ''' </summary>
    Private m_EstatusPagadoDAL As ClS_EstatusPagadoDAL

#End Region

#Region "BookName"
    ''' <summary>
    ''' Used both as the book name and, through eBook.Name, as the template description.
    ''' </summary>
    Public Const BookName As String = "Estatus Pagado"
    ''' <summary>
    ''' Stamped onto the template built in GetEstatusPagadoBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.0.8"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Holds no value of its own; reads and writes go straight to the data-access object, so the
    ''' setting lives there.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_EstatusPagadoDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_EstatusPagadoDAL.ConnectionString = value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        m_EstatusPagadoDAL = New ClS_EstatusPagadoDAL
    End Sub
#End Region

#Region "Methods"

    Public Function Insert(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Return m_EstatusPagadoDAL.Insert(EstatusPagadoInfo)
    End Function

    Public Function Update(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Return m_EstatusPagadoDAL.Update(EstatusPagadoInfo)
    End Function

    Public Function GetentityObject(ByVal Row As System.Data.DataRow) As ClS_EstatusPagadoInfo
        Return m_EstatusPagadoDAL.GetentityObject(Row)
    End Function

    ''' <summary>
    ''' Private, so the full entity list is only reachable from inside this class.
    ''' </summary>
    Private Function GetentityObject() As List(Of ClS_EstatusPagadoInfo)
        Return m_EstatusPagadoDAL.GetentityObject
    End Function

    Public Function InstallDefaultValues() As Boolean
        Return m_EstatusPagadoDAL.InstallDefaultValues()
    End Function

    Public Function GetEstadosPagado() As DataTable
        Return m_EstatusPagadoDAL.GetEstadosPagado()
    End Function
    ''' <summary>
    ''' The parameter is untyped and converted with CInt, so "3" becomes 3, while a non-numeric
    ''' value throws before the data layer is reached.
    ''' </summary>
    Public Function GetEstado(ByVal id) As String
        Return m_EstatusPagadoDAL.GetEstado(CInt(id))
    End Function

    ''' <summary>
    ''' Assembles book info, two template fields and a template into one CLS_BookStructure; any
    ''' failure is rethrown as a plain Exception whose message carries this method's name.
    ''' </summary>
    Public Function GetEstatusPagadoBookStructure(ByVal _AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim eTemplateFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim eTemplateField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Dim stamp As String = "Book Estatus Pagado."
        Try
            Dim eBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' Both folios start at 1.
            eBook.ActualFolio = 1
            eBook.InitialFolio = 1
            ' Reads the logged-in user from the imported global gUsuario; if that is not set, the
            ' resulting error falls to the Catch below.
            eBook.LastUser = gUsuario.Login
            eBook.Name = BookName
            eBook.Description = "Catalogo de estatus Pagado"
            eBook.IsForModule = True
            eBook.ModuleName = My.Resources.AssemblyName
            eBook.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

            eTemplateFields = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            '***************************************************************************************** ENCABEZADO
            eTemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' The two fields share X = 0 and stack vertically at Y = 20 and Y = 40, both with
            ' TabIndex 5.
            eTemplateField.Coord_X = 0
            eTemplateField.Coord_Y = 20
            eTemplateField.Description = "Nombre :"
            eTemplateField.Documentation = "Nombre del estatus"
            eTemplateField.FieldName = "Nombre"
            eTemplateField.FieldType = "TEXTO"
            eTemplateField.isMandatory = True
            eTemplateField.Length = 500
            eTemplateField.Letter = ""
            eTemplateField.Read_Only = False
            eTemplateField.SectionType = CoreFoundation.eBook.BusinessLayer.eSectionType.ENCABEZADO
            eTemplateField.TabIndex = 5
            eTemplateField.Width = 500
            eTemplateFields.Add(eTemplateField)

            eTemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            eTemplateField.Coord_X = 0
            eTemplateField.Coord_Y = 40
            eTemplateField.Description = "Descripcion :"
            eTemplateField.Documentation = "Descripción del estatus Pagado."
            eTemplateField.FieldName = "Descripcion"
            eTemplateField.FieldType = "TEXTO"
            eTemplateField.isMandatory = True
            eTemplateField.Length = 500
            eTemplateField.Letter = ""
            eTemplateField.Read_Only = False
            eTemplateField.SectionType = CoreFoundation.eBook.BusinessLayer.eSectionType.ENCABEZADO
            eTemplateField.TabIndex = 5
            eTemplateField.Width = 500
            eTemplateFields.Add(eTemplateField)

            Dim eTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            eTemplate.Description = eBook.Name
            eTemplate.Fields = eTemplateFields
            eTemplate.Version = TemplateVersion

            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, eBook, stamp, eTemplate)
        Catch ex As Exception
            ' Only the message text survives; the original exception is not attached as an inner
            ' exception.
            Dim m As String = "eFact.GetEstatusPagadoBookStructure(): " & ex.Message
            Console.WriteLine(m)
            Throw New Exception(m)
        End Try
    End Function
#End Region

End Class
