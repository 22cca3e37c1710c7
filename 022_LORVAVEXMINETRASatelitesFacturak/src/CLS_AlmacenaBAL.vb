Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

''' <summary>
''' Business layer of the inventory (warehouse) configuration, book eFact_Almacen of CLS_AlmacenDAO:
''' one document with the inventory database connection and the warehouse, document and invoice
''' series the invoices are posted to.
''' </summary>
Public Class CLS_AlmacenaBAL
    Public Const TemplateVersion As String = "1.0.0.0"
    Private Const AlmacenHelp As String = "AYUDA-eFactAlmacen"
    Private m_AlmacenDAO As New CLS_AlmacenDAO

    Public Property ConnectionString() As String
        Get
            Return m_AlmacenDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_AlmacenDAO.ConnectionString = value
        End Set
    End Property

    ''' <summary>The configuration document, Nothing when the book holds none.</summary>
    Public Function GetAlmacenInfo() As CLS_AlmacenInfo
        Return m_AlmacenDAO.GetAlmacenInfo()
    End Function

    ''' <summary>The layout of eFact_Almacen: one header field per column CLS_AlmacenDAO writes.</summary>
    Public Function GetAlmacenInfoBookStructure(AssemblyName As String) As CLS_BookStructure
        Return BusinessLayer.MOD_RetencionBooks.BuildBook(AssemblyName, CLS_AlmacenDAO.BookName, "Manejo de Inventarios", TemplateVersion,
            {"IDAlmacen", "TEXTO", "Id. almacén"}, {"NombreAlmacen", "TEXTO", "Nombre del almacén"}, {"Servidor", "TEXTO", "Servidor"},
            {"BaseDatos", "TEXTO", "Base de datos"}, {"UsuarioConexion", "TEXTO", "Usuario de conexión"}, {"Pass", "TEXTO", "Contraseña"},
            {"Departamento", "TEXTO", "Departamento"}, {"Documento", "TEXTO", "Documento"}, {"SerieFactura", "TEXTO", "Serie de factura"})
    End Function

    ''' <summary>The help listing the warehouses (IDAlmacen, NombreAlmacen); created once, 0 while the book does not exist.</summary>
    Public Function AyudaAlmacen() As Integer
        Return BusinessLayer.MOD_RetencionBooks.GetOrCreateHelp(CLS_AlmacenDAO.BookName, AlmacenHelp, "Nombre del almacén", "IDAlmacen", "NombreAlmacen")
    End Function

    ''' <summary>
    ''' The book holds a single configuration document: when it has none yet, an empty one is stored
    ''' so the configuration screen opens on it.
    ''' </summary>
    Public Sub ImportAlmacen()
        If m_AlmacenDAO.GetDocumentNumber() <= 0 Then
            m_AlmacenDAO.Insert(New CLS_AlmacenInfo)
        End If
    End Sub

    ''' <summary>
    ''' The subset SubSet-eFact_Almacen over the book (the menu option "Manejo de Inventarios" opens it);
    ''' 0 while the book does not exist.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As Integer
        Dim subSetBAL As New CLS_SubSet
        Dim bookId As Integer = New CLS_Book().GetId(CLS_AlmacenDAO.BookName)
        If bookId <= 0 Then Return 0
        Dim subsetInfo As CLS_SubsetInfo = subSetBAL.GetSubSetConfiguration(CLS_AlmacenDAO.SubSetName)
        If subsetInfo Is Nothing Then subsetInfo = New CLS_SubsetInfo
        With subsetInfo
            .Code = CLS_AlmacenDAO.SubSetName
            .Title = "Manejo de Inventarios"
            .AllowEdit = True
            .AllowNew = True
            .AllowDelete = True
            .DisplayEmailButton = False
            .DisplayExcelButton = False
            .DisplayPreviewButton = False
            .SourceId = bookId
            .SourceType = CLS_SubsetInfo.eSubSetSourceType.eBook
        End With
        Return subSetBAL.Save(subsetInfo)
    End Function
End Class
