' Maps entity classes onto eBook books by reflection, so each concrete book needs only a
' constructor that names it. The entity's nested FieldName constants give the header columns, and
' FieldName.Details gives the detail columns. The first List property whose item type is nested in
' the entity holds the detail rows, and each property's .NET type picks the book field type.
' GetBookStructure lays those columns out as a template, GetEntityHeader and GetEntityDetail copy
' a DataRow into a new entity by matching columns to properties, and Save turns the entity back
' into field values for an insert or an update. ConnectionString must be set before Save, either
' by the constructor from the global configuration or by the caller.
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' A Carta Porte book whose entity names its columns in a FieldName class (header) and FieldName.Details (detail
    ''' rows, held in the entity's list of its own nested detail class): the book structure, reading a header or detail row into the entity and
    ''' saving it, each column to the entity property of the same constant name.
    ''' </summary>
    Partial Public MustInherit Class CLS_CartaPorteLibro_BAL(Of T As New)
        ''' <summary>
        ''' Version written into every template that GetBookStructure builds for these books.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.0"
        Public ReadOnly Property BookName As String
        Public Property ConnectionString As String
        ''' <summary>
        ''' Used only as the book description in GetBookStructure.
        ''' </summary>
        Private ReadOnly m_Description As String

        Protected Sub New(BookName As String, Description As String)
            Me.BookName = BookName
            m_Description = Description
            ' Without a global configuration the connection string stays Nothing until the caller
            ' assigns one.
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        ''' <summary>Constant name (= entity property) and column of the header (Details:=False) or detail fields; the key NUM_DOC/idDet aside.</summary>
        Private Shared Function Columns(Details As Boolean) As List(Of KeyValuePair(Of String, String))
            ' Non-public FieldName classes count too; when T has none, both the header list and
            ' the detail list come back empty.
            Dim holder As Type = GetType(T).GetNestedType("FieldName", BindingFlags.Public Or BindingFlags.NonPublic)
            ' Details is nested inside FieldName, so it is looked for only when FieldName exists.
            If Details AndAlso holder IsNot Nothing Then holder = holder.GetNestedType("Details", BindingFlags.Public Or BindingFlags.NonPublic)
            Dim result As New List(Of KeyValuePair(Of String, String))
            If holder Is Nothing Then Return result
            ' Static with FlattenHierarchy also picks up constants that a base FieldName class
            ' declares.
            For Each f In holder.GetFields(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.FlattenHierarchy)
                ' Only Const fields are taken, each as (constant name, column text): for example,
                ' Const Folio As String = "FOLIO" gives ("Folio", "FOLIO"). Id is left out because
                ' the key is handled apart, through NUM_DOC or idDet and the Id property.
                If f.IsLiteral AndAlso f.Name <> "Id" Then result.Add(New KeyValuePair(Of String, String)(f.Name, CStr(f.GetRawConstantValue())))
            Next
            Return result
        End Function

        Private Shared Function DetailType() As Type
            Dim list = DetailList()
            ' The detail type is the list's item type, so List(Of T.Item) gives T.Item; the result
            ' is Nothing when T has no such list.
            Return If(list Is Nothing, Nothing, list.PropertyType.GetGenericArguments()(0))
        End Function

        Private Shared Function DetailList() As PropertyInfo
            ' Only a List(Of X) whose X is declared inside T qualifies, and the first such public
            ' property wins when there are several.
            Return GetType(T).GetProperties().FirstOrDefault(Function(p) p.PropertyType.IsGenericType AndAlso p.PropertyType.GetGenericTypeDefinition() Is GetType(List(Of )) AndAlso p.PropertyType.GetGenericArguments()(0).DeclaringType Is GetType(T))
        End Function

        Private Shared Function KindOf(owner As Type, name As String) As String
            Dim p = owner.GetProperty(name)
            ' A column with no property of the same name on owner is treated as a String, so it
            ' becomes TEXTO.
            Dim t As Type = If(p Is Nothing, GetType(String), p.PropertyType)
            If t Is GetType(Boolean) Then Return "SINO"
            If t Is GetType(Date) Then Return "FECHA"
            ' Any other type, including Nullable numbers and Single, falls through to TEXTO.
            If t Is GetType(Integer) OrElse t Is GetType(Decimal) OrElse t Is GetType(Double) OrElse t Is GetType(Long) Then Return "NUMERO"
            Return "TEXTO"
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' E is the header section and D the detail section; header fields are added first.
                For Each seccion In {"E"c, "D"c}
                    Dim owner As Type = If(seccion = "E"c, GetType(T), DetailType())
                    ' Skips the detail section when T has no detail list.
                    If owner Is Nothing Then Continue For
                    For Each c In Columns(seccion = "D"c)
                        Dim kind = KindOf(owner, c.Key)
                        ' Coord_Y and TabIndex use the running count across both sections, so
                        ' detail fields continue below the header. For example, the third field
                        ' overall gets Coord_Y 5 + 2 * 21 = 47 and TabIndex 8. Text fields get
                        ' length 254; other kinds get 0.
                        Fields.Add(New CLS_Template_Fields With {.FieldName = c.Value, .Description = c.Key, .FieldType = kind, .Length = If(kind = "TEXTO", 254, 0),
                                   .SectionType = seccion, .Coord_X = 5, .Coord_Y = 5 + Fields.Count * 21, .TabIndex = Fields.Count * 4, .Width = 112})
                    Next
                Next
                ' The header table takes the book name; the detail table is the book name plus
                ' DET, or empty when there are no detail rows.
                Dim bookInfo As New CLS_BookInfo With {.Name = BookName, .Description = m_Description, .HeaderTableName = BookName, .DetailTableName = If(DetailType() Is Nothing, "", BookName & "DET")}
                Return New CLS_BookStructure(AssemblyName, bookInfo, String.Format("Book {0}", BookName), New CLS_Template With {.Version = TemplateVersion, .Description = BookName, .Fields = Fields})
            Catch ex As Exception
                ' Adds the method name to the message and keeps the original exception as the
                ' inner one.
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for a missing row, so callers can pass an empty lookup result straight
        ''' through.
        ''' </summary>
        Private Shared Function Fill(target As Object, row As DataRow, keyColumn As String, Details As Boolean) As Object
            If row Is Nothing Then Return Nothing
            ' When the key column is present and not null it sets Id, so target must then have an
            ' Id property and the value must convert with CInt.
            If row.Table.Columns.Contains(keyColumn) AndAlso Not IsDBNull(row(keyColumn)) Then target.GetType().GetProperty("Id").SetValue(target, CInt(row(keyColumn)))
            For Each c In Columns(Details)
                Dim p = target.GetType().GetProperty(c.Key)
                ' A column that is missing from the row, is null in it, or has no matching
                ' property leaves the entity's default value in place.
                If p Is Nothing OrElse Not row.Table.Columns.Contains(c.Value) OrElse IsDBNull(row(c.Value)) Then Continue For
                ' Convert.ChangeType targets the property's exact type, so a value that cannot
                ' convert throws, such as non-numeric text into an Integer, or any value into a
                ' Nullable type.
                p.SetValue(target, Convert.ChangeType(row(c.Value), p.PropertyType))
            Next
            Return target
        End Function

        Public Overridable Function GetEntityHeader(ByVal row As DataRow) As T
            ' Header rows carry their key in NUM_DOC.
            Return Fill(New T, row, "NUM_DOC", False)
        End Function

        Public Function GetEntityDetail(ByVal row As DataRow) As Object
            ' Detail rows carry their key in idDet; T must have a detail list, since the instance
            ' is created from DetailType.
            Return Fill(Activator.CreateInstance(DetailType()), row, "idDet", True)
        End Function

        Private Shared Function Values(source As Object, Details As Boolean) As List(Of CLS_FieldValues)
            Dim result As New List(Of CLS_FieldValues)
            For Each c In Columns(Details)
                Dim p = source.GetType().GetProperty(c.Key)
                If p Is Nothing Then Continue For
                Dim v = p.GetValue(source)
                Dim kind = KindOf(source.GetType(), c.Key)
                ' Nothing becomes an empty string, and dates are written in yyyy-MM-dd HH:mm:ss
                ' form. Everything else goes through CStr, so Booleans become True or False and
                ' decimals follow the current culture.
                result.Add(New CLS_FieldValues(c.Value, If(v Is Nothing, "", If(kind = "FECHA", CDate(v).ToString("yyyy-MM-dd HH:mm:ss"), CStr(v))),
                           If(kind = "SINO", ModEnums.FieldType.SiNo, If(kind = "NUMERO", ModEnums.FieldType.Numero, If(kind = "FECHA", ModEnums.FieldType.Fecha, ModEnums.FieldType.Texto)))))
            Next
            Return result
        End Function

        ''' <summary>Id 0 inserts and returns the new Id; any other Id updates that record and returns it, or 0 when no row changed.</summary>
        Public Overridable Function Save(ByVal EntityObject As T) As Integer
            Try
                If EntityObject Is Nothing Then Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                ' Stays Nothing when the entity has no detail list or its list is Nothing; an
                ' empty list gives an empty set of detail rows.
                Dim details As List(Of List(Of CLS_FieldValues)) = Nothing
                Dim list = DetailList()
                If list IsNot Nothing AndAlso list.GetValue(EntityObject) IsNot Nothing Then
                    ' One list of field values per detail item, in the list's order.
                    details = (From d In DirectCast(list.GetValue(EntityObject), IEnumerable).Cast(Of Object)() Select Values(d, True)).ToList()
                End If
                ' T must expose an Id property whose value converts to Integer.
                Dim id As Integer = CInt(GetType(T).GetProperty("Id").GetValue(EntityObject))
                ' The result of InsertinBook is returned as the new Id.
                If id = 0 Then Return Functions.InsertinBook(BookName, Values(EntityObject, False), details, ConnectionString)
                ' An update that changes no row returns 0 instead of the Id, so callers can tell
                ' that nothing was written.
                Return If(Functions.UpdateinBook(BookName, Values(EntityObject, False), details, id, ConnectionString) > 0, id, 0)
            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
            End Try
        End Function
    End Class

    Partial Public Class CLS_CartaPortePedimento_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPortePedimento_Info)
        Public Sub New()
            MyBase.New("CartaPortePedimento", "Pedimentos de la mercancía de la Carta Porte.")
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteGuiaIdentificacion_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteGuiaIdentificacion_Info)
        Public Sub New()
            MyBase.New("CartaPorteGuiaIdentificacion", "Guías de identificación de la mercancía de la Carta Porte.")
        End Sub
    End Class

    ''' <summary>
    ''' The concrete books pass only a name and a description; the name also serves as the header
    ''' table name and as the stem of the DET detail table.
    ''' </summary>
    Public Class CLS_CartaPorteDocumentacionAduanera_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteDocumentacionAduanera_Info)
        Public Sub New()
            MyBase.New("CartaPorteDocumentacionAduanera", "Documentación aduanera de la mercancía de la Carta Porte.")
        End Sub
    End Class

    Public Class CLS_CartaPorteRegimenAduaneroCCP_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteRegimenAduaneroCCP_Info)
        Public Sub New()
            MyBase.New("CartaPorteRegimenAduaneroCCP", "Regímenes aduaneros de la Carta Porte.")
        End Sub
    End Class

    Public Class CLS_CartaPorteRemolqueCCP_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteRemolqueCCP_Info)
        Public Sub New()
            MyBase.New("CartaPorteRemolqueCCP", "Remolques de los contenedores de la Carta Porte.")
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteTransporteFerroviario_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteTransporteFerroviario_Info)
        Public Sub New()
            MyBase.New("CartaPorteTransporteFerroviario", "Transporte ferroviario de la Carta Porte.")
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteTransporteFerroviarioCarro_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteTransporteFerroviarioCarro_Info)
        Public Sub New()
            MyBase.New("CartaPorteTransporteFerroviarioCarro", "Carros del transporte ferroviario de la Carta Porte.")
        End Sub
    End Class
    ''' <summary>The air transport of the waybill: the book its data layer reads and writes.</summary>
    Partial Public Class CLS_CartaPorteTransporteAereo_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_CartaPorteTransporteAereo_Info)
        ''' <summary>
        ''' Data layer for this book; it takes over reading headers and saving from the reflection
        ''' mapping.
        ''' </summary>
        Private ReadOnly m_DAL As New CartaPorteCore.DataLayer.CLS_CartaPorteTransporteAereo_DAL

        Public Sub New()
            MyBase.New("CartaPorteTransporteAereo", "Transporte aéreo de la Carta Porte.")
        End Sub

        Public Overrides Function GetEntityHeader(ByVal row As DataRow) As CLS_CartaPorteTransporteAereo_Info
            ' Copies the connection string on every call, so a value assigned after construction
            ' still reaches the data layer.
            m_DAL.ConnectionString = ConnectionString
            Return m_DAL.GetEntityHeader(row)
        End Function

        Public Overrides Function Save(ByVal EntityObject As CLS_CartaPorteTransporteAereo_Info) As Integer
            m_DAL.ConnectionString = ConnectionString
            ' Keeps the base rule (Id 0 inserts, any other Id updates and returns 0 when no row
            ' changed) without the base's detail lists.
            If EntityObject.Id = 0 Then Return m_DAL.Insert(EntityObject)
            Return If(m_DAL.Update(EntityObject) > 0, EntityObject.Id, 0)
        End Function
    End Class

    ''' <summary>The catalogue of vehicles (capture help eAutoTransporteFederal) with their trailers.</summary>
    Partial Public Class CLS_eAutoTransporteFederal_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_eAutoTransporteFederal_Info)
        Public Sub New()
            MyBase.New("eAutoTransporteFederal", "Catálogo de autotransportes.")
        End Sub
    End Class
    ''' <summary>Which integrator key each series of the module sends its vouchers with.</summary>
    Public Class CLS_RelacionSerieIntegrador_BAL
        Inherits CLS_CartaPorteLibro_BAL(Of CLS_RelacionSerieIntegrador_Info)
        Public Sub New()
            MyBase.New("CP_RelacionSerieIntegrador", "Relación de series con la clave de integrador.")
        End Sub
    End Class
End Namespace
