' Stand-in for the maker's typed DataSet LORVAVEX.PROCNASA.Data.GeneralTables: the progress tables that long
' processes fill for the screens (ProgressTable: one bar; StepProgressTable: one row a step).
Namespace LORVAVEX.PROCNASA.Data
    Public Class GeneralTables
        Inherits DataSet

        Public Class ProgressTableDataTable
            Inherits DataTable
            Public Sub New()
                MyBase.New("ProgressTable")
                Columns.Add("Maximum", GetType(Integer))
                Columns.Add("Minimum", GetType(Integer))
                Columns.Add("Value", GetType(Integer))
                Columns.Add("Message", GetType(String))
            End Sub
            Public Function NewProgressTableRow() As ProgressTableRow
                Return CType(NewRow(), ProgressTableRow)
            End Function
            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New ProgressTableRow(builder)
            End Function
            Protected Overrides Function GetRowType() As Type
                Return GetType(ProgressTableRow)
            End Function
        End Class

        Public Class ProgressTableRow
            Inherits DataRow
            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property Maximum As Integer
                Get
                    Return If(IsNull("Maximum"), 0, CInt(Me("Maximum")))
                End Get
                Set(value As Integer)
                    Me("Maximum") = value
                End Set
            End Property
            Public Property Minimum As Integer
                Get
                    Return If(IsNull("Minimum"), 0, CInt(Me("Minimum")))
                End Get
                Set(value As Integer)
                    Me("Minimum") = value
                End Set
            End Property
            Public Property Value As Integer
                Get
                    Return If(IsNull("Value"), 0, CInt(Me("Value")))
                End Get
                Set(value As Integer)
                    Me("Value") = value
                End Set
            End Property
            Public Property Message As String
                Get
                    Return If(IsNull("Message"), "", CStr(Me("Message")))
                End Get
                Set(value As String)
                    Me("Message") = value
                End Set
            End Property
        End Class

        Public Class StepProgressTableDataTable
            Inherits DataTable
            Public Sub New()
                MyBase.New("StepProgressTable")
                Columns.Add("Step", GetType(Integer))
                Columns.Add("StepDescription", GetType(String))
                Columns.Add("StepMessage", GetType(String))
                Columns.Add("StepResult", GetType(Boolean))
            End Sub
            Public Function NewStepProgressTableRow() As StepProgressTableRow
                Return CType(NewRow(), StepProgressTableRow)
            End Function
            Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
                Return New StepProgressTableRow(builder)
            End Function
            Protected Overrides Function GetRowType() As Type
                Return GetType(StepProgressTableRow)
            End Function
        End Class

        Public Class StepProgressTableRow
            Inherits DataRow
            Friend Sub New(builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub
            Public Property _Step As Integer
                Get
                    Return If(IsNull("Step"), 0, CInt(Me("Step")))
                End Get
                Set(value As Integer)
                    Me("Step") = value
                End Set
            End Property
            Public Property StepDescription As String
                Get
                    Return If(IsNull("StepDescription"), "", CStr(Me("StepDescription")))
                End Get
                Set(value As String)
                    Me("StepDescription") = value
                End Set
            End Property
            Public Property StepMessage As String
                Get
                    Return If(IsNull("StepMessage"), "", CStr(Me("StepMessage")))
                End Get
                Set(value As String)
                    Me("StepMessage") = value
                End Set
            End Property
            Public Property StepResult As Boolean
                Get
                    Return Not IsNull("StepResult") AndAlso CBool(Me("StepResult"))
                End Get
                Set(value As Boolean)
                    Me("StepResult") = value
                End Set
            End Property
        End Class
    End Class
End Namespace
