' Stands in for CrystalDecisions.Shared.ParameterFields/ParameterField: the report's parameters and their current values.
Namespace CrystalDecisions.Shared
    Public Class ParameterField
        Public Property Name As String
        Public Property CurrentValue As Object
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)

        ''' <summary>The parameter of that name, or Nothing when the report has none.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As ParameterField
            Get
                Return Find(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class RequestContext
    End Class

    Public Class PrintOptions
        Public Property PrinterName As String = ""
        Public Property PaperOrientation As PaperOrientation
        Public Property PrinterDuplex As PrinterDuplex
    End Class
End Namespace
