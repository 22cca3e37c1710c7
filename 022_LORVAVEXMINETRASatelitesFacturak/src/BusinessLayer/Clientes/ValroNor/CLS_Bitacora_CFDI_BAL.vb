Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Clientes.ValroNor

Namespace BusinessLayer.Clientes.ValroNor
    ''' <summary>
    ''' The log of the invoice documents sent (book BitacoraCFDI, one CLS_Bitacora_CFDI_Info a row),
    ''' as the log screen lists it.
    ''' </summary>
    Public Class CLS_Bitacora_CFDI_BAL
        Public Const BookName As String = "BitacoraCFDI"
        Private ReadOnly m_Data As New CLS_BaseDataObject

        Public Property ConnectionString As String
            Get
                Return m_Data.ConnectionString
            End Get
            Set(value As String)
                m_Data.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The log rows sent from StartDate to EndDate, both whole days included, by send date.
        ''' </summary>
        Public Function GetByDateRange(ByVal StartDate As Date, ByVal EndDate As Date) As DataTable
            Dim TableName As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            Dim Sql As String = String.Format("select * from {0} where NUM_DOC > 0 and {1} >= @Inicio and {1} < @Fin order by {1}", TableName, CLS_Bitacora_CFDI_Info.FieldName.FechaEnvio)
            Return m_Data.ExecuteDatatable(Sql, {"@Inicio", "@Fin"}, {CObj(StartDate.Date), CObj(EndDate.Date.AddDays(1))})
        End Function
    End Class
End Namespace
