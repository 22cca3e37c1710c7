' Gives CLS_OperacionDAO a fixed, shared book name and a per-instance CLS_BookDataset field.
Imports System.Net.Mail
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.SqlServerCF.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Resources
Imports CE = LORVAVEX.MINETRA.Satelites.Facturak
Imports System.Web
Imports LORVAVEX.MINETRA.Satelites.General.Cola
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region " ----------------------------------------- Propiedades ----------------------------------------------- "
    Private Const m_BookNamePrefix As String = "eFact_Doc"
    ''' <summary>
    ''' Shared and read-only, so callers read the same constant prefix without needing an instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property
    ''' <summary>
    ''' Per-instance and not initialized here, so it stays Nothing until assigned.
    ''' </summary>
    Private BookDataset As CLS_BookDataset
#End Region

End Class
