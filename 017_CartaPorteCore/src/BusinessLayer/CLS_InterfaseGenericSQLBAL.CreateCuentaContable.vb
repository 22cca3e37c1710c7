' Creates an accounting account for one client or product record that has none yet. The function
' loads the eCuentaContable book, picks the client or product book from TipoAlta, and reads
' document Num_Doc. If that record's CveCtaContable is blank, it reads the parent account keys
' from document 1 of eConfigGral and gets the subaccount under the chosen parent. It then passes
' the record's dataset and that account's info to CLS_CuentaContableBAL.AltaCuenta_Automatica. It
' returns True only after that call completes; errors are shown in a message box and yield False.
Imports System.Data.SqlClient
Imports CartaPorteCore.CommonMethods
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.API.ProcArrayStrings
Imports LORVAVEX.MINETRA.CoreFoundation.API.ProcDates
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturasFiscales.ReportLayer.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturasFiscales.ReportLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements LORVAVEX.MINETRA.Satelites.Facturak.IFacturakGenericSQLInterfase

    ''' <summary>
    ''' TipoAlta "C" selects clients and "P" selects products; any other value leaves bookName and
    ''' TipoPadrones blank.
    ''' </summary>
    Public Function CreateCuentaContable(ByVal TipoAlta As String, ByVal Num_Doc As Integer) As Boolean
        Try
            ' This book is used only for its Name, passed to GetCuentaMayor; if it is missing the
            ' function returns False without a message.
            Dim BookInfo As CLS_BookInfo = (New CLS_Book).GetBook("eCuentaContable")
            If BookInfo Is Nothing Then
                CreateCuentaContable = False
                Exit Function
            End If

            Dim TipoPadrones As String = ""
            Dim bookName As String = ""

            If TipoAlta = "C" Then
                TipoPadrones = "Cliente"
                bookName = "eClient"
            End If

            If TipoAlta = "P" Then
                TipoPadrones = "Producto"
                bookName = "eProduct"
            End If

            'Recupero el bookinfo de clientes o productos
            Dim BookInfoPadron As CLS_BookInfo = (New CLS_Book).GetBook(bookName)
            ' Unlike the eCuentaContable case, a missing client or product book is reported to the
            ' user before returning False.
            If BookInfoPadron Is Nothing Then
                MessageBox.Show("No existe el Book de " & TipoPadrones)
                CreateCuentaContable = False
                Exit Function
            End If

            Dim oDocPadron As New CLS_Book_Document(BookInfoPadron)
            ' After SetNumDocto, dtEnc is read as this record's header rows; an empty table means
            ' the record is missing, and the function falls through to End Function with the
            ' default False.
            oDocPadron.SetNumDocto(Num_Doc)

            '1.- Si existe el Cliente O PRODUCTO continuo
            If oDocPadron.dtEnc.Rows.Count > 0 Then
                ' Set before any work, so a record that already has an account, or any later
                ' failure, returns False.
                CreateCuentaContable = False
                '2.- Si el cliente NO tiene Cuenta Contable continuo 
                If oDocPadron.dtEnc.Rows(0).Item("CveCtaContable").ToString.Trim = "" Then
                    '3.- Creo la cuenta Contable para el cliente o producto
                    '3.1.- Recupero las Cuentas mayor para Clientes y Productos
                    Dim oDocConfigGral As New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))
                    ' Document 1 of eConfigGral holds both parent account keys; if it has no
                    ' header row, the thrown exception is caught below and shown.
                    oDocConfigGral.SetNumDocto(1)

                    If oDocConfigGral Is Nothing OrElse oDocConfigGral.dtEnc.Rows.Count <= 0 Then
                        Throw New Exception("No encontré el documento [1] en el book eConfigGeral")
                    End If

                    ' Both parent keys are read even though only one is used; a null value is
                    ' read as empty.
                    Dim CveCtaMayorCliente As String = oDocConfigGral.dtEnc.Rows(0)("CveCtaMayorClientes").ToString
                    Dim CveCtaMayorProductos As String = oDocConfigGral.dtEnc.Rows(0)("CveCtaMayorProdcts").ToString
                    '3.2.- Recupero la información fiscal del Cliente y el producto
                    Dim CtaMayor As String = ""
                    Dim Nombre As String = ""
                    Dim RazonSocial As String = ""
                    Dim TipoPers As String = "N"

                    'Creo la cuenta Contable para el cliente o producto
                    If Not oDocConfigGral.dtEnc Is Nothing Then
                        Dim CveConcepto As String = ""
                        ' For "C" the parent comes from CveCtaMayorClientes, with the name columns
                        ' NombreComercial and RazonSocial and the concept "105.01". For "P" it is
                        ' CveCtaMayorProdcts, with Descripcion and DescripcionLarga and "401.01".
                        If TipoAlta = "C" Then
                            CtaMayor = CveCtaMayorCliente
                            Nombre = "NombreComercial"
                            RazonSocial = "RazonSocial"
                            TipoPers = "C"
                            CveConcepto = "105.01"
                        End If
                        If TipoAlta = "P" Then
                            CtaMayor = CveCtaMayorProductos
                            Nombre = "Descripcion"
                            RazonSocial = "DescripcionLarga"
                            TipoPers = "N"
                            CveConcepto = "401.01"
                        End If

                        'AQUI SE VA RECUPERAR LA LETRA QUE CORRESPONDE AL NIVEL 1 DEL CLIENTE
                        Dim oDAO As New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO()
                        ' The subaccount key returned here becomes the account passed to
                        ' AltaCuenta_Automatica through GetCuentaInfo.
                        Dim CveSubCuenta As String = CStr(oDAO.GetCuentaMayor(CtaMayor, BookInfo.Name))
                        Dim oExtract As New CLS_CuentaContableBAL
                        ' The helper table is filled with the account extract before the new
                        ' account is added.
                        oExtract.HelperDataTable = oExtract.GetCuentasContablesExt("CveCtaContable", "")
                        ' Restricts the dataset to the one record; for Num_Doc 25 the filter is
                        ' "num_doc>0 And num_doc = 25".
                        Dim oBookDataSet As New CLS_BookDataset(bookName, $"num_doc>0 And num_doc = {Num_Doc}")
                        oExtract.AltaCuenta_Automatica(oBookDataSet, oExtract.GetCuentaInfo(CveSubCuenta), Num_Doc, Nombre, RazonSocial, TipoPers, CveConcepto)
                        ' Reached only when AltaCuenta_Automatica returns without throwing.
                        CreateCuentaContable = True
                    End If
                End If
                Exit Function
            End If
        Catch ex As Exception
            ' Any exception from the steps above is shown with the function name as a prefix, and
            ' the result stays False.
            MessageBox.Show("CreateCuentaContable: " & ex.Message)
        End Try
    End Function

End Class
End Namespace
