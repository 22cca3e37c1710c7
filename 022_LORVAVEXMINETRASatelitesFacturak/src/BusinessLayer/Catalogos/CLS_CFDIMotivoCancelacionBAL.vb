' Declares the cancellation-reason catalogue for the SAT catalogue base: key and description, with
' the resource copy used when its file cannot be downloaded.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIMotivoCancelacion.</summary>
    Public Class CLS_CFDIMotivoCancelacionBAL
        Inherits CLS_CatalogoSATBAL

        ''' <summary>
        ''' Lacks the CFDI prefix that the other books use, so both the book and the downloaded file
        ''' are named MotivoCancelacion.
        ''' </summary>
        Public Const m_BookName As String = "MotivoCancelacion"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Motivo Cancelacion CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.MotivoCancelacion
            End Get
        End Property
    End Class
End Namespace
