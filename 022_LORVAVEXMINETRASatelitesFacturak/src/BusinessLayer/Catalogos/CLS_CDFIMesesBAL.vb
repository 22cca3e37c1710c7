Namespace BusinessLayer
    ''' <summary>SAT catalogue of months (c_Meses), used for the withholdings' initial and final month.</summary>
    Public Class CLS_CDFIMesesBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIMeses"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Meses CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.Meses
            End Get
        End Property

        ''' <summary>The help over the months catalogue (key and description).</summary>
        Public Shared Function GetOrCreateHelpMesesRetencion() As Integer
            Return GetOrCreateHelp(m_BookName, "Clave", "Descripcion")
        End Function
    End Class
End Namespace
