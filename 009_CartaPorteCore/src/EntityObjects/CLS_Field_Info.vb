' Describes one field of a carta porte section: its section, name, description, help lookup keys,
' the transport types it applies to, its obligation level, a pattern and a free-form tag.
' Mandatory is derived from TipoObligacion. Every constructor leaves TipoTransporte as an empty
' list rather than Nothing.
Imports CartaPorteCore.General

Namespace EntityObjects

    Public Class CLS_Field_Info

#Region "Propiedades"

        Public Property Section As CLS_Enumeradores.eCartaPorteSeccion
        Public Property FieldName As String
        Public Property Description As String

        Public Property HelpBookName As String
        Public Property HelpKeyFieldName As String

        Public Property TipoTransporte As List(Of CLS_Enumeradores.eTipoTransporte)

        Public Property TipoObligacion As CLS_Enumeradores.eTipoObligacion

        Public Property Pattern As String

        Public Property Tag As Object

        ''' <summary>
        ''' True only for OBLIGATORIO; any other obligation value yields False.
        ''' </summary>
        Public ReadOnly Property Mandatory As Boolean
            Get
                Return (TipoObligacion = CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
            End Get
        End Property

#End Region

        Public Sub New()
            MyBase.New()

            Me.TipoTransporte = New List(Of CLS_Enumeradores.eTipoTransporte)

        End Sub

        Public Sub New(section As CLS_Enumeradores.eCartaPorteSeccion, fieldname As String)

            ' The two-argument form makes the field OPCIONAL.
            Me.New(section, fieldname, CLS_Enumeradores.eTipoObligacion.OPCIONAL)

        End Sub

        Public Sub New(section As CLS_Enumeradores.eCartaPorteSeccion, fieldname As String, tipo_obligacion As CLS_Enumeradores.eTipoObligacion)

            MyBase.New()

            Me.Section = section
            Me.FieldName = fieldname
            ' Description starts equal to the field name until a caller overwrites it.
            Me.Description = fieldname
            Me.TipoObligacion = tipo_obligacion

            ' Created empty so callers can Add transport types without a null check.
            Me.TipoTransporte = New List(Of CLS_Enumeradores.eTipoTransporte)

        End Sub

    End Class

End Namespace
