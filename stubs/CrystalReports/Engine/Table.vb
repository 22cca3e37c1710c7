' Stands in for CrystalDecisions.CrystalReports.Engine Database/Tables/Table: the report's tables, each with its logon and location.
Namespace CrystalDecisions.CrystalReports.Engine
    Public Class Table
        Public Property Name As String
        Public Property Location As String
        Public Property LogOnInfo As New CrystalDecisions.Shared.TableLogOnInfo

        Public Sub ApplyLogOnInfo(info As CrystalDecisions.Shared.TableLogOnInfo)
            LogOnInfo = info
        End Sub
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class
End Namespace
