' Business-layer wrapper that forwards each call to one CLS_InvoiceControlDAO. Invoice-control
' records are keyed by series, folio and issuer RFC. Insert and SetAsProcessed also take a
' transaction so they can join the caller's unit of work.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer.Interfaces
Public Class CLS_InvoiceControlBAL
    ''' <summary>
    ''' Holds the connection string. Each BAL instance has its own DAO.
    ''' </summary>
    Private m_InvoiceControlDAO As New CLS_InvoiceControlDAO

    ''' <summary>
    ''' Shared method that goes through the DAO class, not this instance's ConnectionString.
    ''' </summary>
    Public Shared Function CreateInvoiceControlTable() As Boolean
        Return CLS_InvoiceControlDAO.CreateInvoiceControlTable
    End Function

#Region "Public Properties"
    ''' <summary>
    ''' Typed Object but stored in the DAO as a String via CStr. Reading it returns the DAO's value.
    ''' </summary>
    Public Property ConnectionString As Object
        Get
            Return m_InvoiceControlDAO.ConnectionString
        End Get
        Set(value As Object)
            m_InvoiceControlDAO.ConnectionString = CStr(value)
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Function Insert(serie As String, folio As String, rfcEmisor As String, Transaction As CLS_SqlCommandWithTransaction) As Boolean
        Return m_InvoiceControlDAO.Insert(serie, folio, rfcEmisor, Transaction)
    End Function

    Public Function Insert(serie As String, folio As String, rfcEmisor As String) As Boolean
        Return m_InvoiceControlDAO.Insert(serie, folio, rfcEmisor)
    End Function

    Public Function SetAsProcessed(Serie As String, Folio As String, RFCEmisor As String,
                                   Transaction As CLS_SqlCommandWithTransaction) As Boolean
        Return m_InvoiceControlDAO.SetAsProcessed(Serie, Folio, RFCEmisor, Transaction)
    End Function

    Public Function SetAsProcessed(Serie As String, Folio As String, RFCEmisor As String) As Boolean
        Return m_InvoiceControlDAO.SetAsProcessed(Serie, Folio, RFCEmisor)
    End Function

    Public Function Delete(Serie As String, Folio As String, RFCEmisor As String) As Boolean
        Return m_InvoiceControlDAO.Delete(Serie, Folio, RFCEmisor)
    End Function
#End Region

End Class
End Namespace
