' Saves the locally withheld tax rows of a comprobante through the framework's InsertinBook and
' UpdateinBook. They go into one of two books chosen by TypeModule, which must be set before
' Insert or Update.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
    ''' <summary>
    ''' Data layer for locally withheld taxes: rows of the book gRetencionesLocales (Zalrevik) or vRetencionesLocales, as CLS_RetencionesLocalesBAL names them.
    ''' </summary>
    Public Class CLS_RetencionesLocalesDAL
        Inherits CLS_BaseDataObject

        Public Property TypeModule As CLS_RetencionesLocalesBAL.TypeSystem

        Private ReadOnly Property BookName As String
            Get
                ' Only Zalrevik selects gRetencionesLocales; any other value selects
                ' vRetencionesLocales.
                Return If(TypeModule = CLS_RetencionesLocalesBAL.TypeSystem.Zalrevik, "gRetencionesLocales", "vRetencionesLocales")
            End Get
        End Property

        ''' <summary>
        ''' The two id columns are typed INT, while the tax, rate and amount fields use the
        ''' constructor's default type. Id stays out, because Update passes it as the row to change.
        ''' </summary>
        Private Function FieldValues(Info As CLS_RetencionesLocalesInfo) As List(Of CLS_FieldValues)
            Dim li As New List(Of CLS_FieldValues)
            With Info
                li.Add(New CLS_FieldValues("IdComprobante", .IdComprobante, eBOOK.DataLayer.ModEnums.FieldType.INT))
                li.Add(New CLS_FieldValues("IdImpuestoLocal", .IdImpuestoLocal, eBOOK.DataLayer.ModEnums.FieldType.INT))
                li.Add(New CLS_FieldValues("ImpLocRetenido", .ImpLocRetenido))
                li.Add(New CLS_FieldValues("TasadeRetencion", .TasadeRetencion))
                li.Add(New CLS_FieldValues("Importe", .Importe))
            End With
            Return li
        End Function

        Public Function Insert(Info As CLS_RetencionesLocalesInfo) As Integer
            ' Returns what InsertinBook returns; unlike the used-vehicle DAO, Info.Id is not set
            ' here.
            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues(Info), Nothing, Me.ConnectionString)
        End Function

        Public Function Update(Info As CLS_RetencionesLocalesInfo) As Integer
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues(Info), Nothing, Info.Id, Me.ConnectionString)
        End Function
    End Class
End Namespace
