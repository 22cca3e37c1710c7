''' <summary>
''' The consecutive-invoices report that CachedConsecutivodeFacturas_04 serves. Its layout is a
''' blank placeholder until a job needs the report.
''' </summary>
Public Class ConsecutivodeFacturas_04
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass
End Class
