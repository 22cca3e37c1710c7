' Holds the state of a ribbon-based Windows Forms screen: configuration objects, two database
' connection descriptors of the same type kept in separate fields, several Boolean flags, a
' project record, and a license service proxy that the designer can show and set.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Private InterfazConfig As CLS_ConfiguracionInfo
    Private GenericSQLConn As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
    Private ImportProcessConn As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
    Private GeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Private EnProduccionInicial As Boolean
    Private lContinua As Boolean
    Private m_IsValidaNet As Boolean
    Private m_IsReciboNet As Boolean
    Private m_Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

    ''' <summary>
    ''' Auto-implemented property that stays Nothing until something assigns it; Browsable(True) and
    ''' the display-name attribute make it appear in the designer's property grid as License Service
    ''' Proxy.
    ''' </summary>
    <DevExpress.Utils.Design.DXDisplayNameAttribute("License Service Proxy"), System.ComponentModel.Browsable(True)>
    Public Property LicenseServiceProxy() As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

End Class
