' Example of the outside launcher that calls CLS_Execute: it passes "login password option extras" and the
' configuration folder, and prints the response it gets back.
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("FacturakHost LOGIN PASSWORD OPTION FOLDER [EXTRA...]")
            Return 2
        End If
        Dim line = String.Join(" ", {args(0), args(1), args(2)}.Concat(args.Skip(4)))
        Dim r = CType(New CLS_Execute().ExecuteOption("", line, args(3)), CLS_ServerZeroClient.Response)
        Console.WriteLine("{0}|{1}", r.OK, r.Description)
        Console.WriteLine(r.Data)
        Return If(r.OK, 0, 1)
    End Function
End Module
