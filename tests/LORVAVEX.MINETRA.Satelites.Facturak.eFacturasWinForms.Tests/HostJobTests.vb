Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

' The outside host's job through CLS_Execute (003): "login password option" and the configuration folder, against the
' SQL Server stand-in (127.0.0.1,1433).
Public Class HostJobTests
    ' Facturak's books as its setup makes them (option DC, FacturakSetup), a stored CFDI 4.0 configuration and one series,
    ' made once for the tests that open screens on them.
    Private Shared ReadOnly FacturakBooks As New Lazy(Of String)(Function()
                                                              Dim name = FacturakDatabase()
                                                              Call New CLS_SerieBAL With {.ConnectionString = Server & name}.Save(New CLS_SerieInfo With {.Serie = "A", .Rfc = "AAA010101AAA", .OperationType = TypeCFD.Ingreso,
                                                                  .FirstFolio = 1, .LastFolio = 1000, .NextFolio = 1, .Active = True, .TimbraFactura = "1",
                                                                  .Folios = New List(Of CLS_FoliosInfo) From {New CLS_FoliosInfo With {.FirstFolio = 1, .LastFolio = 1000, .ApprovalYear = 2026}}}, True)
                                                              Return name
                                                          End Function)

    Private Shared Function NewFolder(Optional books As Boolean = False) As String
        Dim name = If(books, FacturakBooks.Value, NewProjectDatabase("efw_host"))
        Dim folder = Path.Combine(Path.GetTempPath(), name)
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "Lorvavex.sys"), String.Format("<Lorvavex><Config><Server>127.0.0.1,1433</Server><Username>sa</Username><Password>sa</Password><DbSystem>{0}</DbSystem><DbPass>{0}</DbPass><DbEstuder>{0}</DbEstuder><ProjectCode>1</ProjectCode></Config></Lorvavex>", name))
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        Return folder
    End Function

    ' A wrong password gets the login's refusal, and no screen opens.
    <Fact>
    Public Sub WrongPassword_IsRefused()
        Dim folder = NewFolder()
        Dim r = CType(New CLS_Execute().ExecuteOption("", "ana mala AD", folder), CLS_ServerZeroClient.Response)
        Assert.False(r.OK)
        Assert.Contains("El usuario especificado no existe", r.Description)
    End Sub

    ' An option opens its screen (AD certificates xFEC230011, CCB issued invoices xFEC540011) for the user who logged in,
    ' with no message over it; the response is OK once it closes.
    <Theory>
    <InlineData("AD", "xFEC230011")>
    <InlineData("CCB", "xFEC540011")>
    Public Sub Option_OpensItsScreen(code As String, screen As String)
        Dim folder = NewFolder(True)
        Dim shown As New List(Of String)
        ' The screen opens modally: every form this thread shows is closed at the next idle and recorded.
        Dim closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If f.Visible AndAlso Not f.InvokeRequired Then
                                                 shown.Add(f.GetType().Name)
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
        AddHandler Application.Idle, closer
        Try
            Dim r = CType(New CLS_Execute().ExecuteOption("", "ana secreta " & code, folder), CLS_ServerZeroClient.Response)
            Assert.True(r.OK, r.Description)
        Finally
            RemoveHandler Application.Idle, closer
        End Try
        Assert.Equal({screen}, shown)
        Assert.Equal("ana", LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login)
    End Sub

    ' xFEC540011 opened by option CCB: the month's search lists an issued invoice; with it ticked, the HEB button
    ' ("Mandar a HEB") runs the BRIDATO handler, which reads the invoice's operation and asks which of its client's two
    ' addendas to use (the picker xFEC620010); the screen closes with an OK response.
    <Fact>
    Public Sub OptionCCB_HebButtonRunsItsHandler()
        Dim folder = NewFolder(True)
        Dim cs = "Data Source=127.0.0.1,1433;User ID=sa;Password=sa;Initial Catalog=" & Path.GetFileName(folder)
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        Dim serie = New CLS_SerieBAL().GetSerie(1)
        Dim op As New CLS_OperacionInfo With {.Moneda = "MXN", .TotalImporte = 116D}
        op.Receptor.Rfc = "XAXX010101000"
        Dim opId = New CLS_OperacionBAL With {.ConnectionString = cs}.Save(serie, op)
        Call New CLS_ComprobanteBAL().Save(New CLS_ComprobanteInfo With {.FolioSeries = "A", .FolioNumber = "1", .InvoiceDate = Date.Today,
            .SerieId = serie.Id, .OperationBookId = serie.BookId, .OperationId = opId, .ReceptorRfc = "XAXX010101000"})
        Call New CLS_Book(cs).VerifyBookStruct(New CLS_AddendaBAL().GetBookStructure("Facturak"))
        For Each name In {"HEB", "Soriana"}
            Call New CLS_AddendaBAL().Save(New CLS_AddendaInfo With {.Rfc = "XAXX010101000", .TipoComprobante = CStr(CInt(TypeCFD.Ingreso)), .Addenda = name})
        Next
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = Nothing
        Dim shown As New List(Of String)
        Dim clicked As Boolean = False
        Dim member = Function(f As Form, name As String) f.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        Dim clicker As EventHandler = Sub(s, e)
                                          For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                              If Not f.Visible OrElse f.InvokeRequired OrElse (clicked AndAlso TypeOf f Is xFEC540011) Then Continue For
                                              shown.Add(f.GetType().Name)
                                              If TypeOf f Is xFEC540011 Then
                                                  clicked = True
                                                  CType(member(f, "MonthComboBoxEdit"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = Date.Today.Month - 1
                                                  CType(member(f, "SearchSimpleButton"), DevExpress.XtraEditors.SimpleButton).PerformClick()
                                                  CType(GetType(xFEC540011).GetField("TempGridCheckMarksSelection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection).SelectRow(0, True)
                                                  CType(member(f, "BarButtonItemHEB"), DevExpress.XtraBars.BarButtonItem).PerformClick()
                                              End If
                                              f.Close()
                                          Next
                                      End Sub
        AddHandler Application.Idle, clicker
        Try
            Dim r = CType(New CLS_Execute().ExecuteOption("", "ana secreta CCB", folder), CLS_ServerZeroClient.Response)
            Assert.True(r.OK, r.Description)
        Finally
            RemoveHandler Application.Idle, clicker
        End Try
        Assert.True(clicked)
        Assert.Equal({"xFEC540011", "xFEC620010"}, shown)
    End Sub
End Class
