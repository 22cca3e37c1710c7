Namespace BusinessLayer.AssemblyStructures
    Partial Public Class CLS_eFacturacion
        ''' <summary>
        ''' Raised with the percentage done each time the verification moves its progress row (ProgressTable's Value);
        ''' the program's ChkAuto reports it over its pipe.
        ''' </summary>
        Public Event ProgressPercent(ByVal Percent As Integer)

        Public Sub New()
            AddHandler ProgressTable.ColumnChanged,
                Sub(sender As Object, e As DataColumnChangeEventArgs)
                    If e.Column.ColumnName <> "Value" OrElse IsDBNull(e.Row("Maximum")) Then Return
                    Dim maximum As Integer = CInt(e.Row("Maximum"))
                    RaiseEvent ProgressPercent(If(maximum > 0, CInt(CInt(e.ProposedValue) * 100 / maximum), 100))
                End Sub
        End Sub
    End Class
End Namespace
