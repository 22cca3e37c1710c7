Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

''' <summary>
''' Business layer of the operation types (book eFact_TipoOperacion: TypeDescription and the CFD type it
''' issues, CFDType); the rows and defaults are kept by CLS_TipoOperacionDAO. Callers (the lib, CartaPorte)
''' name it in the root namespace.
''' </summary>
Public Class CLS_TipoOperacionBAL
    Public Const TipoOperacionHelpName As String = "AYUDA-TipoOperacion"
    Private m_TipoOperacionDAO As New CLS_TipoOperacionDAO

    Public Property ConnectionString As String
        Get
            Return m_TipoOperacionDAO.ConnectionString
        End Get
        Set(value As String)
            m_TipoOperacionDAO.ConnectionString = value
        End Set
    End Property

    Public Function GetTipoOperacionBookStructure(Optional ByVal AssemblyName As String = "") As CLS_BookStructure
        If String.IsNullOrEmpty(AssemblyName) Then AssemblyName = GetType(CLS_TipoOperacionBAL).Assembly.GetName().Name
        Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
            .Name = CLS_TipoOperacionDAO.m_BookNamePrefix, .HeaderTableName = CLS_TipoOperacionDAO.m_BookNamePrefix, .IsForModule = True,
            .Description = "Tipos de operación"}
        Dim fields As New CLS_Template_Field_Collection From {
            New CLS_Template_Fields With {.FieldName = "TypeDescription", .FieldType = "TEXTO", .Length = 50, .Description = "Tipo de operación",
                .Documentation = "Nombre del tipo de operación.", .isMandatory = True, .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5, .TabIndex = 0},
            New CLS_Template_Fields With {.FieldName = "CFDType", .FieldType = "NUMERO", .Description = "Tipo de CFD",
                .Documentation = "Tipo de CFD que debe generar la operación. 1 para ingreso, 2 para egreso.", .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 30, .TabIndex = 1}}
        Dim template As New CLS_Template With {.Description = CLS_TipoOperacionDAO.m_BookNamePrefix, .Fields = fields, .Version = "1.0.0.0"}
        Return New CLS_BookStructure(AssemblyName, book, book.Description, template)
    End Function

    Public Sub VerifyDefaultCFDTypes()
        m_TipoOperacionDAO.VerifyDefaultCFDTypes()
    End Sub

    ''' <summary>The first operation type that issues CFDs of type CFDType; Nothing when there is none.</summary>
    Public Function GetTipoOperacionByTypeCFD(ByVal CFDType As TypeCFD) As CLS_TipoOperacionInfo
        Return m_TipoOperacionDAO.GetTipoOperacionByTypeCFD(CFDType)
    End Function

    ''' <summary>The help listing the operation types (TypeDescription); created once, then found by its name. 0 while the book does not exist.</summary>
    Public Function GetOrCreateTipoOperacionHelp() As Integer
        Dim bookId As Integer = (New CLS_Book).GetId(CLS_TipoOperacionDAO.m_BookNamePrefix)
        If bookId <= 0 Then Return 0
        Dim helpDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_HELP
        Dim help As New CLS_TabEstInfo With {.Description = TipoOperacionHelpName}
        Dim found = helpDAL.FindBy(help)
        If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
        help.Field1 = "TypeDescription"
        help.Header1 = "TipoOperacion"
        help.Code = String.Format("AF4-{0}", bookId)
        help.TableName = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA).GetHeaderTableName(CLS_TipoOperacionDAO.m_BookNamePrefix)
        Return helpDAL.Insert(help)
    End Function

    ''' <summary>The help bound to this field of the operation types' book (CLS_TAB_EST.GetBindingId).</summary>
    Public Function GetBinding(FieldName As String, FieldDescription As String) As Integer
        Return (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST).GetBindingId(CLS_TipoOperacionDAO.m_BookNamePrefix, FieldName, FieldDescription)
    End Function
End Class
