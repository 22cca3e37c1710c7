' Manages the payment-type catalog of retentions. Rows are inserted through the eBOOK InsertinBook
' function and read back with a direct query that is mapped to CLS_TipoPago_Info objects.
' verifyDefaultRegisters relies on that read path to insert each of two default payment types only
' when the list lacks a match. The remaining classes declare the book names of the other retention
' books; CLS_TipoRetencion_DAL additionally carries a connection string.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer

    ''' <summary>
    ''' Unlike CLS_Retencion_DAL, this class has no base class and declares its own
    ''' ConnectionString.
    ''' </summary>
    Public Class CLS_TipoPago_DAL
        Public Const BookName As String = "Retencion_TipoPago"
        Public Sub New()
            ' Falls back to an empty string when the global configuration or its system connection
            ' string is missing.
            ConnectionString = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")
        End Sub
        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Inserts a single row that holds only the TipoPago text, and returns InsertinBook's
        ''' integer result.
        ''' </summary>
        Public Function Insert(TipoInfo As CLS_TipoPago_Info) As Integer
            Try
                Dim fieldValues As New List(Of CLS_FieldValues)
                fieldValues.Add(New CLS_FieldValues _
                                ("TipoPago", TipoInfo.TipoDePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.t_text))
                Insert = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, fieldValues,
                                               Nothing, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Has no declared return type, so it returns Object. The query uses BookName itself as the
        ''' table name and keeps only rows with num_doc greater than 0.
        ''' </summary>
        Public Function getTiposPAgoTable()
            Try
                Dim mbook = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)", BookName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' A DBNull TipoPago leaves TipoDePago at its default. A row without a TipoPago column
        ''' makes the DataRow indexer throw.
        ''' </summary>
        Public Function GetTipoPAgo(Row As DataRow) As Entities.CLS_TipoPago_Info
            Try
                GetTipoPAgo = New CLS_TipoPago_Info
                With GetTipoPAgo
                    If Not IsDBNull(Row("TipoPago")) Then .TipoDePago = Row("TipoPago")
                End With
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns an empty list, not Nothing, when the query yields no table or no rows. The
        ''' Object returned by getTiposPAgoTable is assigned to a DataTable.
        ''' </summary>
        Public Function getTiposPAgo() As List(Of CLS_TipoPago_Info)
            Try
                getTiposPAgo = New List(Of CLS_TipoPago_Info)
                Dim tbl As DataTable = getTiposPAgoTable()
                If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then
                    For Each Row As DataRow In tbl.Rows
                        Dim Info As CLS_TipoPago_Info = GetTipoPAgo(Row)
                        getTiposPAgo.Add(Info)
                    Next
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Works through a new instance, so it uses the globally configured connection string
        ''' rather than this instance's ConnectionString. The list is read once. Each default is
        ''' inserted only when List.Find with the candidate's FindBy predicate returns Nothing, so
        ''' what counts as a match depends on FindBy.
        ''' </summary>
        Public Sub verifyDefaultRegisters()
            Try
                Dim dal As New CLS_TipoPago_DAL
                Dim lst As List(Of CLS_TipoPago_Info) = dal.getTiposPAgo
                Dim tp As CLS_TipoPago_Info
                tp = New CLS_TipoPago_Info
                tp.TipoDePago = "Pago definitivo"
                If lst.Find(AddressOf tp.FindBy) Is Nothing Then
                    dal.Insert(tp)
                End If
                tp = New CLS_TipoPago_Info
                tp.TipoDePago = "Pago provisional"
                If lst.Find(AddressOf tp.FindBy) Is Nothing Then
                    dal.Insert(tp)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class

    Public Class CLS_TipoRetencion_DAL
        Public Const BookName As String = "eTipoRetencion"

        Public Sub New()
            ConnectionString = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")
        End Sub
        ''' <summary>
        ''' Unlike CLS_TipoPago_DAL, the connection string here is typed as Object.
        ''' </summary>
        Private _ConnectionString As Object
        Public Property ConnectionString() As Object
            Get
                Return _ConnectionString
            End Get
            Set(value As Object)
                _ConnectionString = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' This class and the ones after it declare only a BookName constant naming a retention book.
    ''' </summary>
    Public Class CLS_ImpRetenidos_DAL
        Public Const BookName As String = "Retencion_ImpRetenidos"
    End Class

    Public Class CLS_Intereses_DAL
        Public Const BookName As String = "Retencion_Intereses"
    End Class
    Public Class CLS_Dividendos_DAL
        Public Const BookName As String = "Retencion_Dividendos"
    End Class
    Public Class CLS_Premios_DAL
        Public Const BookName As String = "Retencion_Premios"
    End Class
    Public Class CLS_FideicomisoNoEmpresarial_DAL
        Public Const BookName As String = "Retencion_FideicomisoNoEmpresarial"
    End Class
    Public Class CLS_PagosaExtranjeros_DAL
        Public Const BookName As String = "Retencion_PagosaExtranjeros"
    End Class

    Public Class CLS_OperacionesConDerivados_DAL
        Public Const BookName As String = "Retencion_OpConDerivados"
    End Class
    Public Class CLS_PlanesDeRetiro_DAL
        Public Const BookName As String = "Retencion_PlanesDeRetiro"
    End Class
    Public Class CLS_SectorFinaciero_DAL
        Public Const BookName As String = "Retencion_SectorFinanciero"
    End Class
    Public Class CLS_EnajenaciondeAcciones_DAL
        Public Const BookName As String = "Retencion_EnajenacionAcciones"
    End Class
    Public Class CLS_InteresesHipotecarios_DAL
        Public Const BookName As String = "Retencion_InteresesHipotecarios"
    End Class
    Public Class CLS_ArrendamientoenFideicomiso_DAL
        Public Const BookName As String = "Retencion_ArrendamientoFideicomiso"
    End Class

End Namespace
