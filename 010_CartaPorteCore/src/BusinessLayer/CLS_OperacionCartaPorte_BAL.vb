' Builds CFD comprobantes from operation and addenda data, keeping a data-access object that holds
' the connection string. The constructor creates that object and sets a default temporary folder.
' ConnectionString reads and writes straight through to the data-access object. The short
' CreateCfdWithLorvavexLibrary overloads fill in default flags and forward to the fuller
' overloads.
Imports System.IO
Imports LORVAVEX.MINETRA.LogicaNegocios
Imports LORVAVEX.MINETRA.LogicaNegocios.CLS_LogNegocios
Imports LORVAVEX.MINETRA.Facturak
Imports LORVAVEX.MINETRA.Facturak.CLS_Utils
Imports LORVAVEX.COMFIS
Imports LORVAVEX.MINETRA.Framework
Imports LORVAVEX.MINETRA.Periodico
Imports ThoughtWorks.QRCode.Codec
Imports LORVAVEX.MINETRA.AccesoDatos
Imports LORVAVEX.COMFIS.Layouts
Imports Comfis.Factura.Comprobantes
Imports Comfis.Factura.XlsxLayouts
Imports LORVAVEX.MINETRA.Interfaces.eFactura
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Interfaces.InterfaceTraslados
Imports LORVAVEX.MINETRA.Satelites
Imports Comfis.Bancos
Imports LORVAVEX.MINETRA.Marketing
Imports LORVAVEX.MINETRA.Facturak.CLS_OperacionInfo
Imports SpreadsheetGear
Imports System.Text.RegularExpressions.Regex

Imports CFDLib


Imports LORVAVEX.MINETRA.SeriesFiscales
Imports LORVAVEX.MINETRA.Interfaces.EDIFact
Imports LORVAVEX.MINETRA.Interfaces.ULLT
Imports LORVAVEX.MINETRA.CFDI.Certificacion

Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.CLS_Enumerations


Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

    ''' <summary>
    ''' Created in the constructor. ConnectionString has no storage of its own, so it depends on
    ''' this field being set.
    ''' </summary>
    Protected m_ComprobanteCartaPorte_DAL As CLS_OperacionCartaPorte_DAL
    ''' <summary>
    ''' Both get and set go through the data-access object, so its value and this property's value
    ''' are always the same.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_ComprobanteCartaPorte_DAL.ConnectionString
        End Get
        Set(value As String)
            m_ComprobanteCartaPorte_DAL.ConnectionString = value
        End Set
    End Property

    Private _TempPath As String
    Public Property TempPath() As String
        Get
            Return _TempPath
        End Get
        Set(value As String)
            _TempPath = value
        End Set
    End Property

    Public Sub New()
        ' The default is a CartaporteTemp folder under the application base directory.
        ' Path.Combine only builds the path and does not create the folder.
        TempPath = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "CartaporteTemp")
        m_ComprobanteCartaPorte_DAL = New CLS_OperacionCartaPorte_DAL
    End Sub

    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo, ByVal AddendaInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo) As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo
        ' Each of the three flags defaults to True: save the comprobante, verify an existing one,
        ' and apply user invoice control.
        Return CreateCfdWithLorvavexLibrary(OperacionInfo, AddendaInfo, True, True,
                                        True)
    End Function

    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo, ByVal AddendaInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo, ByVal SaveComprobante As Boolean, ByVal VerifyExistingComprobante As Boolean, ByVal UserInvoiceControl As Boolean) As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo

        ' Passes the three flags through unchanged and adds False as the sixth argument.
        Return CreateCfdWithLorvavexLibrary(OperacionInfo, AddendaInfo, SaveComprobante, VerifyExistingComprobante,
                                        UserInvoiceControl, False)

    End Function

End Class
End Namespace
