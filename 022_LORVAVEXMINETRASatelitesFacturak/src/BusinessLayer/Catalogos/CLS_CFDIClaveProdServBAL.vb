' Describes the product and service key catalogue for the SAT catalogue base, and attaches its
' help to the fields that take that key. The help id comes from the data layer. The base then
' writes that id on a field of the products book, and on a field of each series' pre-invoice book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIClaveProdServ.</summary>
    Public Class CLS_CFDIClaveProdServBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIClaveProdServ"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Clave Producto Servicio CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiClaveProdServ
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the products template.</summary>
        Public Sub GetOrCreateClaveProdServAyuda()
            ' Only the first ClaveProdServ field found in section E of eProduct is updated.
            ' Nothing is saved when the help id is 0 or less, or when the book is not found.
            SetHelp(New CLS_CFDIClaveProdServDAL().GetClaveProdServHelp(), "eProduct", "E"c, "ClaveProdServ")
        End Sub

        ''' <summary>Sets the catalogue's help on the pre-invoice details template.</summary>
        Public Sub GetOrCreateClaveProdServAyudaDET()
            ' Targets section D of each series' book; a series whose book is not found is skipped.
            SetHelpInSeries(New CLS_CFDIClaveProdServDAL().GetClaveProdServHelp(), "D"c, "ClaveProdServ")
        End Sub
    End Class
End Namespace
