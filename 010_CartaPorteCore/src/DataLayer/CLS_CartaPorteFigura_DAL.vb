Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' A transport figure of a waybill (operator, owner, lessee, notified party) in its own book: the figure fields
    ''' of CLS_TipoFigura_DAL plus (on the waybill's books) the ids linking it to its operation, waybill and voucher.
    ''' </summary>
    Public Class CLS_CartaPorteFigura_DAL(Of T As {EntityObjects.CLS_TipoFigura_Info, New})
        Inherits CLS_TipoFigura_DAL

        Private ReadOnly m_BookName As String
        Public ReadOnly LinkFields As String() = {"OperacionBookId", "OperacionId", "CartaPorteId", "ComprobanteId"}

        ''' <param name="WithLinks">False for the figure catalogues (eOperadores...), which hold no link ids.</param>
        Public Sub New(BookName As String, Optional WithLinks As Boolean = True)
            m_BookName = BookName
            If Not WithLinks Then LinkFields = {}
        End Sub

        Public Overrides ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>The figure fields as CLS_TipoFigura_DAL reads them, and the link ids present in the row.</summary>
        Public Overrides Function GetEntityHeader(Row As DataRow) As EntityObjects.CLS_TipoFigura_Info
            Dim figura = MyBase.GetEntityHeader(Row)
            If figura Is Nothing Then Return Nothing
            Dim result As Object = New T With {.Id = figura.Id, .Extranjero = figura.Extranjero, .RFC = figura.RFC, .Nombre = figura.Nombre,
                .NumRegIdTrib = figura.NumRegIdTrib, .ResidenciaFiscal = figura.ResidenciaFiscal, .NumLicencia = figura.NumLicencia,
                .DomicilioEspecificado = figura.DomicilioEspecificado, .Domicilio = figura.Domicilio}
            For Each name In LinkFields
                If Row.Table.Columns.Contains(name) AndAlso Not IsDBNull(Row(name)) Then CallByName(result, name, CallType.Let, CInt(Row(name)))
            Next
            Return result
        End Function

        Protected Overrides Function GetHeaderFieldValues(TipoFigura_Info As EntityObjects.CLS_TipoFigura_Info) As List(Of CLS_FieldValues)
            Dim result = MyBase.GetHeaderFieldValues(TipoFigura_Info)
            For Each name In LinkFields
                result.Add(New CLS_FieldValues(name, CStr(CallByName(TipoFigura_Info, name, CallType.Get)), ModEnums.FieldType.Numero))
            Next
            Return result
        End Function
    End Class
End Namespace
