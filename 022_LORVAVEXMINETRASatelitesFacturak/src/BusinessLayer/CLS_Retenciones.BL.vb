' Retention business logic: a temporary path, a connection string held by the retention
' data-access object, and a shortcut that builds a retention voucher without an addenda through
' the fuller CreateCfdWithLorvavexLibrary2 overload.
Imports CFDLib
Imports MinetraCore
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports CFDLib.Comprobante.Retenciones
Imports CFDlibSerializer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_Verificador_DAL
Imports LorvavexBusinessLayer
Imports CFDLib.Entities
Imports CFDLib.Entities.Retenciones



Namespace BusinessLayer
Partial Public Class CLS_RetencionesBAL


#Region "Atributos"

    Public Const m_ViewName As String = "RetencionGeneradaView"
    Public Const m_DefaultIntegradorCode As String = "eIntegradorRetenciones"
    Public Const m_DefaultSubsetCode As String = "eSubconjuntoretenciones"

    Private m_ConnectionString As String

#End Region

#Region "Propiedades"

    '''<summary>
    ''' Ruta temporal donde se guardan los archivos creados
    '''</summary>
    Public Property TempPath() As String
        Get
            Return m_TempPath
        End Get
        Set(value As String)
            m_TempPath = value
        End Set
    End Property

    Public Property ConnectionString As String
        Get
            ' The value is stored on m_RetencionesDAL, not in this class, so setting it here
            ' changes the data-access object directly.
            Return m_RetencionesDAL.ConnectionString
        End Get
        Set(value As String)
            m_RetencionesDAL.ConnectionString = value
        End Set
    End Property

#End Region




    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As RetencionesEntity,
                                            ByVal SaveComprobante As Boolean) As CLS_ComprobanteInfo

        ' Typing Nothing as CLS_AddendaInfo steers overload resolution to the overload that takes
        ' an addenda; SaveComprobante passes through, and the trailing flags are always True,
        ' False, True.
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, CType(Nothing, CLS_AddendaInfo), SaveComprobante, True, False, True)


    End Function

End Class
End Namespace
