' Business-layer entry point for building Carta Porte fiscal documents that wraps a data-layer
' object created in the constructor. Its connection string is read and written straight through
' that object, and the shorter creation overloads fill in defaults and forward to longer ones.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Library

Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "Attributes"

    ''' <summary>
    ''' Set in the constructor, so the ConnectionString property can always reach it.
    ''' </summary>
    Protected m_ComprobanteCartaPorte_DAL As DataLayer.CLS_OperacionCartaPorte_DAL

    ''' <summary>
    ''' Defaults to a CartaporteTemp folder under the application base directory; the folder is not
    ''' created here.
    ''' </summary>
    Public Property TempPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CartaporteTemp")

#End Region

#Region "Properties"

    Public Property ConnectionString() As String
        Get
            ' The business object keeps no copy of the connection string of its own.
            Return m_ComprobanteCartaPorte_DAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ComprobanteCartaPorte_DAL.ConnectionString = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        m_ComprobanteCartaPorte_DAL = New DataLayer.CLS_OperacionCartaPorte_DAL()
    End Sub

#End Region

#Region "Overload Methods"

    ''' <summary>
    ''' Create new CFD with Addenda
    ''' </summary>
    Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo,
                                      ByVal AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo

        ' Saving, checking for an existing comprobante and user invoice control all default to
        ' True.
        Return CreateCfdWithLorvavexLibrary(OperacionInfo, AddendaInfo, True, True, True)

    End Function

    ''' <summary>
    ''' Create new CFD with Addenda
    ''' </summary>
    ''' <param name="SaveComprobante">Indicates if ComprobanteFiscal must be saved</param>
    Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo,
                                      ByVal AddendaInfo As CLS_AddendaInfo,
                                      ByVal SaveComprobante As Boolean,
                                      ByVal VerifyExistingComprobante As Boolean,
                                      ByVal UserInvoiceControl As Boolean) As CLS_ComprobanteInfo

        ' Passes False as the extra sixth argument.
        Return CreateCfdWithLorvavexLibrary(OperacionInfo, AddendaInfo, SaveComprobante, VerifyExistingComprobante, UserInvoiceControl, False)

    End Function

#End Region

End Class
End Namespace
