' Creates a ledger account for a client or product record that has none yet, driven by the code
' "C" (client) or "P" (product). It loads the record's header from the matching book and stops
' unless its CveCtaContable field is blank. The main account key is then read from document 1 of
' the eConfigGral book. That key is resolved through the data-access layer, and the account is
' created by CLS_CuentaContableBAL from a dataset filtered to the record.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL : Implements IFacturakGenericSQLInterfase

        '20200122 dice que existe y esta duplicado
        Public Function CreateCuentaContable(TipoAlta As String, Num_Doc As Integer) As Boolean
            ' Every failure below, including the thrown configuration error, ends in the Catch,
            ' which returns False because True is assigned only as the last step.
            Try

                Dim BookInfoCuentaContable As CLS_BookInfo
                ' The eCuentaContable book must exist; its Name is later passed to GetCuentaMayor.
                BookInfoCuentaContable = (New CLS_Book).GetBook("eCuentaContable")
                If BookInfoCuentaContable Is Nothing Then
                    CreateCuentaContable = False
                    Exit Function
                End If

                Dim msg As String = ""
                Dim bookname = ""
                ' With any TipoAlta other than "C" or "P", bookname and msg both stay empty.
                If TipoAlta = "C" Then
                    msg = "Cliente"
                    bookname = "eClient"
                End If
                If TipoAlta = "P" Then
                    msg = "Producto"
                    bookname = "eProduct"
                End If

                Dim bookInfo As CLS_BookInfo
                bookInfo = (New CLS_Book).GetBook(bookname)
                If bookInfo Is Nothing Then
                    MessageBox.Show("No existe el Book de " & msg)
                    CreateCuentaContable = False
                    Exit Function
                End If

                Dim BookDocument As New CLS_Book_Document(bookInfo)
                ' Loads the header row of document Num_Doc into dtEnc.
                BookDocument.SetNumDocto(Num_Doc)

                If BookDocument.dtEnc.Rows.Count > 0 Then
                    ' Defaults to False, so a missing record or one that already has an account
                    ' key returns False without changes.
                    CreateCuentaContable = False
                    ' Only a blank or whitespace-only CveCtaContable goes on to create an account,
                    ' so an existing account is never replaced.
                    If BookDocument.dtEnc.Rows(0)("CveCtaContable").ToString.Trim() = "" Then
                        Dim bookInfoConfigGral = (New CLS_Book).GetBook("eConfigGral")
                        Dim BookDocumentConfigGral As New CLS_Book_Document(bookInfoConfigGral)
                        ' General configuration is read from document number 1 only.
                        BookDocumentConfigGral.SetNumDocto(1)
                        If BookDocumentConfigGral Is Nothing OrElse BookDocumentConfigGral.dtEnc.Rows.Count <= 0 Then
                            Throw New Exception("No encontré el documento [1] en el book eConfigGeral")
                        End If

                        ' Both main-account columns are read whatever TipoAlta is; a null value is
                        ' read as empty.
                        Dim CveCtaMayorCliente As String = BookDocumentConfigGral.dtEnc.Rows(0)("CveCtaMayorClientes").ToString
                        Dim CveCtaMayorProducto As String = BookDocumentConfigGral.dtEnc.Rows(0)("CveCtaMayorProdcts").ToString

                        Dim CtaMayor As String = ""
                        Dim tblName As String = ""
                        Dim FieldForLargeDescrip As String = ""
                        ' These four values are passed on unchanged; ByAutoAccount is "C" for
                        ' clients and "N" for products.
                        Dim ByAutoAccount As String = "N"
                        'dtConfigGral
                        If BookDocumentConfigGral.dtEnc IsNot Nothing Then
                            Dim CtaMayorDefault As String = ""
                            If TipoAlta = "C" Then
                                ' Clients use the client main-account key with NombreComercial and
                                ' RazonSocial as description fields.
                                CtaMayor = CveCtaMayorCliente
                                tblName = "NombreComercial"
                                FieldForLargeDescrip = "RazonSocial"
                                ByAutoAccount = "C"
                                CtaMayorDefault = "105.01" 'A futuro parametrizable.
                            End If

                            If TipoAlta = "P" Then
                                CtaMayor = CveCtaMayorProducto
                                tblName = "Descripcion"
                                FieldForLargeDescrip = "DescripcionLarga"
                                ByAutoAccount = "N"
                                CtaMayorDefault = "401.01" 'A futuro parametrizable.
                            End If


                            ' Resolves the account key for CtaMayor, using the configured
                            ' connection string and the ledger book's name.
                            Dim CveSCtaContable As String = New CLS_GenericSQLInterfaseDAO(gSinfConnectionString).GetCuentaMayor(CtaMayor, BookInfoCuentaContable.Name)
                            Dim ctaSinfoeTools As New DefaultBooks.CLS_CuentaContableBAL
                            ' HelperDataTable is filled with existing accounts keyed by
                            ' CveCtaContable before AltaCuenta_Automatica runs, which receives
                            ' that same helper object.
                            ctaSinfoeTools.HelperDataTable = ctaSinfoeTools.GetCuentasContablesExt("CveCtaContable", "")


                            '@20180121 dice que existe y esta duplicado
                            ctaSinfoeTools.AltaCuenta_Automatica(
                           New CLS_BookDataset(bookname, String.Format("num_doc>0 And num_doc = {0}", Num_Doc)),
                            ctaSinfoeTools.GetCuentaInfo(CveSCtaContable), Num_Doc,
                            tblName, FieldForLargeDescrip, ByAutoAccount, CtaMayorDefault)
                            ' Reached only if AltaCuenta_Automatica returns without an exception.
                            CreateCuentaContable = True

                        End If
                    End If
                End If

            Catch ex As Exception
                ' The message and stack trace are shown, the exception goes no further, and the
                ' function returns False.
                MessageBox.Show("CreateCuentaContable: " & ex.Message & ex.StackTrace)
            End Try
        End Function


    End Class
End Namespace
