' Declares the state this class keeps: connection details with a connection string that starts
' empty, one data-access object per import source or document format, and a few fixed defaults.
' All but one object field start as Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfase

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' As Const values these are compiled into any referencing assembly, so changing them needs
        ''' those callers rebuilt.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"

#Region "Propiedades"

        Protected GenericSQLConn As CLS_DatabaseConnectionInfo
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so string operations before assignment do
        ''' not throw.
        ''' </summary>
        Protected GenericSQLConnectionString As String = ""
        ''' <summary>
        ''' Private, unlike the Protected data-access fields below that derived classes can reach.
        ''' </summary>
        Private m_InterfaseDAO As CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' These fields have no initializer and stay Nothing until assigned, so code must set one
        ''' before using it.
        ''' </summary>
        Protected SAPImportDAO As CLS_SAPB1DAO
        Protected TacticaImportDAO As CLS_TacticaDAO
        Protected BrararaImportDAO As CLS_InterfaseBrararaDAO
        Protected XMLAlleTixDAO As CLS_XMLAlleTixDAO
        Protected XMLQRDAO As CLS_XMLQRDAO
        Protected FileIxlaRaDAO As CLS_FilesIxlaRaDAO
        Protected FileGenericDAO As CLS_FilesGenericDAO
        Protected DBFContpaqAdminPaq As CLS_DBFContpaqAdminPaq
        Protected JaltaNorDAO As CLS_JaltaNorDAO
        Protected MelvaTra2012DAO As CLS_MelvaTra2012DAO
        Protected HotelQuariLinDAO As CLS_XMLHotelQuariLinDAO
        Protected ZalviTorDAO As CLS_ZalviTorDAO
        Protected DradaLinDAO As CLS_InterfazDradaLinDAO
        Protected XMLPelriViaDAO As CLS_XMLPelriViaDAO
        Protected XMLCfd As CLS_XmlCfdV22
        Protected XMLCfdi As CLS_XmlCfdV32
        Protected StoreProcedureDAO As CLS_InterfazStoreProcedureDAO
        Protected ZenroZoDAO As CLS_ZenroZoDAO
        Protected GrupoKelQDAO As CLS_GrupoVelberoDAO
        Protected FenmerenDAO As CLS_InterfaseFenmerenDAO
        Protected VelrazoSapDAO As CLS_VelrazoDAO
        Protected VeldavikDAO As CLS_VeldavikDAO
        Protected TordeLixDAO As CLS_TordeLixDAO
        Protected SoldeniaInterfaseSalesDAO As CLS_SoldeniaInterfaseSalesDAO
        Protected XMLOrthopedicsDAO As CLS_XMLOrthopedicsDAO
        Public Const DefaultCxCFolioPolizaCanc As Integer = 0

        Public Const DefaultBookPoliza As String = "ePoliza"

        ''' <summary>
        ''' Created with New at construction, so each instance owns its own object from the start.
        ''' </summary>
        Public InterfaseCartaPorteBal As New CLS_InterfaseCartaPorte_BAL
        Private m_conv As DataTable

#End Region

    End Class
End Namespace
