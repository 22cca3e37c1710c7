' Declares the CFDI use catalogue for the SAT catalogue base. It attaches the catalogue's help to
' the clients book and to each series' pre-invoice book, and it reads a separate CFDI 4.0 file.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIUsoCfdi.</summary>
    Public Class CLS_CFDIUsoCfdiBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIUsoCfdi"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Uso CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion", "Fisica", "Moral"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiUsoCfdi
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the clients template.</summary>
        Public Sub GetOrCreateUsoCFDIAyuda()
            ' Updates only the first UsoCFDI field in section E of book eClient, and only when the
            ' book exists and the help id is positive.
            SetHelp(New CLS_CFDIUsoCfdiDAL().GetUsoCFDIHelp(), "eClient", "E"c, "UsoCFDI")
        End Sub

        ''' <summary>Sets the catalogue's help on the pre-invoice template.</summary>
        Public Sub GetOrCreateUsoCFDIPefacturaAyuda()
            ' Targets the same field name in section E of each series' book; a series whose book
            ' is missing is skipped.
            SetHelpInSeries(New CLS_CFDIUsoCfdiDAL().GetUsoCFDIHelp(), "E"c, "UsoCFDI")
        End Sub

        ''' <summary>The CFDI 4.0 catalogue.</summary>
        Public Function GetData40() As DataTable
            ' Downloads UsoCFDI.xlsx with its own resource fallback, not the CFDIUsoCfdi.xlsx file
            ' GetData uses.
            Return ReadCatalogo("UsoCFDI.xlsx", My.Resources.UsoCFDI)
        End Function
    End Class
End Namespace
