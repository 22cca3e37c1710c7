' Overwrites each detail line's transferred tax factor type from the TipoFactorProducto catalog,
' matched by product key, when that book exists and returns rows. Only the first catalog row with
' the same ClaveProdServ is used. Its TipoImpuesto picks the target: 02 sets TipoIVATrasladado, 03
' sets TipoIEPSTrasladado, and any other code changes nothing. Option Strict Off is what lets the
' integer factor be assigned to a String variable below.
Option Strict Off
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Data.SqlClient

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        Private Sub ValidClavProdAndTipFactor(m_OperationInfo As CLS_InterfaseGenericOperationInfo)
            Try
                Dim objCat As New DataLayer.CLS_TipoFactorProducto_DAL
                Dim book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

                Dim dtClavProdAndTipFactor As DataTable = Nothing

                ' If the book is missing, the table stays Nothing and the method returns without
                ' touching any line.
                If book.ChkifBookExists("TipoFactorProducto") Then dtClavProdAndTipFactor = objCat.ValidClavProdAndTipFactor()

                If dtClavProdAndTipFactor IsNot Nothing AndAlso dtClavProdAndTipFactor.Rows.Count > 0 Then

                    For Each item In m_OperationInfo.Detalle

                        Dim drTFP = dtClavProdAndTipFactor.Select($"ClaveProdServ='{item.ClaveProdServ}'")

                        If drTFP.Length > 0 Then
                            'si hay registros

                            If drTFP(0)("TipoImpuesto") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(drTFP(0)("TipoImpuesto").ToString()) Then
                                'y que tipo impuesto no sea nulo para saber que tipo de factor aplica
                                Dim TipoFactor = ""
                                Dim iTipoFactor As Integer

                                If drTFP(0)("TipoFactor") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(drTFP(0)("TipoFactor").ToString()) Then
                                    If IsNumeric(drTFP(0)("TipoFactor").ToString().Trim()) Then
                                        iTipoFactor = Convert.ToInt32(drTFP(0)("TipoFactor").ToString().Trim())

                                        ' Only a numeric TipoFactor from 1 to 3 is kept, as its
                                        ' string form. A value such as 7, text or a blank leaves
                                        ' TipoFactor empty, and that empty string is still written
                                        ' to the chosen field. For example, " 2 " trims to 2 and
                                        ' is written as "2".
                                        If iTipoFactor >= 1 AndAlso iTipoFactor <= 3 Then TipoFactor = iTipoFactor
                                    End If
                                End If

                                Select Case drTFP(0)("TipoImpuesto").ToString()
                                    Case "02"
                                        item.TipoIVATrasladado = TipoFactor
                                    Case "03"
                                        item.TipoIEPSTrasladado = TipoFactor
                                End Select

                            End If

                        End If

                    Next

                End If

            Catch ex As Exception
                ' Only the message is carried into the rethrown exception.
                Throw New Exception(ex.Message)
            End Try
        End Sub

    End Class
End Namespace
