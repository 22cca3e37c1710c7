' Generic book logic for the waybill's transport figures, wrapping a CLS_CartaPorteFigura_DAL(Of
' T) that owns the book name, connection string and link fields. GetTemplateFields lists the
' header fields in capture order, then the DAL's link fields, then one detail field, and
' GetBookStructure wraps them with the header and detail table names. GetEntityHeader,
' GetEntityDetails and Save hand rows and entities to the DAL. Four concrete classes fix the
' waybill book names, and CLS_eFigura_BAL derives the catalogue variants, which are built with
' WithLinks False and a default subset code.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The book of one kind of transport figure of the waybill: its structure (the figure, its address, the link ids
    ''' and the parts of transport it answers for), reading rows of the waybill data set and saving.
    ''' </summary>
    Partial Public MustInherit Class CLS_CartaPorteFigura_BAL(Of T As {CLS_TipoFigura_Info, New})
        Public Const TemplateVersion As String = "1.0.0.0"
        ''' <summary>
        ''' The DAL owns the book name and connection string, and the properties below only delegate
        ''' to it, so both layers always agree.
        ''' </summary>
        Protected ReadOnly m_DAL As CLS_CartaPorteFigura_DAL(Of T)
        Private ReadOnly m_Description As String

        ''' <summary>
        ''' WithLinks is handed to the DAL; the catalogue classes pass False.
        ''' </summary>
        Protected Sub New(BookName As String, Description As String, Optional WithLinks As Boolean = True)
            m_DAL = New CLS_CartaPorteFigura_DAL(Of T)(BookName, WithLinks)
            m_Description = Description
        End Sub

        Public Property ConnectionString As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property BookName As String
            Get
                Return m_DAL.BookName
            End Get
        End Property

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The header and detail tables are BookName and BookName plus DET, for example
                ' CartaPorteOperador and CartaPorteOperadorDET.
                Dim bookInfo As New CLS_BookInfo With {.Name = BookName, .Description = m_Description, .HeaderTableName = BookName, .DetailTableName = BookName & "DET"}
                Dim template As New CLS_Template With {.Version = TemplateVersion, .Description = BookName, .Fields = GetTemplateFields()}
                Return New CLS_BookStructure(AssemblyName, bookInfo, String.Format("Book {0}", BookName), template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Overridable, so a book can change or extend the field list.
        ''' </summary>
        Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Field_Collection
            ' Fields.Count before each Add gives the position: Extranjero at Y 5/tab 0, RFC at Y
            ' 26/tab 4, Nombre at Y 47/tab 8. The detail field continues the same count.
            Dim add = Sub(name As String, tipo As String, largo As Integer, seccion As Char)
                          Fields.Add(New CLS_Template_Fields With {.FieldName = name, .Description = name, .FieldType = tipo, .Length = largo, .SectionType = seccion,
                                     .Coord_X = 5, .Coord_Y = 5 + Fields.Count * 21, .TabIndex = Fields.Count * 4, .Width = 112})
                      End Sub
            add(CLS_TipoFigura_Info.FieldName.Extranjero, "SINO", 0, "E"c)
            add(CLS_TipoFigura_Info.FieldName.RFC, "CLAVE", 13, "E"c)
            add(CLS_TipoFigura_Info.FieldName.Nombre, "TEXTO", 254, "E"c)
            add(CLS_TipoFigura_Info.FieldName.NumRegIdTrib, "TEXTO", 40, "E"c)
            add(CLS_TipoFigura_Info.FieldName.ResidenciaFiscal, "CLAVE", 3, "E"c)
            add(CLS_TipoFigura_Info.FieldName.NumLicencia, "TEXTO", 16, "E"c)
            add(CLS_TipoFigura_Info.FieldName.DomicilioEspecificado, "SINO", 0, "E"c)
            ' Referencia takes 250 characters; the other address parts take 100.
            For Each name In {"Calle", "NumeroExterior", "NumeroInterior", "Colonia", "Localidad", "Referencia", "Municipio", "Estado"}
                add(name, "TEXTO", If(name = "Referencia", 250, 100), "E"c)
            Next
            add(CLS_TipoFigura_Info.FieldName.Pais, "CLAVE", 3, "E"c)
            add(CLS_TipoFigura_Info.FieldName.CodigoPostal, "TEXTO", 12, "E"c)
            ' Adds one numeric header field for each link field the DAL reports.
            For Each name In m_DAL.LinkFields
                add(name, "NUMERO", 0, "E"c)
            Next
            ' This is the only detail-section field ('D'), added last so the header fields keep
            ' their order.
            add(CLS_TipoFigura_Info.FieldName.Details.ParteTransporte, "CLAVE", 5, "D"c)
            Return Fields
        End Function

        Public Function GetEntityHeader(ByVal row As DataRow) As T
            ' DirectCast throws InvalidCastException if the DAL returns an object that is not a T.
            Return DirectCast(m_DAL.GetEntityHeader(row), T)
        End Function

        Public Function GetEntityDetails(ByVal row As DataRow) As CLS_TipoFigura_Info.CLS_ParteTransporte_Info
            Return m_DAL.GetEntityDetail(row)
        End Function

        ''' <summary>Id 0 inserts and returns the new Id; any other Id updates and returns it, or 0 when no row changed.</summary>
        Public Function Save(ByVal EntityObject As T) As Integer
            Try
                ' A missing entity is reported through the same wrapped Save error as a DAL
                ' failure.
                If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                If EntityObject.Id = 0 Then Return m_DAL.Insert(EntityObject)
                Return If(m_DAL.Update(EntityObject) > 0, EntityObject.Id, 0)
            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
            End Try
        End Function
    End Class

    Partial Public Class CLS_CartaPorteOperador_BAL
        Inherits CLS_CartaPorteFigura_BAL(Of CLS_CartaPorteOperador_Info)
        Public Sub New()
            ' Waybill figure books keep the default WithLinks True.
            MyBase.New("CartaPorteOperador", "Operadores del transporte de la Carta Porte.")
        End Sub
    End Class

    Partial Public Class CLS_CartaPortePropietario_BAL
        Inherits CLS_CartaPorteFigura_BAL(Of CLS_CartaPortePropietario_Info)
        Public Sub New()
            MyBase.New("CartaPortePropietario", "Propietarios del transporte de la Carta Porte.")
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteArrendatario_BAL
        Inherits CLS_CartaPorteFigura_BAL(Of CLS_CartaPorteArrendatario_Info)
        Public Sub New()
            MyBase.New("CartaPorteArrendatario", "Arrendatarios del transporte de la Carta Porte.")
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteNotificado_BAL
        Inherits CLS_CartaPorteFigura_BAL(Of CLS_CartaPorteNotificado_Info)
        Public Sub New()
            MyBase.New("CartaPorteNotificado", "Notificados del transporte de la Carta Porte.")
        End Sub
    End Class
    ''' <summary>A catalogue of transport figures (the capture's help books eOperadores, ePropietarios...): the figure and its address.</summary>
    Partial Public MustInherit Class CLS_eFigura_BAL(Of T As {CLS_TipoFigura_Info, New})
        Inherits CLS_CartaPorteFigura_BAL(Of T)
        ''' <summary>
        ''' Built in the constructor as Subset_ plus the book name, for example
        ''' Subset_ePropietarios.
        ''' </summary>
        Protected ReadOnly DefaultSubsetCode As String
        Protected ReadOnly SubsetTitle As String

        Protected Sub New(BookName As String, Description As String, SubsetTitle As String)
            ' Passes WithLinks False for every catalogue book.
            MyBase.New(BookName, Description, False)
            DefaultSubsetCode = "Subset_" & BookName
            Me.SubsetTitle = SubsetTitle
        End Sub
    End Class

    Partial Public Class CLS_eOperador_BAL
        Inherits CLS_eFigura_BAL(Of CLS_eOperador_Info)
        Public Sub New()
            ' The operator catalogue takes its book name from the DAL constant; the other
            ' catalogues give it as a literal.
            MyBase.New(CLS_eOperador_DAL.BookName, "Catálogo de operadores.", "Operadores registrados")
        End Sub
    End Class

    Partial Public Class CLS_ePropietario_BAL
        Inherits CLS_eFigura_BAL(Of CLS_ePropietario_Info)
        Public Sub New()
            MyBase.New("ePropietarios", "Catálogo de propietarios.", "Propietarios registrados")
        End Sub
    End Class

    Partial Public Class CLS_eArrendatario_BAL
        Inherits CLS_eFigura_BAL(Of CLS_eArrendatario_Info)
        Public Sub New()
            MyBase.New("eArrendatarios", "Catálogo de arrendatarios.", "Arrendatarios registrados")
        End Sub
    End Class

    Partial Public Class CLS_eNotificado_BAL
        Inherits CLS_eFigura_BAL(Of CLS_eNotificado_Info)
        Public Sub New()
            MyBase.New("eNotificados", "Catálogo de notificados.", "Notificados registrados")
        End Sub
    End Class
End Namespace
