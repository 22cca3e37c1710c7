' Describes one capture field of a CartaPorte form: its section, name, description, help lookup
' names, the transport types it applies to, its obligation level and a pattern. Mandatory is
' derived from the obligation level. The two-argument constructor sets defaults that the
' three-argument one then refines.
Imports CartaPorteCore.General.CLS_Enumeradores
Imports System.Collections.Generic

Namespace EntityObjects
    ''' <summary>
    ''' Define el comportamiento que debe tener un campo de la captura de CartaPorte
    ''' </summary>
    Public Class CLS_Field_Info
        Public Property Section As eCartaPorteSeccion
        Public Property FieldName As String
        Public Property Description As String
        Public Property HelpBookName As String
        Public Property HelpKeyFieldName As String
        ''' <summary>
        ''' Initialized to an empty list, so a new instance never starts with Nothing here.
        ''' </summary>
        Public Property TipoTransporte As New List(Of eTipoTransporte)
        Public Property TipoObligacion As eTipoObligacion
        ''' <summary>
        ''' Computed on each read: True only when TipoObligacion is OBLIGATORIO, and False for every
        ''' other value.
        ''' </summary>
        Public ReadOnly Property Mandatory As Boolean
            Get
                Return Me.TipoObligacion = eTipoObligacion.OBLIGATORIO
            End Get
        End Property
        Public Property Pattern As String
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal section As eCartaPorteSeccion, ByVal fieldname As String)
            Me.Section = section
            Me.FieldName = fieldname
            Me.Description = fieldname
            Me.TipoObligacion = eTipoObligacion.OPCIONAL
        End Sub

        Public Sub New(ByVal section As eCartaPorteSeccion, ByVal fieldname As String, ByVal tipo_obligacion As eTipoObligacion)
            ' Chaining first applies the OPCIONAL default and copies fieldname into Description,
            ' then the next line replaces the obligation.
            Me.New(section, fieldname)
            Me.TipoObligacion = tipo_obligacion
        End Sub
    End Class
End Namespace
