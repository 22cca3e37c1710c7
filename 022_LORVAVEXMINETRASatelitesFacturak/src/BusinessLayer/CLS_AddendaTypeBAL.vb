' Business rules for addenda types, built over CLS_AddendaTypeDAO, which holds the connection
' string and performs every lookup and insert made through the instance. GetAddendaTypeCode walks
' from an invoice's receptor RFC to a matching addenda record and then to its type's code. The
' shared members describe the eBook book that stores these types (its fields, template and
' structure), seed a fixed list of type codes, and register a help lookup for the book. The book
' name and the field names "code" and "description" are shared across these methods, so they must
' stay in step.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    Public Class CLS_AddendaTypeBAL
        ''' <summary>
        ''' Used as both the book's Name and its template Description, and to fetch the book in
        ''' GetAddendaTypeHelpConfiguration, so all three refer to the same book.
        ''' </summary>
        Public Const BookName As String = "efact_AddendaType"

#Region "Atributs"

        ''' <summary>
        ''' Created in the constructor and never replaced; ConnectionString reads and writes
        ''' straight through to it, so set the property before any lookup.
        ''' </summary>
        Private m_AddendaTypeDAO As CLS_AddendaTypeDAO

        ''' <summary>
        ''' GetAddendaTypeCode also copies this value into the CLS_AddendaBAL it creates, so both
        ''' lookups in that method use the same database.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_AddendaTypeDAO.ConnectionString
            End Get
            Set(value As String)
                m_AddendaTypeDAO.ConnectionString = value
            End Set
        End Property

#End Region

#Region "Implementation"

        Public Sub New()
            m_AddendaTypeDAO = New CLS_AddendaTypeDAO
        End Sub

#End Region

#Region "Access Methods"

        Public Function GetAddendaType(ByVal Id As Integer) As CLS_AddendaTypeInfo
            Return m_AddendaTypeDAO.GetEntityObject(Id)
        End Function

        Public Function GetAddendaType(ByVal Code As String) As CLS_AddendaTypeInfo
            Return m_AddendaTypeDAO.GetEntityObject(Code)
        End Function

        Public Function FindBy(ByVal AddendaTypeInfo As CLS_AddendaTypeInfo) As System.Collections.Generic.List(Of CLS_AddendaTypeInfo)
            Return m_AddendaTypeDAO.FindBy(AddendaTypeInfo)
        End Function

#End Region

#Region "AddendaCode"

        ''' <summary>
        ''' Returns Nothing when the invoice is Nothing, its ReceptorRfc is empty, no addenda record
        ''' matches the RFC, or the type found has Id 0 or less. Otherwise it returns that type's
        ''' Code.
        ''' </summary>
        Public Function GetAddendaTypeCode(ByVal Comprobante As CLS_ComprobanteInfo) As String
            Dim lResult As String = Nothing
            Try
                If Comprobante IsNot Nothing Then
                    If Not String.IsNullOrEmpty(Comprobante.ReceptorRfc) Then

                        ' The addenda record is used as a query-by-example filter with only Rfc
                        ' filled in.
                        Dim lAddenda As New CLS_AddendaInfo
                        lAddenda.Rfc = Comprobante.ReceptorRfc
                        Dim lAddendaBAL As New CLS_AddendaBAL With {.ConnectionString = Me.ConnectionString}
                        Dim lAddendas As List(Of CLS_AddendaInfo) = lAddendaBAL.FindBy(lAddenda)
                        If lAddendas IsNot Nothing AndAlso lAddendas.Count > 0 Then
                            ' When several records share the RFC, only the first one returned
                            ' decides the type.
                            lAddenda = lAddendas(0)

                            ' The overload called (by Id or by Code) depends on the declared type
                            ' of AddendaType.
                            Dim lAddendaTypeInfo As CLS_AddendaTypeInfo = Me.GetAddendaType(lAddenda.AddendaType)
                            If lAddendaTypeInfo IsNot Nothing AndAlso lAddendaTypeInfo.Id > 0 Then
                                lResult = lAddendaTypeInfo.Code
                            End If
                        End If

                    End If
                End If
            Catch ex As Exception
                ' Only the message is kept in the new exception, prefixed with the class and
                ' method name, after being echoed to the console. The other methods of this class
                ' do the same.
                Dim lMessage As String = String.Format("CLS_AddendaTypeBAL.GetAddendaTypeCode: {0}", ex.Message)
                Console.WriteLine(lMessage)
                Throw New Exception(lMessage)
            End Try
            Return lResult
        End Function

#End Region

#Region "Structure Table"

        ''' <summary>
        ''' Shared, so it can run without a DAO. It returns two fields. "code" is mandatory, holds
        ''' 50 characters and sits at (5,5) with tab index 0. "description" is optional, holds 500
        ''' characters, sits at (5,25) with tab index 4 and has width 300.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim lResult As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try

                lResult = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                Dim lField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With lField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Clave"
                    .Documentation = "En este campo se guarda la clave del tipo de addenda."
                    ' This field name and "description" below are the column names written into
                    ' the help entry by GetAddendaTypeHelpConfiguration.
                    .FieldName = "code"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                lResult.Add(lField)

                'Descripción del tipo de la addenda
                lField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With lField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Descripción"
                    .Documentation = "En este campo se guarda la descripción del tipo de la addenda."
                    .FieldName = "description"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 300
                End With
                lResult.Add(lField)

            Catch ex As Exception
                Dim lMessage As String = String.Format("CLS_AddendaTypeBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(lMessage)
                Throw New Exception(lMessage)
            End Try
            Return lResult
        End Function

        ''' <summary>
        ''' Uses no instance state. It packages the book header, a descriptive text and the template
        ''' into a CLS_BookStructure for the given assembly name.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim lResult As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim lCertificationAuthority As String
                Dim lBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Dim lTemplate As CoreFoundation.eBook.BusinessLayer.CLS_Template

                ' This text is passed as the third constructor argument of CLS_BookStructure.
                lCertificationAuthority = "Book para almacenar la configuración de los tipos de addendas."

                With lBookInfo
                    ' The book starts with both initial and current folio at 1. LastUser comes
                    ' from the global logged-in user, so that global must be set before this runs.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                    .Name = CLS_AddendaTypeBAL.BookName
                    .Description = "Tipo de Addenda"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.enabled
                End With

                lTemplate = New CoreFoundation.eBook.BusinessLayer.CLS_Template()
                With lTemplate
                    .Description = BookName
                    ' Takes its fields from the shared method above, so changing that layout
                    ' changes every structure built here.
                    .Fields = CLS_AddendaTypeBAL.GetFieldCollectionStructure()
                    .Version = TemplateVersion
                End With

                lResult = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, lBookInfo, lCertificationAuthority, lTemplate)

            Catch ex As Exception
                Dim lMessage As String = String.Format("CLS_AddendaTypeBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(lMessage)
                Throw New Exception(lMessage)
            End Try
            Return lResult
        End Function

        ''' <summary>
        ''' Stamped into the template by GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.8"

#End Region

#Region "VerifyData"
        ''' <summary>
        ''' Seeds thirteen fixed codes in order. Each one is inserted only if it is missing, so
        ''' repeated runs add no duplicates. If any insert throws, the codes after it are not
        ''' processed. When no exception occurs, the result is True, whether or not anything was
        ''' inserted.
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
                Dim lMessage As String = String.Format("CLS_AddendaTypeBAL.VerifyData: {0}", ex.Message)
                Console.WriteLine(lMessage)
                Throw New Exception(lMessage)
            End Try
        End Function

        ''' <summary>
        ''' Returns True only when it inserted a row and Insert returned a positive value. An
        ''' existing code (Id greater than 0) leaves the result False.
        ''' </summary>
        Private Shared Function VerifyAddendaType(ByVal AddendaTypeCode As String, ByVal AddendaTypeDescription As String) As Boolean
            Dim lResult As Boolean
            Try
                Dim lAddendaTypeDAO As New CLS_AddendaTypeDAO
                ' The lookup is by code, so codes are treated as unique keys.
                Dim lAddendaTypeInfo As CLS_AddendaTypeInfo = lAddendaTypeDAO.GetEntityObject(AddendaTypeCode)
                If lAddendaTypeInfo Is Nothing OrElse lAddendaTypeInfo.Id <= 0 Then
                    lAddendaTypeInfo = New CLS_AddendaTypeInfo With {
                    .Code = AddendaTypeCode,
                    .Description = AddendaTypeDescription}
                    lResult = lAddendaTypeDAO.Insert(lAddendaTypeInfo) > 0

                End If
            Catch ex As Exception
                Dim lMessage As String = String.Format("CLS_AddendaTypeBAL.VerifyAddendaType: {0}", ex.Message)
                Console.WriteLine(lMessage)
                Throw New Exception(lMessage)
            End Try
            Return lResult
        End Function

        ''' <summary>
        ''' Returns the Id of the help entry for this book, and creates the entry on first use. It
        ''' returns 0 when the book lookup yields Id 0 or less.
        ''' </summary>
        Public Shared Function GetAddendaTypeHelpConfiguration() As Integer
            Dim lResult As Integer

            Try
                Dim lBooksBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

                Dim lBookInfo = lBooksBal.GetBook(CLS_AddendaTypeBAL.BookName)

                If lBookInfo.Id > 0 Then
                    Dim lTABEST As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
                    Dim tabEstInfo As CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    Dim lHelps As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)

                    tabEstInfo = New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                    tabEstInfo.Description = "AYUDA-TIPOADDENDA"
                    ' The search filters on the description alone, so an existing entry with that
                    ' description is reused as is.
                    lHelps = lTABEST.FindBy(tabEstInfo)

                    If lHelps IsNot Nothing AndAlso lHelps.Count > 0 Then
                        lResult = lHelps(0).Id
                    Else
                        tabEstInfo.Field1 = "code"
                        tabEstInfo.Field2 = "description"
                        ' The entry code is built from the book's Id. For example, book Id 12
                        ' gives "AF4-12".
                        tabEstInfo.Code = String.Format("AF4-{0}", lBookInfo.Id.ToString)
                        tabEstInfo.Header1 = "Clave"
                        tabEstInfo.Header2 = "Descripcion"
                        ' The help lists the book's header table, using the "code" and
                        ' "description" columns defined in GetFieldCollectionStructure.
                        tabEstInfo.TableName = lBookInfo.HeaderTableName
                        ' The result is whatever Save returns for the new entry.
                        lResult = lTABEST.Save(tabEstInfo)
                    End If
                End If
            Catch ex As Exception
                ' Unlike the other methods, this one re-raises the caught exception unchanged,
                ' with no prefix and no console output.
                Throw ex
            End Try
            Return lResult
        End Function
#End Region

    End Class

End Namespace
