' Business layer for the local withheld-taxes complement. It describes a five-field eBook template
' and saves records through a CLS_RetencionesLocalesDAL created in the constructor. TypeModule
' chooses the book name through NameBook. Save pushes TypeModule onto the DAL before each insert
' or update, so set it before calling either GetBookStructure or Save. Save's optional connection
' string replaces the DAL's connection only when it is not blank, and it stays on the DAL
' afterwards.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports Lorvavex.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
Public Class CLS_RetencionesLocalesBAL

    ''' <summary>
    ''' Created once in New and reused by every Save, so connection and TypeModule changes made
    ''' there carry over between calls.
    ''' </summary>
    Private ImpuestosRetencionLocalesDAL As CLS_RetencionesLocalesDAL
    ''' <summary>
    ''' Left unset, this is ValidaNET, the first enum value. The book is therefore
    ''' "vRetencionesLocales" until TypeModule is set to Zalrevik.
    ''' </summary>
    Private _TypeModule As TypeSystem
    Private TemplateVersion As String = "1.0.0.0"

    Public Property TypeModule() As TypeSystem
        Set(ByVal value As TypeSystem)
            _TypeModule = value
        End Set
        Get
            Return _TypeModule
        End Get
    End Property

    Public Const BookName As String = "gRetencionesLocales"


    Sub New()
        ImpuestosRetencionLocalesDAL = New CLS_RetencionesLocalesDAL
    End Sub

    ''' <summary>
    ''' Folios start at 1 and status at 0. LastUser comes from the global gUsuario's Login. Both the
    ''' book and the template are named by NameBook.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim Info As New CLS_BookInfo()
        Info.ActualFolio = 1
        Info.InitialFolio = 1
        Info.LastUser = Lorvavex.PROCNASA.GLOBAL.gUsuario.Login
        Info.Name = NameBook()
        Info.Description = "Nodo opcional para la expresión de los impuestos locales retenidos"
        Info.Status = 0

        Dim Template As New CLS_Template
        Template.Description = NameBook()
        Template.Version = TemplateVersion
        Template.Fields = GetFieldCollectionStructure()

        ' Info.Description is reused as the structure description, so editing that one string
        ' changes both.
        Return New CLS_BookStructure(AssemblyName, Info, Info.Description, Template)
    End Function

    ''' <summary>
    ''' All fields sit at X = 5. Y goes 5, 25, 45, 65, 85 and TabIndex goes 1, 6, 11, 16, 21,
    ''' because posY grows by 20 and indexTab by 5 after each field.
    ''' </summary>
    Public Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Dim Fields As New CLS_Template_Field_Collection
        Dim field As New CLS_Template_Fields
        Dim posY As Integer = 5
        Dim indexTab As Integer = 1

        field = New CLS_Template_Fields()
        With field
            .Coord_X = 5
            .Coord_Y = posY
            .Description = "Id de comprobante"
            .Documentation = "Id de comprobante"
            .FieldName = "IdComprobante"
            .FieldType = "NUMERO"
            .isMandatory = True
            .Length = 50
            .SectionType = "E"
            .TabIndex = indexTab
        End With
        Fields.Add(field)
        posY += 20
        indexTab += 5

        field = New CLS_Template_Fields()
        With field
            .Coord_X = 5
            .Coord_Y = posY
            .Description = "Id de impuesto"
            .Documentation = "Id de impuesto"
            .FieldName = "IdImpuestoLocal"
            .FieldType = "NUMERO"
            .isMandatory = True
            .Length = 50
            .SectionType = "E"
            .TabIndex = indexTab
        End With
        Fields.Add(field)
        posY += 20
        indexTab += 5

        field = New CLS_Template_Fields()
        With field
            .Coord_X = 5
            .Coord_Y = posY
            .Description = "Impuesto"
            .Documentation = "Nombre del impuesto local retenido"
            .FieldName = "ImpLocRetenido"
            ' ImpLocRetenido is the only text field and allows 250 characters. The other four
            ' fields are numeric with length 50.
            .FieldType = "TEXTO"
            .isMandatory = True
            .Length = 250
            .SectionType = "E"
            .TabIndex = indexTab
        End With
        Fields.Add(field)
        posY += 20
        indexTab += 5

        field = New CLS_Template_Fields()
        With field
            .Coord_X = 5
            .Coord_Y = posY
            .Description = "Tasa"
            .Documentation = "Porcentaje de retención del impuesto local"
            .FieldName = "TasadeRetencion"
            .FieldType = "NUMERO"
            .isMandatory = True
            .Length = 50
            .SectionType = "E"
            .TabIndex = indexTab
        End With
        Fields.Add(field)
        posY += 20
        indexTab += 5

        field = New CLS_Template_Fields()
        With field
            .Coord_X = 5
            .Coord_Y = posY
            .Description = "Importe"
            .Documentation = "Monto del impuesto local retenido"
            .FieldName = "Importe"
            .FieldType = "NUMERO"
            .isMandatory = True
            .Length = 50
            .SectionType = "E"
            .TabIndex = indexTab
        End With
        ' No increment follows the last field. A sixth field would need posY raised to 105 and
        ' indexTab to 26 first.
        Fields.Add(field)

        Return Fields
    End Function

    Public Function Save(RetencionLocal As CLS_RetencionesLocalesInfo, Optional ConnectionStrinDB As String = "") As Integer
        Try
            ' Null, empty or whitespace-only values keep the DAL's existing connection string.
            If Not String.IsNullOrWhiteSpace(ConnectionStrinDB) Then
                ImpuestosRetencionLocalesDAL.ConnectionString = ConnectionStrinDB
            End If

            ImpuestosRetencionLocalesDAL.TypeModule = _TypeModule

            ' Id 0 means insert, and the DAL's result is returned. Any other Id is updated and
            ' returned unchanged.
            If RetencionLocal.Id = 0 Then
                Return ImpuestosRetencionLocalesDAL.Insert(RetencionLocal)
            Else
                ImpuestosRetencionLocalesDAL.Update(RetencionLocal)
                Return RetencionLocal.Id
            End If
        Catch ex As Exception
            Throw New Exception("save: " & ex.Message)
        End Try
    End Function

    Public Overridable Function NameBook() As String
        ' Any value other than Zalrevik, not only ValidaNET, falls through to
        ' "vRetencionesLocales".
        If _TypeModule = CLS_RetencionesLocalesBAL.TypeSystem.Zalrevik Then
            Return BookName
        Else
            Return "vRetencionesLocales"
        End If
    End Function

    ''' <summary>
    ''' The order of these members sets which system an unset TypeModule selects. Reordering them
    ''' changes the default book.
    ''' </summary>
    Public Enum TypeSystem
        ValidaNET
        Zalrevik
    End Enum

End Class
End Namespace
