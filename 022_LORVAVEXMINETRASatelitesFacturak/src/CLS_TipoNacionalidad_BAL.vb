' Defines a catalog book of nationality types with a single TipoNacion field. GetFieldCollection
' supplies the field, and GetBookStructure registers it as a module book whose header table name
' is the book name. GetOrCreateHelp finds or inserts a one-column help on that table, and
' VerifyDefaults hands default-row checks to the DAL. Unlike the state and country classes, this
' class does no spreadsheet seeding and no in-memory code lookup.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA


#Region "Imports"


#End Region

Public Class CLS_TipoNacionalidad_BAL

#Region "Enumeraciones"

#End Region

#Region "Constantes"
#End Region

#Region "Atributos"
    ''' <summary>
    ''' Serves as the key for CLS_Book.GetId and GetHeaderTableName, and is also used as the book
    ''' name, header table name and template description.
    ''' </summary>
    Public Const BookName As String = "Retencion_Nacionalidad"
    ''' <summary>
    ''' Used here only by ConnectionString and VerifyDefaults; the book and help objects in
    ''' GetOrCreateHelp are created without it.
    ''' </summary>
    Private m_TipoNacionalidadDAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_TipoNacionalidad_DAL
    ''' <summary>
    ''' Para cambiar el cambio es necesario cambiar en la vista de SQL para VB y C#
    ''' </summary>
    Public Const TemplateVersion As String = "4.1.9.9"


#End Region

#Region "Propiedades"
    Public Property ConnectionString() As String
        Get
            Return m_TipoNacionalidadDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_TipoNacionalidadDAL.ConnectionString = Value
        End Set
    End Property

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Returns a new collection on each call holding one mandatory TEXTO field, TipoNacion, with
    ''' length 50 and tab 0 at 5,5. GetOrCreateHelp refers to this same column name.
    ''' </summary>
    Public Shared Function GetFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim pTmpFields As New CLS_Template_Field_Collection
            Dim pfield As New CLS_Template_Fields
            With pfield
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Tipo de Nacionalidad"
                .Documentation = "Establece el tipo de nacionalidad ya sea nacional o extranjero"
                .FieldName = "TipoNacion"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = CType("E", Char)
                .TabIndex = 0
            End With
            pTmpFields.Add(pfield)
            Return pTmpFields
        Catch ex As Exception
            Dim _Message As String = "CLS_Estado.GetFieldCollection: " & ex.Message
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Besides the usual metadata (both folios at 1, active status, current user's login), this
    ''' sets HeaderTableName to BookName and IsForModule to True. The template is stamped with
    ''' TemplateVersion, and any failure is rethrown as a plain Exception with the class name as
    ''' prefix.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssamblyName As String) As CLS_BookStructure
        Try
            Dim _message As String = "Book para almacenar los tipos de nacionalliad de retenciones"
            Dim pBookEntity As New CLS_BookInfo
            With pBookEntity
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .HeaderTableName = BookName
                .IsForModule = True
                .Name = BookName
                .Description = "Tipos de Nacionalidad"
                .Status = CLS_BookInfo.eStatus.Activo
            End With

            Dim pTmpTemplate As New CLS_Template
            With pTmpTemplate
                .Description = BookName
                .Fields = GetFieldCollection()
                .Version = TemplateVersion
            End With

            Return New CLS_BookStructure(AssamblyName, pBookEntity, _message, pTmpTemplate)

        Catch ex As Exception
            Dim _Message As String = String.Format("CLS_TipoNacionalidad_BAL: {0}", ex.Message)
            Throw New Exception(_Message)
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el identificador de una ayuda nueva con los maestros de Tipo Nacionalidad-Retencion
    ''' </summary>
    ''' <returns>El identificador de la ayuda</returns>
    Public Function GetOrCreateHelp() As Integer
        ' Returns 0 when the book id is not positive. Otherwise it returns the Id of the first
        ' help whose Description matches, or inserts a new help and returns that Id.
        Dim pBooksBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim pBookId = pBooksBAL.GetId(BookName)
        Dim pEntidadMaesta As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim pTableName = pEntidadMaesta.GetHeaderTableName(BookName)
        Dim pTabEstId As Integer = 0
        If pBookId > 0 Then
            Dim pHELP_DAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim pTabEstInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            With pTabEstInfo
                .Description = "AYUDA-TipoNacionalidad-Retencion"
            End With
            ' Only Description is set for the lookup. The same object is then filled and inserted,
            ' so it keeps this Description, and changing that text makes the next call insert
            ' another help.
            Dim pRes = pHELP_DAL.FindBy(pTabEstInfo)
            If pRes IsNot Nothing AndAlso pRes.Count > 0 Then
                pTabEstId = pRes.Item(0).Id
            Else
                With pTabEstInfo
                    ' Configures only one column and header, unlike the two-column helps for
                    ' states and countries. Code becomes AF4- plus the book id, so book id 5 gives
                    ' AF4-5.
                    .Field1 = "TipoNacion"
                    .Code = String.Format("{0}-{1}", "AF4", pBookId)
                    .Header1 = "Nacionalidad"
                    .TableName = pTableName
                    ' The id returned by Insert is stored on the entity and becomes the return
                    ' value.
                    .Id = pHELP_DAL.Insert(pTabEstInfo)
                    pTabEstId = pTabEstInfo.Id
                End With
            End If
        End If
        Return pTabEstId
    End Function

    ''' <summary>
    ''' Calls the DAL's verifyDefaultRegisters with no arguments and ignores any outcome beyond
    ''' exceptions.
    ''' </summary>
    Public Sub VerifyDefaults()
        m_TipoNacionalidadDAL.verifyDefaultRegisters()

    End Sub

#End Region

End Class
