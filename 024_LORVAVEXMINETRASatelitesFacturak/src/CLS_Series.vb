' Lets the user pick series in a checklist dialog and returns the chosen rows as a table with the
' same columns as the input series table. Each series is labelled with the description of its
' voucher type, looked up in the second table.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.WinForms
Imports System.Collections.Generic

Public Class CLS_Series

    ''' <summary>
    ''' Returns an empty clone when the input has no rows or the dialog is not confirmed; it returns
    ''' Nothing when dtSeries is Nothing or an error is shown.
    ''' </summary>
    Public Shared Function SelectOneOrMoreSeries(dtSeries As DataTable, dtTipoComprobante As DataTable) As DataTable
        Dim result As DataTable = Nothing
        Try
            If dtSeries IsNot Nothing Then
                Dim dtClon As DataTable = dtSeries.Clone
                If dtSeries.Rows.Count > 0 Then
                    Using oForm As New WinForms.EA300030
                        With oForm
                            .lblTitle.Text = "SELECCION DE SERIES"
                            Dim addedRows As New List(Of DataRow)
                            For Each row As DataRow In dtSeries.Rows
                                If Not IsDBNull(row("operationtype")) Then
                                    ' Only series with a non-null operation type that matches a
                                    ' num_doc in dtTipoComprobante are listed, and addedRows grows
                                    ' in the same order as the items.
                                    Dim drSeries() As DataRow = dtTipoComprobante.Select($"{"num_doc"} = '{row("operationType")}'", "", DataViewRowState.CurrentRows)
                                    If drSeries IsNot Nothing AndAlso drSeries.Length > 0 Then
                                        .clbOptions.Items.Add($"{drSeries(0)("typedescription").ToString.Trim} - Serie: {row("series").ToString.Trim}")
                                        addedRows.Add(row)
                                    End If
                                End If
                            Next

                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                For Each index As Integer In .clbOptions.CheckedIndices
                                    ' A checked position maps to the series row that added that item.
                                    dtClon.ImportRow(addedRows(index))
                                Next
                            End If
                        End With
                    End Using
                End If
                result = dtClon
            End If
        Catch ex As Exception
            MessageBox.Show($"SelectOneOrMoreSeries: {ex.Message}")
        End Try
        Return result
    End Function

End Class
