' Declares the export catalogue for the SAT catalogue base, with a key and a description, and the
' resource copy used when its file cannot be downloaded.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIExportacion.</summary>
    Public Class CLS_CFDIExportacionBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIExportacion"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Exportacion CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                ' The resource name lacks the Cfdi prefix, but the download still looks for
                ' CFDIExportacion.xlsx, the book name plus .xlsx.
                Return My.Resources.Exportacion
            End Get
        End Property
    End Class
End Namespace
