' Business layer for the local-taxes complement. It describes a four-field eBook template and
' saves records through a CLS_ImpuestosLocalesDAL created in the constructor. TypeModule picks the
' book name that GetBookStructure uses, through NameBook. Save copies TypeModule onto the DAL
' before each insert or update, so set it before either call to target the intended system.
' DeleteOld calls the DAL without copying TypeModule, so the DAL keeps whatever value it last
' received.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports Lorvavex.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
Public Class CLS_ImpuestosLocalesBAL

    Private ImpuestosLocalesDAL As CLS_ImpuestosLocalesDAL
    ''' <summary>
    ''' Left unset, this is ValidaNET, the first enum value. NameBook therefore returns
    ''' "vImpuestosLocales" until TypeModule is set to Zalrevik.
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

    Public Const BookName As String = "gImpuestosLocales"

    Sub New()
        ImpuestosLocalesDAL = New CLS_ImpuestosLocalesDAL()
    End Sub

    ''' <summary>
    ''' Folios start at 1 and status at 0. The book info and the template both take their name from
    ''' NameBook, so changing TypeModule between calls produces differently named books.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim Description As String = "Book para almacenar la información de los impuestos locales."
        Dim Info As New CLS_BookInfo()
        Info.ActualFolio = 1
        Info.InitialFolio = 1
        Info.LastUser = Lorvavex.PROCNASA.GLOBAL.gUsuario.Login
        Info.Name = NameBook()
        Info.Description = "Impuestos locale."
        Info.Status = 0

        Dim Template As New CLS_Template
        Template.Description = NameBook()
        Template.Version = TemplateVersion
        Template.Fields = GetFieldCollectionStructure()

        Return New CLS_BookStructure(AssemblyName, Info, Description, Template)
    End Function

    ''' <summary>
    ''' Fields stack in one column at X = 5. posY starts at 5 and grows by 20, and indexTab starts
    ''' at 1 and grows by 5. The four fields therefore get Y 5, 25, 45, 65 and TabIndex 1, 6, 11,
    ''' 16.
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
            .Description = "Id de Comprobante"
            .Documentation = "Id de Comprobante"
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
            .Description = "Version"
            .Documentation = "Atributo requerido para expresar la versión del complemento"
            .FieldName = "Version"
            .FieldType = "TEXTO"
            .isMandatory = True
            ' Version is the only text field and allows 250 characters. The three numeric fields
            ' allow 50.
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
            .Description = "Impuesto Translado"
            .Documentation = "Atributo requerido para expresar la suma total de traslados aplicables"
            .FieldName = "TotaldeTraslados"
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
            .Description = "Total Retenciones"
            .Documentation = "Atributo requerido para expresar la suma total de Retenciones aplicables"
            .FieldName = "TotaldeRetenciones"
            .FieldType = "NUMERO"
            .isMandatory = True
            .Length = 50
            .SectionType = "E"
            .TabIndex = indexTab
        End With
        ' No increment follows the last field. A new field appended here must first add 20 to posY
        ' and 5 to indexTab, giving Y 85 and tab 21.
        Fields.Add(field)

        Return Fields
    End Function

    Public Function Save(ImpuestoLocal As CLS_ImpuestosLocalesInfo, Optional ConnectionStrinDB As String = "") As Integer
        Try
            ' A null, empty or whitespace-only value leaves the DAL's current connection in place.
            ' A non-blank value replaces it and remains on the DAL for later calls, including
            ' DeleteOld.
            If Not String.IsNullOrWhiteSpace(ConnectionStrinDB) Then
                ImpuestosLocalesDAL.ConnectionString = ConnectionStrinDB
            End If

            ImpuestosLocalesDAL.TypeModule = _TypeModule

            ' Id 0 marks a new record, and Insert's return value is passed back. Any other Id,
            ' negative ones included, is updated and returned unchanged.
            If ImpuestoLocal.Id = 0 Then
                Return ImpuestosLocalesDAL.Insert(ImpuestoLocal)
            Else
                ImpuestosLocalesDAL.Update(ImpuestoLocal)
                Return ImpuestoLocal.Id
            End If
        Catch ex As Exception
            Throw New Exception("save: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This is Overridable so a subclass can change the book name. Zalrevik uses the BookName
    ''' constant.
    ''' </summary>
    Public Overridable Function NameBook() As String
        If _TypeModule = TypeSystem.Zalrevik Then
            Return BookName
        Else
            Return "vImpuestosLocales"
        End If
    End Function

    Public Sub DeleteOld(IdComprobante As Integer)
        Try
            ' Passes the id straight to the DAL. Errors come back prefixed with "DeleteOld:".
            ImpuestosLocalesDAL.DeleteOld(IdComprobante)
        Catch ex As Exception
            Throw New Exception("DeleteOld:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reordering these members changes which system an unset TypeModule selects.
    ''' </summary>
    Public Enum TypeSystem
        ValidaNET
        Zalrevik
    End Enum

End Class
End Namespace
