''' <summary>
''' Book names of the addenda books whose BALs read them from here (named like the other addenda
''' books, eFact_Addenda + the addenda).
''' </summary>
Public Module modEFacturaV4
    Public Const AUTOZONE_BOOKNAME As String = "eFact_AddendaAutozone"
    Public Const FACTURACIONELECTRONICAEXPORTACION_BOOKNAME As String = "eFact_AddendaFacturacionElectronicaExportacion"
End Module
