' Declares the tax-regime catalogue for the SAT catalogue base. Beside the rows for the book, it
' reads a separate CFDI 4.0 file, and it can create or reuse a help that shows the book's Clave
' and Descripcion.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIRegimenFiscal.</summary>
    Public Class CLS_CFDIRegimenFiscalBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIRegimenFiscal"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Regimen Fiscal CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion", "Fisica", "Moral"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiRegimenFiscal
            End Get
        End Property

        ''' <summary>The CFDI 4.0 catalogue.</summary>
        Public Function GetData40() As DataTable
            ' Does not use the book name: it downloads RegimenFiscal.xlsx and falls back to its
            ' own resource, so the two files can differ.
            Return ReadCatalogo("RegimenFiscal.xlsx", My.Resources.RegimenFiscal)
        End Function

        ''' <summary>
        ''' Returns 0 when book CFDIRegimenFiscal does not exist. Otherwise it returns the id of the
        ''' help described AYUDA-CFDIRegimenFiscal, inserting that help only when none is found.
        ''' </summary>
        Public Shared Function GetOrCreateHelpRegimenFiscal() As Integer
            Return GetOrCreateHelp(m_BookName, "Clave", "Descripcion")
        End Function
    End Class
End Namespace
