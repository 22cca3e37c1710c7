' Extracts per-line taxes from a CFDI 3.3 XML and saves them. GetImpuestos deserializes the
' document, looks up each concept's stored detail line of the gComprobante book, and merges the
' taxes through Add. SaveList then writes the resulting list through CLS_ImpuestoProducto_DAL. The
' two steps use different connections: GetImpuestos uses its ConnectionStringDB argument, while
' SaveList uses the ConnectionString property, with TypeModule choosing the book.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data

Namespace Business
    ''' <summary>
    ''' Taxes of each product line of an imported CFDI (book gImpuestoProducto for Zalrevik, vImpuestoProducto
    ''' for ValidaNET): read from the CFDI's concepts and stored through CLS_ImpuestoProducto_DAL.
    ''' </summary>
    Public Class CLS_ImpuestoProducto_BAL
        ''' <summary>
        ''' SaveList casts these values to CLS_ImpuestoProducto_DAL.TypeSystem by number, so they
        ''' must keep matching that enum.
        ''' </summary>
        Public Enum TypeSystem
            ValidaNET = 0
            Zalrevik = 1
            Supplier = 2
        End Enum

        Public Property TypeModule As TypeSystem
        Public Property ConnectionString As String = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")

        ''' <summary>
        ''' The taxes of every concept of the CFDI in XML whose line is stored under the gComprobante document
        ''' IdComprobante (matched by noIdentificacion, "Sin clasificar" when empty, and Descripcion); transfers and
        ''' withholdings of the same tax, rate and factor on one line are added together.
        ''' </summary>
        Public Function GetImpuestos(ByVal IdComprobante As Integer, ByVal XML As String, ByVal ConnectionStringDB As String) As List(Of CLS_ImpuestoProducto_Info)
            Dim result As New List(Of CLS_ImpuestoProducto_Info)
            ' Blank XML yields an empty list instead of an error; a document without concepts does
            ' the same.
            If String.IsNullOrWhiteSpace(XML) Then Return result
            Dim comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.Deserialize(XML.Trim())
            If comprobante Is Nothing OrElse comprobante.Conceptos Is Nothing Then Return result
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionStringDB}
            ' Lines are matched on document number, product key and description. One open
            ' connection serves every concept.
            Dim sql As String = String.Format("select Det.iddet from {0} Det where Det.Num_doc = @id and Det.noIdentificacion = @clave and Det.Descripcion = @desc", maestra.GetDetailTableName("gComprobanteENC"))
            Using cn As New SqlConnection(ConnectionStringDB)
                cn.Open()
                For Each concepto As cfdv3_3.ComprobanteConcepto In comprobante.Conceptos
                    If concepto.Impuestos Is Nothing Then Continue For
                    Dim idDetalle As Integer
                    Using cmd As New SqlCommand(sql, cn)
                        cmd.Parameters.AddWithValue("@id", IdComprobante)
                        ' An empty product key is looked up as "Sin clasificar", and a missing
                        ' description as an empty string.
                        cmd.Parameters.AddWithValue("@clave", If(String.IsNullOrEmpty(concepto.NoIdentificacion), "Sin clasificar", concepto.NoIdentificacion))
                        cmd.Parameters.AddWithValue("@desc", If(concepto.Descripcion, ""))
                        ' With no match, ExecuteScalar returns Nothing, which becomes 0; Val then
                        ' parses the id from its text.
                        idDetalle = CInt(Val(If(cmd.ExecuteScalar(), 0).ToString()))
                    End Using
                    ' A concept whose line is not found adds no taxes, so a description that
                    ' differs from the stored one drops that concept's taxes.
                    If idDetalle <= 0 Then Continue For
                    If concepto.Impuestos.Traslados IsNot Nothing Then
                        For Each t As cfdv3_3.ComprobanteConceptoImpuestosTraslado In concepto.Impuestos.Traslados
                            Add(result, idDetalle, "Traslado", t.Impuesto.ToString(), t.TipoFactor.ToString(), t.TasaOCuota, t.Base, t.Importe)
                        Next
                    End If
                    If concepto.Impuestos.Retenciones IsNot Nothing Then
                        For Each r As cfdv3_3.ComprobanteConceptoImpuestosRetencion In concepto.Impuestos.Retenciones
                            Add(result, idDetalle, "Retencion", r.Impuesto.ToString(), r.TipoFactor.ToString(), r.TasaOCuota, r.Base, r.Importe)
                        Next
                    End If
                Next
            End Using
            Return result
        End Function

        Private Shared Sub Add(ByVal list As List(Of CLS_ImpuestoProducto_Info), ByVal IdDetalle As Integer, ByVal Tipo As String, ByVal Impuesto As String, ByVal TipoFactor As String,
                               ByVal TasaOCuota As Decimal, ByVal Base As Decimal, ByVal Importe As Decimal)
            ' Detail, kind and rate must match exactly; tax and factor are compared ignoring case.
            Dim found = list.Find(Function(i) i.IdDetalle = IdDetalle AndAlso i.Tipo = Tipo AndAlso String.Compare(i.Impuesto, Impuesto, True) = 0 AndAlso
                                              String.Compare(i.TipoFactor, TipoFactor, True) = 0 AndAlso i.TasaOCuota = TasaOCuota)
            If found IsNot Nothing Then
                ' Only Importe accumulates, and Base stays that of the first entry. Two IVA
                ' transfers at 0.16 on one line with importes 16 and 8 give one entry with Importe
                ' 24.
                found.Importe += Importe
            Else
                list.Add(New CLS_ImpuestoProducto_Info With {.IdDetalle = IdDetalle, .Tipo = Tipo, .Impuesto = Impuesto, .TipoFactor = TipoFactor, .TasaOCuota = TasaOCuota, .Base = Base, .Importe = Importe})
            End If
        End Sub

        ''' <summary>Stores the taxes in the module's book (new rows, or the rows of their Id); returns how many were stored.</summary>
        Public Function SaveList(ByVal Impuestos As List(Of CLS_ImpuestoProducto_Info)) As Integer
            Dim dal As New CLS_ImpuestoProducto_DAL With {.ConnectionString = ConnectionString, .TypeModule = CType(TypeModule, CLS_ImpuestoProducto_DAL.TypeSystem)}
            Dim n As Integer = 0
            ' A Nothing list is treated as empty, and the method returns 0.
            For Each impuesto In If(Impuestos, New List(Of CLS_ImpuestoProducto_Info))
                ' An Id above 0 updates that row. Otherwise the Id returned by Insert is written
                ' back onto the object, so saving the list again updates the rows and adds none.
                If impuesto.Id > 0 Then dal.Update(impuesto) Else impuesto.Id = dal.Insert(impuesto)
                ' Updates and inserts are counted alike.
                n += 1
            Next
            Return n
        End Function
    End Class
End Namespace
