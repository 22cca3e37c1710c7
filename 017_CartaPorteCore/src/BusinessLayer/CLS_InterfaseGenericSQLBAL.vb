' Holds the shared state of a business-layer class that implements IFacturakGenericSQLInterfase:
' connection details for a generic SQL source, one data-access field per import source or XML
' format, a configuration object and a DataTable. Only declarations appear here, and every
' reference field except CP_gGeneralConfig starts as Nothing, so code that uses a DAO field must
' assign it first. Protected fields can be reached from derived classes, while the private ones
' stay within this class.
Imports LORVAVEX.MINETRA.LogicLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Contpaq.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Contpaq.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Utils
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports System.Data.OleDb
Imports DevExpress.Data.Mask
Imports CFDLib
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Both values are compile-time constants, so other code can read them through the class
        ''' name without creating an instance.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"
        Protected GenericSQLConn As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so members such as Length can be called
        ''' on it before any connection string is assigned.
        ''' </summary>
        Protected GenericSQLConnectionString As String = ""
        Private m_InterfaseDAO As CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO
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
        ''' Created along with each instance, so unlike the other object fields it is not Nothing
        ''' right after construction.
        ''' </summary>
        Private CP_gGeneralConfig As New CartaPorteCore.EntityObjects.CLS_GeneralConfig_Info

        ''' <summary>
        ''' Has no initializer, so it stays Nothing until some member assigns a DataTable to it.
        ''' </summary>
        Private m_conv As DataTable
    End Class
End Namespace
