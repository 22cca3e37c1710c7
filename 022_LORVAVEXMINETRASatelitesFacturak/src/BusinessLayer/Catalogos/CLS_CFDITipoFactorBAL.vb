' Declares the factor-type catalogue for the SAT catalogue base, whose book has only a key column,
' and attaches its help to the pre-invoice detail fields.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDITipoFactor.</summary>
    Public Class CLS_CFDITipoFactorBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDITipoFactor"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Tipo Factor CFDI"
        ''' <summary>
        ''' A single column, so the base builds one CLAVE field at Y 5 and nothing else.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiTipoFactor
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the pre-invoice details template.</summary>
        Public Sub GetOrCreateTipoFactorPefacturaAyuda()
            ' Targets field TipoFactor in section D, the details, of each series' book; nothing is
            ' saved when the help id is not positive.
            SetHelpInSeries(New CLS_CFDITipoFactorDAL().GetTipoFactorHelp(), "D"c, "TipoFactor")
        End Sub
    End Class
End Namespace
