' Keeps the grouping book. GetBookStructure describes its header fields for the book engine, and
' FillDefaulDataBase makes sure each origin and type pair has its default group. The readers all
' go through the private Query, which turns matching header rows into CLS_AgrupacionesInfo. Every
' read and write uses ConnectionString. FillDefaulDataBase asks GetAgrupacionSinClasificar before
' each insert, so running it again adds nothing that already exists.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports FN = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo.DataBaseFieldName

Namespace Business
    ''' <summary>
    ''' Zalrevik groupings (book gAgrupaciones): the groups the imported CFDI are filed under, by origin
    ''' (Clientes/Proveedores) and voucher type (ingreso, egreso, pago, traslado). Every origin and type
    ''' has a default group "Sin clasificar".
    ''' </summary>
    Public Class CLS_AgrupacionesBAL
        Public Const BookName As String = "gAgrupaciones"
        Public Const SinClasificar As String = "Sin clasificar"
        ''' <summary>
        ''' 2 origins by 4 types give the 8 default groups FillDefaulDataBase can add.
        ''' </summary>
        Private Shared ReadOnly Origenes As String() = {"Clientes", "Proveedores"}
        Private Shared ReadOnly Tipos As String() = {"ingreso", "egreso", "pago", "traslado"}

        ''' <summary>
        ''' Empty when the global configuration isn't loaded; a caller can set another before any
        ''' call.
        ''' </summary>
        Public Property ConnectionString As String = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .HeaderTableName = BookName, .IsForModule = True, .Description = "Agrupaciones de comprobantes"}
            ' Each entry holds field name, engine type and description, and the array order sets
            ' each field's tab index and vertical place.
            Dim defs = {({FN.Nombre, "TEXTO", "Nombre"}), ({FN.Descripcion, "TEXTO", "Descripción"}), ({FN.PrintFormaName, "TEXTO", "Formato de impresión"}),
                        ({FN.ParentId, "NUMERO", "Agrupación padre"}), ({FN.Origen, "TEXTO", "Origen (Clientes/Proveedores)"}),
                        ({FN.TipoComprobante, "TEXTO", "Tipo de comprobante"}), ({FN.IsDefault, "SINO", "Agrupación por omisión"})}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To defs.Length - 1
                ' Text fields get length 250 and the others 50. For example, with i = 3 (ParentId)
                ' the field sits at Y = 5 + 25 × 3 = 80 with tab index 3.
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .Length = If(defs(i)(1) = "TEXTO", 250, 50), .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>Adds the default group "Sin clasificar" of every origin and voucher type that lacks one.</summary>
        Public Sub FillDefaulDataBase()
            For Each origen In Origenes
                For Each tipo In Tipos
                    If GetAgrupacionSinClasificar(origen, tipo) IsNot Nothing Then Continue For
                    ' For origen Clientes and tipo pago, the row gets the description "Clientes
                    ' pago sin clasificar", parent 0 and IsDefault 1.
                    Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {
                        New CLS_FieldValues(FN.Nombre, SinClasificar, ModEnums.FieldType._Char),
                        New CLS_FieldValues(FN.Descripcion, String.Format("{0} {1} sin clasificar", origen, tipo), ModEnums.FieldType._Char),
                        New CLS_FieldValues(FN.ParentId, 0, ModEnums.FieldType._Number),
                        New CLS_FieldValues(FN.Origen, origen, ModEnums.FieldType._Char),
                        New CLS_FieldValues(FN.TipoComprobante, tipo, ModEnums.FieldType._Char),
                        New CLS_FieldValues(FN.IsDefault, 1, ModEnums.FieldType._Number)}, Nothing, ConnectionString)
                Next
            Next
        End Sub

        ''' <summary>The group "Sin clasificar" of this origin and voucher type; Nothing when there is none.</summary>
        Public Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String) As CLS_AgrupacionesInfo
            ' Values go in as parameters and only field names are formatted in. A Nothing origin
            ' or type is sent as empty text, which matches only a row stored empty. When there are
            ' several matches, the lowest NUM_DOC wins through Query's order.
            Return Query(String.Format("{0} = @Origen and {1} = @Tipo and {2} = @Nombre", FN.Origen, FN.TipoComprobante, FN.Nombre),
                         New SqlParameter("@Origen", If(Origen, "")), New SqlParameter("@Tipo", If(TipoComprobante, "")), New SqlParameter("@Nombre", SinClasificar)).FirstOrDefault()
        End Function

        ''' <summary>The default groups.</summary>
        Public Function GetAgreupacionesDefault() As List(Of CLS_AgrupacionesInfo)
            Return Query(String.Format("{0} = 1", FN.IsDefault))
        End Function

        Private Function Query(ByVal Where As String, ParamArray Parameters As SqlParameter()) As List(Of CLS_AgrupacionesInfo)
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim dt As New DataTable
            ' NUM_DOC > 0 leaves out rows numbered zero or below, and ordering by NUM_DOC makes
            ' the first match the lowest-numbered one.
            Using cn As New SqlConnection(ConnectionString), da As New SqlDataAdapter(String.Format("select * from {0} where NUM_DOC > 0 and {1} order by NUM_DOC", table, Where), cn)
                da.SelectCommand.Parameters.AddRange(Parameters)
                da.Fill(dt)
            End Using
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New CLS_AgrupacionesInfo With {
                .Id = CInt(r(FN.Id)), .Nombre = r(FN.Nombre).ToString(), .Descripcion = r(FN.Descripcion).ToString(),
                .PrintFormaName = r(FN.PrintFormaName).ToString(), .ParentId = CInt(Val(r(FN.ParentId).ToString())), .Origen = r(FN.Origen).ToString(),
                .TipoComprobante = r(FN.TipoComprobante).ToString(), .IsDefault = Val(r(FN.IsDefault).ToString()) <> 0}).ToList()
        End Function
    End Class
End Namespace
