' Creates an accounting account for a client or product record that has none yet. It loads the
' eCuentaContable book and the client or product book, then reads the header row of the given
' document. If that row's CveCtaContable is blank, it reads the parent account keys from document
' 1 of eConfigGral and resolves the parent account through CLS_GenericSQLInterfaseDAO. It then
' passes a dataset filtered to that document to CLS_CuentaContableBAL.AltaCuenta_Automatica.
' Errors are shown in a message box and reported as False.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfases
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase.Base
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase
        ''' <summary>
        ''' Esta función crea las nuevas cuentas contables y las inserta en eCtaContable
        ''' </summary>
        ''' <param name="TipoAlta">Tipo de Alta C - Cliente, P - Producto</param>
        Public Function CreateCuentaContable(TipoAlta As String, Num_Doc As Integer) As Boolean
            ' Every exception, including the one thrown for a missing configuration document, is
            ' caught here and shown, so callers only ever see False.
            Try
                'Recupera el Book de eCuentaContable
                Dim _bookeCtaContable As CLS_BookInfo = New CLS_Book().GetBook("eCuentaContable")
                If _bookeCtaContable Is Nothing Then Return False
                Dim TipoAltaResp As String = ""
                Dim nameBook As String = ""
                ' TipoAlta selects both the source book and the label used in the error message; a
                ' value other than "C" or "P" matches neither branch.
                If TipoAlta = "C" Then
                    TipoAltaResp = "Cliente"
                    nameBook = "eClient"
                End If
                If TipoAlta = "P" Then
                    TipoAltaResp = "Producto"
                    nameBook = "eProduct"
                End If
                Dim _bookDocumentInfo As CLS_BookInfo = New CLS_Book().GetBook(nameBook)
                If _bookDocumentInfo Is Nothing Then
                    Windows.Forms.MessageBox.Show("No existe el Book de " & TipoAltaResp)
                    Return False
                End If
                Dim cdoc As CLS_Book_Document
                cdoc = New CLS_Book_Document(_bookDocumentInfo)
                cdoc.SetNumDocto(Num_Doc)
                ' A document number with no header row falls through to Return False without
                ' showing a message.
                If cdoc.dtEnc.Rows.Count > 0 Then
                    Dim CveCtaContOrig As String = cdoc.dtEnc.Rows(0)("CveCtaContable").ToString.Trim
                    'Moditifcacion para insertar cuenta contable.. 13 Feb 2017
                    Dim NewCveCta As String = ""
                    ' Only records without an account get one, so a record that already has a key
                    ' also returns False, just like a failure.
                    If CveCtaContOrig = "" Then
                        Dim cdocConfig As CLS_Book_Document
                        cdocConfig = New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))
                        cdocConfig.SetNumDocto(1)

                        If cdocConfig Is Nothing OrElse cdocConfig.dtEnc.Rows.Count = 0 Then Throw New Exception("No encontré el documento [1] en el book eConfigGeral")

                        ' Both parent keys are read for either record type, so both columns must
                        ' exist; a null value is read as empty.
                        Dim ctamayorclientes As String = cdocConfig.dtEnc.Rows(0)("CveCtaMayorClientes").ToString
                        Dim ctamayorproductos As String = cdocConfig.dtEnc.Rows(0)("CveCtaMayorProdcts").ToString

                        Dim cveMayor As String = ""
                        Dim CampoDescrip As String = ""
                        Dim CampoDescripLarga As String = ""
                        ' Lastnivel stays "N" unless the record is a client, which switches it to
                        ' "C".
                        Dim Lastnivel As String = "N"

                        If cdocConfig.dtEnc IsNot Nothing Then
                            Dim CtaContaBAN_CTE_DSCT As String = ""
                            If TipoAlta = "C" Then
                                cveMayor = ctamayorclientes
                                CampoDescrip = "NombreComercial"
                                CampoDescripLarga = "RazonSocial"
                                Lastnivel = "C"
                                ' This key is passed unchanged as the last argument of
                                ' AltaCuenta_Automatica: "105.01" for clients and "401.01" for
                                ' products.
                                CtaContaBAN_CTE_DSCT = "105.01"
                            End If
                            If TipoAlta = "P" Then
                                cveMayor = ctamayorproductos
                                CampoDescrip = "Descripcion"
                                CampoDescripLarga = "DescripcionLarga"
                                Lastnivel = "N"
                                CtaContaBAN_CTE_DSCT = "401.01"
                            End If


                            Dim UtileriaIntegracionController As CLS_GenericSQLInterfaseDAO

                            UtileriaIntegracionController = New CLS_GenericSQLInterfaseDAO
                            Dim cveMayor_ As String

                            ' The configured parent key is resolved against the account book's
                            ' name, and the result is what GetCuentaInfo looks up below.
                            cveMayor_ = UtileriaIntegracionController.GetCuentaMayor(cveMayor, _bookeCtaContable.Name)
                            Dim CtaCont As New CLS_CuentaContableBAL
                            ' The helper table is filled on this instance first, so it is already
                            ' set when AltaCuenta_Automatica runs on the same object.
                            CtaCont.HelperDataTable = CtaCont.GetCuentasContablesExt("CveCtaContable", "")
                            ' For example, Num_Doc 25 gives the filter "num_doc>0 And num_doc =
                            ' 25", so a zero or negative number selects no rows.
                            Dim BookDs As New CLS_BookDataset(nameBook, String.Format("num_doc>0 And num_doc = {0}", Num_Doc))

                            CtaCont.AltaCuenta_Automatica(BookDs, CtaCont.GetCuentaInfo(cveMayor_), Num_Doc, CampoDescrip, CampoDescripLarga, Lastnivel, CtaContaBAN_CTE_DSCT)
                            ' True only means the creation call finished without throwing.
                            Return True
                        End If
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show("CreateCuentaContable: " & ex.Message)
            End Try
            ' Reached when the document is missing, already has an account, or an exception was
            ' caught.
            Return False
        End Function
    End Class
End Namespace
