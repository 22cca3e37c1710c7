' Editor of a pre-invoice opened from the ticket lists (xFEC500210, xFEC500213, xFEC500214): the pre-invoice
' editor xFEC500012, told where the pre-invoice came from.
Public Class xFEC500211
    Inherits xFEC500012

    ''' <summary>Where the pre-invoice came from ("ESTACIONAMIENTO" for the parking tickets).</summary>
    Public Property Origen As String
End Class
