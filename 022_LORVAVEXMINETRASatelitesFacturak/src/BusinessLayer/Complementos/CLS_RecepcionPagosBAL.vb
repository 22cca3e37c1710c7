Option Explicit On

Imports LORVAVEX.MINETRA.Procnasa
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports CFDSoporteLib

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

#Region "Internal Functions Booknames"

        Private _RecepcionPagosDAO As CLS_RecepcionPagosDAO
        Private _Version As String = "4.4.8.6"
        ''' <summary>
        ''' The book names are read from CLS_RecepcionPagosDAO once, when each instance is created,
        ''' before the constructor body runs.
        ''' </summary>
        Private _BookName As String = CLS_RecepcionPagosDAO.BookName
        Private _BookName2 As String = CLS_RecepcionPagosDAO.BookName2
        Private _BookName3 As String = CLS_RecepcionPagosDAO.BookName3
        Private _BookName4 As String = CLS_RecepcionPagosDAO.BookName4
        Private _BookName5 As String = CLS_RecepcionPagosDAO.BookName5
        Private _BookName6 As String = CLS_RecepcionPagosDAO.BookName6
        Private Const m_DefaultIntegradorCode As String = "eIntegradorPagos"
        ''' <summary>
        ''' Public constants are compiled into the assemblies that use them, so changing a subset
        ''' code means rebuilding those callers as well.
        ''' </summary>
        Public Const m_DefaultSubsetCode As String = "RecepcionPagoSubset" 'Identificador que define el menú que se utilizará en la plantilla en UserCFG
        Public Const m_DefaultSubsetCode2 As String = "RecepcionPagoRecibidosSubset" 'Identificador que define el menú que se utilizará en la plantilla en UserCFG
        Public Const m_DefaultSubsetCodePagosProveedores As String = "ComplementosPagosRecibidosSubset" 'Identificador que define el menú que se utilizará en la plantilla en UserCFG
        Public Const m_DefaultSubsetCodePagosClientes As String = "ComplementosPagosEmitidoSubset" 'Identificador que define el menú que se utilizará en la plantilla en UserCFG
        ''' <summary>
        ''' ProgramName and SectionName currently hold the same value but are separate constants, so
        ''' one can change without affecting the other.
        ''' </summary>
        Public Const ProgramName As String = "Polizas" 'Identificador del programa
        Public Const SectionName As String = "Polizas" 'Identificador de la sección.

        Public Const m_DefaultSubsetCode3 As String = "RecepcionPagoSubsetAlmacenDrogas" 'Identificador que define el menú que se utilizará en la plantilla en UserCFG

        Public Sub New()
            ' Each business-layer instance creates and owns its own DAO, which is not shared with
            ' other instances.
            _RecepcionPagosDAO = New CLS_RecepcionPagosDAO
        End Sub

#End Region

#Region "Campos"
        Private IdOperacionNueva As Integer = 0
        Private Proc_VisualizarPago As String = "Visualizar Pago"
        Private Proc_VerXML As String = "Ver XML"
        Private Proc_DescargarXML As String = "Descargar XML"
        Private Proc_DescargarPDF As String = "Descargar PDF"
        Private Proc_SuprimirPago As String = "Suprimir Pago"
        Private Proc_Enviar As String = "Enviar"
        Private Proc_Cancelar As String = "Cancelar"
        Private Proc_TimbrarPago As String = "Timbrar Pago"
        Private Proc_EnviarAZalrevik As String = "Enviar a Zalrevik"
        Private Proc_UpdateEmail As String = "Actualizar correo"
        Private Proc_ExportLineal As String = "Exportación Lineal"
        Private Proc_ValidarEstatusSAT As String = "Validar Estatus SAT"
#End Region

    End Class

End Namespace
