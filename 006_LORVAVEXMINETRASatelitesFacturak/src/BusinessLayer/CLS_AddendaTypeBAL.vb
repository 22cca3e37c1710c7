' Provides the business logic for addenda types. Lookups go through a data-access object held in a
' field, and the ConnectionString property reads and writes that object's connection string, so it
' must be set before instance lookups. GetAddendaTypeCode chains a voucher's receiver RFC to an
' addenda record and then to that record's type code. Shared members describe an eBook book with a
' two-field template, seed a fixed list of type codes, and find or create a help configuration for
' picking types by code and description. Every method with a catch block except the help one logs
' to the console and rethrows a new Exception prefixed with the method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.BaseDeDatos
Imports LORVAVEX.PROCNASA

Namespace BusinessLayer

Public Class CLS_AddendaTypeBAL

    ''' <summary>
    ''' Used as the eBook book name and template description, and later to look the book up again
    ''' when building the help configuration.
    ''' </summary>
    Public Const BookName As String = "efact_AddendaType"
    ''' <summary>
    ''' Version string stamped on the template built by GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.6.8"

    ''' <summary>
    ''' Created in the constructor, so an instance always has one, and ConnectionString reads and
    ''' writes it directly.
    ''' </summary>
    Private m_AddendaTypeDAO As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_AddendaTypeDAO

    Public Property ConnectionString() As String
        Get
            Return m_AddendaTypeDAO.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_AddendaTypeDAO.ConnectionString = Value
        End Set
    End Property

    Public Sub New()
        m_AddendaTypeDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_AddendaTypeDAO
    End Sub

    Public Function GetAddendaType(ByVal Id As Integer) As EntityObjects.CLS_AddendaTypeInfo
        Return m_AddendaTypeDAO.GetEntityObject(Id)
    End Function

    Public Function GetAddendaType(ByVal Code As String) As EntityObjects.CLS_AddendaTypeInfo
        Return m_AddendaTypeDAO.GetEntityObject(Code)
    End Function
    Public Function FindBy(ByVal AddendaTypeInfo As EntityObjects.CLS_AddendaTypeInfo) As List(Of EntityObjects.CLS_AddendaTypeInfo)
        Return m_AddendaTypeDAO.FindBy(AddendaTypeInfo)
    End Function

    ''' <summary>
    ''' Returns Nothing when the voucher is Nothing, its receiver RFC is empty, no addenda matches
    ''' the RFC, or the referenced type is Nothing or has Id 0 or less; otherwise it returns the
    ''' type's Code.
    ''' </summary>
    Public Function GetAddendaTypeCode(ByVal Comprobante As CLS_ComprobanteInfo) As String
        Dim strAddendaCode As String = Nothing
        Try
            If Not Comprobante Is Nothing AndAlso Not String.IsNullOrEmpty(Comprobante.ReceptorRfc) Then
                Dim _Addenda As CLS_AddendaInfo = New CLS_AddendaInfo
                _Addenda.Rfc = Comprobante.ReceptorRfc
                ' A new addenda business object is created on each call and given this object's
                ' connection string, so both lookups use the same connection string.
                Dim Addendas As List(Of CLS_AddendaInfo) = New CLS_AddendaBAL With {.ConnectionString = ConnectionString}.FindBy(_Addenda)
                If Not Addendas Is Nothing Then
                    If Addendas.Count > 0 Then
                        ' When several addendas share an RFC, only the first one returned is used,
                        ' so the order FindBy returns decides the result.
                        _Addenda = Addendas.Item(0)
                        Dim _AddendaType As EntityObjects.CLS_AddendaTypeInfo = Me.GetAddendaType(_Addenda.AddendaType)
                        ' An entity with Id 0 or less is treated the same as Nothing, and the code
                        ' stays Nothing.
                        If Not _AddendaType Is Nothing AndAlso _AddendaType.Id > 0 Then
                            strAddendaCode = _AddendaType.Code
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_AddendaTypeBAL.GetAddendaTypeCode: {0}", ex.Message)
            Console.WriteLine(strError)
            ' The new exception carries only the formatted message text, not the original
            ' exception.
            Throw New Exception(strError)
        End Try
        Return strAddendaCode
    End Function

#Region " Template "
    ''' <summary>
    ''' Shared so it can be called without an instance. Each call builds a fresh collection with a
    ''' mandatory 50-character code field at the top and an optional 500-character description field
    ''' below it.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

        Try
            Dim oTemplate_Field_Collection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection
            Dim oTemplate_Fields As CLS_Template_Fields

            ' The field names "code" and "description" are the same names the help configuration
            ' uses as Field1 and Field2.
            oTemplate_Fields = New CLS_Template_Fields
            oTemplate_Fields.Coord_X = 5
            oTemplate_Fields.Coord_Y = 5
            oTemplate_Fields.Description = "Clave"
            oTemplate_Fields.Documentation = "En este campo se guarda la clave del tipo de addenda."
            oTemplate_Fields.FieldName = "code"
            oTemplate_Fields.FieldType = "TEXTO"
            oTemplate_Fields.isMandatory = True
            oTemplate_Fields.Length = 50
            oTemplate_Fields.Letter = ""
            oTemplate_Fields.Read_Only = False
            oTemplate_Fields.SectionType = "E"c
            oTemplate_Fields.TabIndex = 0
            oTemplate_Field_Collection.Add(oTemplate_Fields)

            oTemplate_Fields = New CLS_Template_Fields
            oTemplate_Fields.Coord_X = 5
            oTemplate_Fields.Coord_Y = 25
            oTemplate_Fields.Description = "Descripción"
            oTemplate_Fields.Documentation = "En este campo se guarda la descripción del tipo de la addenda."
            oTemplate_Fields.FieldName = "description"
            oTemplate_Fields.FieldType = "TEXTO"
            oTemplate_Fields.isMandatory = False
            oTemplate_Fields.Length = 500
            oTemplate_Fields.Letter = ""
            oTemplate_Fields.Read_Only = False
            oTemplate_Fields.SectionType = "E"c
            oTemplate_Fields.TabIndex = 4
            ' Only the description field sets a width; the code field leaves Width unset.
            oTemplate_Fields.Width = 300
            oTemplate_Field_Collection.Add(oTemplate_Fields)

            Return oTemplate_Field_Collection

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_AddendaTypeBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function
    ''' <summary>
    ''' Both folio counters start at 1, and LastUser comes from the global user's login. Any
    ''' exception is wrapped and rethrown, so reaching the final Return means oBookStructure was
    ''' assigned.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim oBookStructure As CLS_BookStructure
        Try
            Dim strObservations As String = "Book para almacenar la configuración de los tipos de addendas."
            Dim oBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            oBookInfo.ActualFolio = 1
            oBookInfo.InitialFolio = 1
            oBookInfo.LastUser = gUsuario.Login
            oBookInfo.Name = BookName
            oBookInfo.Description = "Tipo de Addenda"
            oBookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

            Dim oTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template
            oTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            oTemplate.Description = BookName
            oTemplate.Fields = GetFieldCollectionStructure()
            oTemplate.Version = TemplateVersion

            oBookStructure = New CLS_BookStructure(AssemblyName, oBookInfo, strObservations, oTemplate)
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_AddendaTypeBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
        Return oBookStructure
    End Function
#End Region

#Region " Setup "
    ''' <summary>
    ''' Returns True whenever no exception occurs, whether or not any type was inserted. Each call
    ''' inserts only codes that the lookup does not find, so repeat runs do not add duplicates.
    ''' </summary>
    Public Shared Function VerifyData() As Boolean
        Try
            VerifyAddendaType("Dalvolio", "Addenda para dalvolio")
            VerifyAddendaType("AHMSA", "Addenda para AHMSA")
            VerifyAddendaType("ArcelorMittal", "Addenda para ArcelorMittal")
            VerifyAddendaType("Comex", "Addenda para Comex")
            VerifyAddendaType("Wellario", "Addenda para Wellario")
            VerifyAddendaType("Liverpool", "Addenda para Liverpool")
            VerifyAddendaType("Oxxo", "Addenda para Oxxo")
            VerifyAddendaType("Qualitas", "Addenda para Qualitas")
            VerifyAddendaType("Superneto", "Addenda para Superneto")
            VerifyAddendaType("Volkswagen", "Addenda para Volkswagen")
            VerifyAddendaType("Walmart", "Addenda para Walmart")
            VerifyAddendaType("Santander", "Addenda para Santander")
            VerifyAddendaType("Enertek", "Addenda para Enertek")
            Return True

        Catch ex As Exception
            Dim strError As String = String.Format("CLS_AddendaTypeBAL.VerifyData: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Looks the code up through its own new DAO. Returns True only when a missing type was
    ''' inserted and Insert returned more than 0. Returns False when the type already existed or
    ''' Insert returned 0 or less.
    ''' </summary>
    Private Shared Function VerifyAddendaType(ByVal AddendaTypeCode As String, ByVal AddendaTypeDescription As String) As Boolean
        Try
            Dim _AddendaTypeDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_AddendaTypeDAO
            Dim _AddendaType As EntityObjects.CLS_AddendaTypeInfo
            _AddendaType = _AddendaTypeDAO.GetEntityObject(AddendaTypeCode)
            ' Nothing and a non-positive Id both mean the code is absent.
            If _AddendaType Is Nothing OrElse _AddendaType.Id <= 0 Then
                _AddendaType = New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_AddendaTypeInfo
                _AddendaType.Code = AddendaTypeCode
                _AddendaType.Description = AddendaTypeDescription
                Return _AddendaTypeDAO.Insert(_AddendaType) > 0
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_AddendaTypeBAL.VerifyAddendaType: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
        Return False
    End Function
#End Region

#Region " UI "
    ''' <summary>
    ''' Returns the Id of the help configuration described as "AYUDA-TIPOADDENDA" and creates it on
    ''' first use. Returns 0, the Integer default, when the book's Id is 0 or less.
    ''' </summary>
    Public Shared Function GetAddendaTypeHelpConfiguration() As Integer
        Try
            Dim Id As Integer
            Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim _BOOK As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            BookInfo = _BOOK.GetBook(BookName)
            If BookInfo.Id > 0 Then
                Dim _HELP As CoreFoundation.eBook.BusinessLayer.CLS_HELP = New CoreFoundation.eBook.BusinessLayer.CLS_HELP

                Dim _TabEst As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                _TabEst.Description = "AYUDA-TIPOADDENDA"

                ' An existing help configuration is matched by description, and only the first
                ' match's Id is returned.
                Dim Helps As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = _HELP.FindBy(_TabEst)
                If Not Helps Is Nothing AndAlso Helps.Count > 0 Then
                    Id = Helps.Item(0).Id
                Else
                    _TabEst.Field1 = "code"
                    _TabEst.Field2 = "description"
                    ' The code is built from the book Id; for example, book Id 12 gives "AF4-12".
                    _TabEst.Code = String.Format("AF4-{0}", BookInfo.Id.ToString)
                    _TabEst.Header1 = "Clave"
                    _TabEst.Header2 = "Descripcion"
                    ' The help reads from the book's header table.
                    _TabEst.TableName = BookInfo.HeaderTableName
                    Id = _HELP.Save(_TabEst)
                End If
            End If
            Return Id
        Catch ex As Exception
            ' Rethrows without logging or wrapping, unlike the other methods in this class.
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
