' Helper of the LORVAVEX.MINETRA stand-in (no framework type): the default integrator (capture console) of a default book, kept by
' its key in dbIntegradorConfig; made when missing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Friend Module DefaultIntegrador
        Friend Function GetOrCreate(clave As String, nombre As String, bookName As String, connectionString As String) As CLS_IntegradorConfigInfo
            Dim bal As New CLS_IntegradorConfigBAL With {.ConnectionString = connectionString}
            Dim info = bal.GetEntityObject(clave)
            If info IsNot Nothing AndAlso info.Id > 0 Then Return info
            If info Is Nothing Then info = New CLS_IntegradorConfigInfo
            info.BookId = New CLS_Book(connectionString).GetId(bookName)
            info.Clave = clave
            info.Nombre = nombre
            info.Descripcion = "Integrador default del sistema para " & nombre
            info.ScheduleId = "0"
            info.UsarAgenda = "False"
            info.Id = bal.Save(info)
            Return info
        End Function
    End Module
End Namespace
