' Writes and clears the local-tax rows of a comprobante. TypeModule picks which of two books is
' used, so it must be set before any call. Insert and Update hand the fields from FieldValues to
' the framework's book functions, while DeleteOld deletes straight from the book's header table.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
    ''' <summary>
    ''' Data layer for the local taxes complement: rows of the book gImpuestosLocales (Zalrevik) or vImpuestosLocales, as CLS_ImpuestosLocalesBAL names them.
    ''' </summary>
    Public Class CLS_ImpuestosLocalesDAL
        Inherits CLS_BaseDataObject

        Public Property TypeModule As CLS_ImpuestosLocalesBAL.TypeSystem

        Private ReadOnly Property BookName As String
            Get
                ' Only Zalrevik maps to gImpuestosLocales; every other value maps to
                ' vImpuestosLocales.
                Return If(TypeModule = CLS_ImpuestosLocalesBAL.TypeSystem.Zalrevik, "gImpuestosLocales", "vImpuestosLocales")
            End Get
        End Property

        ''' <summary>
        ''' Only IdComprobante carries an explicit INT type; the other three fields use the
        ''' constructor's default type. Id is not included, because Update passes it separately.
        ''' </summary>
        Private Function FieldValues(Info As CLS_ImpuestosLocalesInfo) As List(Of CLS_FieldValues)
            Dim li As New List(Of CLS_FieldValues)
            With Info
                li.Add(New CLS_FieldValues("IdComprobante", .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.INT))
                li.Add(New CLS_FieldValues("Version", .Version))
                li.Add(New CLS_FieldValues("TotaldeTraslados", .TotaldeTraslados))
                li.Add(New CLS_FieldValues("TotaldeRetenciones", .TotaldeRetenciones))
            End With
            Return li
        End Function

        Public Function Insert(Info As CLS_ImpuestosLocalesInfo) As Integer
            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues(Info), Nothing, Me.ConnectionString)
        End Function

        Public Function Update(Info As CLS_ImpuestosLocalesInfo) As Integer
            ' The row to change is found by Info.Id, so Info must come from a saved row.
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, Me.ConnectionString)
        End Function

        ''' <summary>
        ''' Deletes the local-tax rows saved before for the comprobante, so a new import does not repeat them.
        ''' </summary>
        Public Sub DeleteOld(IdComprobante As Integer)
            Dim TableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, Me.ConnectionString)
            ' Deletes every row of the table with that IdComprobante, whatever its NUM_DOC, so it
            ' belongs before the new rows are inserted.
            ExecuteNonQuery(String.Format("DELETE FROM {0} WHERE IdComprobante = @IdComprobante", TableName), {"@IdComprobante"}, {IdComprobante})
        End Sub
    End Class
End Namespace
