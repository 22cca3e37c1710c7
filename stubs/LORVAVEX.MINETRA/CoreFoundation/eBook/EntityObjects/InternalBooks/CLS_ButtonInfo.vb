' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo: a button
' a part installs in a program section (what it runs, with which parameters, and its icon).
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_ButtonInfo
        Public Enum eType
            Executable
            SYSTEMEXE
            BTN_APP
            MINETRA
            Procedimiento
            Reporte
            [Optional]
            OpcionTipoId
            OpcionReporteId_FILTER
            Button
            Process
            Programa
            Report
        End Enum
        Public Enum eProcessType
            Proceso
        End Enum
        Public Enum eOptionType
            Prompt
        End Enum
        Public Enum eProgramName
            Ventas
            CPAssistBOOK
            CLS_RecepcionPagos
            eFacturasRecibidas
            SAT_VALIDANET_FAC_REC_PAG
            Pagos
            Polizas
            Proceso_De_Facturacion
            RecepcionPagos
            SubSets
            pnFacturakNet
        End Enum
        Public Enum eSectionProgramName
            BaseCFDI
            ConjuntoDocumentos
            Rel_Ventas_Complementos
            SPTPagos_Cliente
            SubsetSOR
            VpnClientes
            EnviosFEMasivos
            InternalBooksSubSets
            PagosInterface
            RecepcionePagosC
            Subconjunto
            pnt_Retenciones
        End Enum
        Public Property Id As Integer
        Public Property IdConfiguracion As Integer
        Public Property ProgramName As String = ""
        Public Property ProgramSectionName As String = ""
        Public Property Prompt As String = ""
        Public Property Description As String = ""
        Public Property Code As String = ""
        Public Property ExeFullPath As String = ""
        Public Property ExeParameters As String = ""
        Public Property IconPath As String = ""
        Public Property OptionTypeId As Integer
        Public Property MinetraParameters As String = ""
        Public Property MinetraOptionType As CLS_OptionTypeInfo.eMinetraElement
        Public Property ProcessType As eType
        Public Property Order As Integer
        Public Property UpdateAfterExecution As Boolean
        Public Property Enabled As Boolean
    End Class
End Namespace
