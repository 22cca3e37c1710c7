' Lays out the book of locally transferred taxes and stores its records through
' CLS_TrasladosLocalesDAL. TypeModule drives both sides: NameBook picks the book name from it, and
' Save hands it to the DAL before writing, so it has to be set before either is called.
' GetBookStructure wraps GetFieldCollectionStructure's fields into a template named like the book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports Lorvavex.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Complementos
''' <summary>
''' Business layer for locally transferred taxes, the same pattern as CLS_RetencionesLocalesBAL: builds the book
''' layout and saves records through CLS_TrasladosLocalesDAL.
''' </summary>
Public Class CLS_TrasladosLocalesBAL

    Private TrasladosLocalesDAL As New CLS_TrasladosLocalesDAL
    Private TemplateVersion As String = "1.0.0.0"
    ''' <summary>
    ''' Left unset it holds ValidaNET, the enum's first member, so NameBook returns
    ''' "vTrasladosLocales" rather than BookName.
    ''' </summary>
    Public Property TypeModule As TypeSystem
    Public Const BookName As String = "gTrasladosLocales"

    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim Info As New CLS_BookInfo()
        Info.ActualFolio = 1
        Info.InitialFolio = 1
        Info.LastUser = Lorvavex.PROCNASA.GLOBAL.gUsuario.Login
        Info.Name = NameBook()
        Info.Description = "Nodo opcional para la expresión de los impuestos locales trasladados"
        Info.Status = 0

        Dim Template As New CLS_Template
        Template.Description = NameBook()
        Template.Version = TemplateVersion
        Template.Fields = GetFieldCollectionStructure()

        Return New CLS_BookStructure(AssemblyName, Info, Info.Description, Template)
    End Function

    Public Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Dim Fields As New CLS_Template_Field_Collection
        Dim Defs = {({"IdComprobante", "NUMERO", "Id de comprobante"}), ({"IdImpuestoLocal", "NUMERO", "Id del impuesto local"}),
                    ({"ImpLocTrasladado", "TEXTO", "Impuesto local trasladado"}), ({"TasadeTraslado", "NUMERO", "Tasa de traslado"}),
                    ({"Importe", "NUMERO", "Importe"})}
        For i As Integer = 0 To Defs.Length - 1
            ' All five fields are mandatory, of length 50 and in the header section, spaced 20
            ' units apart from Y 5, with tab indexes 1, 6, 11, 16 and 21; Importe (i = 4) sits at
            ' Y 85.
            Fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = Defs(i)(2), .Documentation = Defs(i)(2),
                       .FieldName = Defs(i)(0), .FieldType = Defs(i)(1), .isMandatory = True, .Length = 50, .SectionType = "E", .TabIndex = 1 + 5 * i})
        Next
        Return Fields
    End Function

    Public Function Save(TrasladoLocal As CLS_TrasladosLocalesInfo, Optional ConnectionStrinDB As String = "") As Integer
        Try
            ' A blank or missing connection string keeps whatever connection the DAL already has.
            If Not String.IsNullOrWhiteSpace(ConnectionStrinDB) Then TrasladosLocalesDAL.ConnectionString = ConnectionStrinDB
            TrasladosLocalesDAL.TypeModule = TypeModule
            ' Id 0 means a new record, and the new id is only returned, not written back into
            ' TrasladoLocal; any other Id, negative ones included, goes to Update.
            If TrasladoLocal.Id = 0 Then Return TrasladosLocalesDAL.Insert(TrasladoLocal)
            TrasladosLocalesDAL.Update(TrasladoLocal)
            Return TrasladoLocal.Id
        Catch ex As Exception
            ' Any failure comes back as a plain Exception carrying the original message prefixed
            ' with "save: ".
            Throw New Exception("save: " & ex.Message)
        End Try
    End Function

    Public Overridable Function NameBook() As String
        ' Zalrevik uses BookName, and any other module, ValidaNET included, uses
        ' "vTrasladosLocales"; the method is Overridable, so a subclass can name the book
        ' differently.
        Return If(TypeModule = TypeSystem.Zalrevik, BookName, "vTrasladosLocales")
    End Function

    Public Enum TypeSystem
        ValidaNET
        Zalrevik
    End Enum

End Class
End Namespace
