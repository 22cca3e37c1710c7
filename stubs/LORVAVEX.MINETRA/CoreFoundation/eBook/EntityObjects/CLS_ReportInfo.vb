' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_ReportInfo
        Public Enum eReportType
            CRYSTAL_REPORT
            Command
            Consulta
            CrystalReport
            CuentaPorPagar
            Custom
            Detallado
            Fichero
            FromSQLView
            Internal
            Native
            PreDefinido
            Query
            RPT_StoreProcedure
            Records
            Reporte
            ReporteCristal
            SQL
            SQL2000
            SQLStatement
            SQL_Native
            SqlStored
            StoredProcedure
            Tabular
            eRT_QuestionsReport
        End Enum
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property SQLStatement As String = ""
        Public Property ReportType As eReportType
        Public Property Description As String = ""
        ''' <summary>True while the setup may store the report again (a new report is saved).</summary>
        Public Property ActualizarPorChk As Boolean = True
        Public Property FilterName As String = ""
        Public Property FilterPrompt As String = ""
        Public Property FieldType As String = ""
        Public Property CompareOperator As String = ""
        Public Property Obligatorio As String = ""
        Public Property HelpId As Integer
        Public Property CheckFields As String = ""
        Public Property fileName As String = ""
        Public Property fileData As String = ""
        Public Property XMLName As String = ""
        Public Property XMLContent As String = ""
        Public Property DashboardType As String = ""
        Public Property UpdateByChk As String = ""
        Public Property CFDXML As String = ""
    End Class
End Namespace
