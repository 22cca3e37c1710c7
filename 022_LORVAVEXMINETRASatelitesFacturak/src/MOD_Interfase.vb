' Keeps an in-memory DataTable log of processing progress per input file or per invoice operation.
' InitMessageLogTable must run first, because every other member uses dtMENSAJES. The
' SetNewMensaje overloads add rows and update them by the value in the Archivo column. Paso picks
' the field to set: 0 creates, 1 Guardado, 2 CFD, 3 Impreso, 888 only the message, 999 error. The
' overload for an operation returns its row, so callers can pass that row to the DataRow overload
' and skip the search. Each SetNewMensaje overload swallows any exception.
Option Explicit On
Option Strict On

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Module MOD_Interfase
    ''' <summary>
    ''' Stays Nothing until InitMessageLogTable runs. It is shared by every caller in the process.
    ''' </summary>
    Public dtMENSAJES As DataTable

    ''' <summary>
    ''' Builds a new table on each call and replaces any earlier one, so its rows are dropped. Code
    ''' that still holds the old table keeps seeing the old rows.
    ''' </summary>
    Public Sub InitMessageLogTable()
        dtMENSAJES = New DataTable("Log")
        Dim column As DataColumn
        column = New DataColumn("ID", GetType(Integer))
        ' With the default seed 0 and step 1, rows that don't set ID get 0, 1, 2 and so on. Rows
        ' that assign ID explicitly keep the value they assign.
        column.AutoIncrement = True
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("Proceso", GetType(String))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("Archivo", GetType(String))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("Fecha", GetType(String))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("Rfc", GetType(String))
        dtMENSAJES.Columns.Add(column)

        ' The flags Guardado, CFD and Impreso match Paso 1, 2 and 3 in the update overloads. Error
        ' is written only by Paso 999, and by Paso 888 in the file overload.
        column = New DataColumn("Guardado", GetType(Boolean))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("CFD", GetType(Boolean))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("Impreso", GetType(Boolean))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("Error", GetType(Boolean))
        dtMENSAJES.Columns.Add(column)


        column = New DataColumn("NoDeControl", GetType(String))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("NoDeOrden", GetType(String))
        dtMENSAJES.Columns.Add(column)

        column = New DataColumn("NoDeRemision", GetType(String))
        dtMENSAJES.Columns.Add(column)

    End Sub

    ''' <summary>
    ''' Adds a free-text row with only Proceso filled. It has no Archivo value, so the lookups by
    ''' Archivo never match it.
    ''' </summary>
    Public Function SetNewMensaje(Mensaje As String) As Integer

        Try
            Dim row As DataRow = dtMENSAJES.NewRow()
            row("Proceso") = Mensaje
            dtMENSAJES.Rows.Add(row)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Steps other than 0 find the row by the trimmed file name and change only the first match. If
    ''' no row matches, they do nothing.
    ''' </summary>
    Public Function SetNewMensaje(FileInfo As CLS_FileInfo, Paso As Integer, Status As Boolean, Optional Mensaje As String = "") As Integer
        Try
            Select Case Paso
                Case 0   'New Row
                    ' Doubling single quotes keeps the filter literal valid. For example,
                    ' O'Brien.xml becomes archivo='O''Brien.xml'. The column is declared as
                    ' Archivo, and DataTable resolves the lowercase name without regard to case.
                    Dim rows As DataRow() = dtMENSAJES.Select("archivo='" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    ' A row is created only if this file has none yet. Repeating step 0 for the
                    ' same file leaves the existing row unchanged.
                    If rows Is Nothing Or rows.Length = 0 Then

                        Dim row As DataRow = dtMENSAJES.NewRow()
                        row("ID") = 0
                        row("Proceso") = Mensaje
                        row("archivo") = FileInfo.FileName.Trim
                        row("Fecha") = FileInfo.Fecha
                        ' A new row starts with the same Status in all three step flags. The later
                        ' steps then overwrite them one at a time.
                        row("Guardado") = Status
                        row("CFD") = Status
                        row("Impreso") = Status
                        dtMENSAJES.Rows.Add(row)
                    End If

                Case 1
                    Dim rows As DataRow() = dtMENSAJES.Select("archivo='" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        Dim row As DataRow = rows(0)
                        row("Proceso") = Mensaje
                        row("Guardado") = Status
                    End If
                Case 2
                    Dim rows As DataRow() = dtMENSAJES.Select("archivo='" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        Dim row As DataRow = rows(0)
                        row("Proceso") = Mensaje
                        row("CFD") = Status
                    End If
                Case 3
                    Dim rows As DataRow() = dtMENSAJES.Select("archivo='" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        Dim row As DataRow = rows(0)
                        row("Proceso") = Mensaje
                        row("Impreso") = Status
                    End If

                ' Status is ignored here. The message is replaced and the row's Error flag is
                ' reset to False.
                Case 888
                    Dim rows As DataRow() = dtMENSAJES.Select("archivo='" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        Dim row As DataRow = rows(0)
                        row("Proceso") = Mensaje
                        row("Error") = False
                    End If

                ' The message gets an "Error: " prefix, and Status sets the Error flag.
                Case 999
                    Dim rows As DataRow() = dtMENSAJES.Select("archivo='" & FileInfo.FileName.Trim.Replace("'", "''") & "'")
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        Dim row As DataRow = rows(0)
                        row("Proceso") = String.Format("Error: {0}", Mensaje)
                        row("Error") = Status
                    End If
            End Select
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Clears the log only when it holds more than 2500 rows and then returns True. When the table
    ''' is missing or has 2500 rows or fewer, the function ends without Return and gives the Boolean
    ''' default, False.
    ''' </summary>
    Public Function ClearMessageTable() As Boolean
        If dtMENSAJES IsNot Nothing Then
            If dtMENSAJES.Rows.Count > 2500 Then
                dtMENSAJES.Rows.Clear()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' The key stored in Archivo is "Serie - NumeroControl" with the control number trimmed. For
    ''' example, Serie A with NumeroControl " 123 " gives "A - 123".
    ''' </summary>
    Public Function SetNewMensaje(GenericSQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo, Paso As Integer, Status As Boolean, Optional Mensaje As String = "") As DataRow
        Dim row As DataRow = Nothing
        Try
            Select Case Paso
                ' Unlike the file overload, step 0 here adds a row on every call, so the same
                ' operation can appear more than once. Later lookups update only the first of
                ' those rows.
                Case 0   'New Row
                    row = dtMENSAJES.NewRow()
                    row("ID") = 0
                    row("Proceso") = Mensaje
                    row("archivo") = String.Format("{0} - {1}", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim)
                    row("Fecha") = GenericSQLOperationInfo.FechaFactura
                    row("Rfc") = GenericSQLOperationInfo.RfcEmisor
                    row("Guardado") = Status
                    row("CFD") = Status
                    row("Impreso") = Status
                    ' NoDeControl stores the untrimmed control number, while the Archivo key uses
                    ' the trimmed one.
                    row("NoDeControl") = GenericSQLOperationInfo.NumeroControl
                    row("NoDeOrden") = GenericSQLOperationInfo.NumeroOrden
                    row("NoDeRemision") = GenericSQLOperationInfo.NumeroRemision
                    dtMENSAJES.Rows.Add(row)

                Case 1
                    ' The key is rebuilt the same way as in step 0. Only the control number has
                    ' its quotes doubled for the filter.
                    Dim rows As DataRow() = dtMENSAJES.Select(String.Format("archivo='{0} - {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim.Replace("'", "''")))
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        row = rows(0)
                        row("Proceso") = Mensaje
                        row("Guardado") = Status
                    End If
                Case 2
                    Dim rows As DataRow() = dtMENSAJES.Select(String.Format("archivo='{0} - {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim.Replace("'", "''")))
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        row = rows(0)
                        row("Proceso") = Mensaje
                        row("CFD") = Status
                    End If
                Case 3
                    Dim rows As DataRow() = dtMENSAJES.Select(String.Format("archivo='{0} - {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim.Replace("'", "''")))
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        row = rows(0)
                        row("Proceso") = Mensaje
                        row("Impreso") = Status
                    End If

                Case 888
                    Dim rows As DataRow() = dtMENSAJES.Select(String.Format("archivo='{0} - {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim.Replace("'", "''")))
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        row = rows(0)
                        ' Unlike the file overload, step 888 here changes only the message and
                        ' leaves Error as it is.
                        row("Proceso") = Mensaje
                    End If

                Case 999
                    Dim rows As DataRow() = dtMENSAJES.Select(String.Format("archivo='{0} - {1}'", GenericSQLOperationInfo.Serie.Serie, GenericSQLOperationInfo.NumeroControl.Trim.Replace("'", "''")))
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        row = rows(0)
                        row("Proceso") = String.Format("Error: {0}", Mensaje)
                        row("Error") = Status
                    End If
            End Select
        Catch ex As Exception

        End Try
        ' Returns the new row for step 0 or the matched row otherwise. It is Nothing when no row
        ' matched or Paso has no case.
        Return row
    End Function

    ''' <summary>
    ''' Updates a row the caller already holds, such as the one returned by the operation overload,
    ''' without searching the table. Paso 0, or any unlisted value, and a Nothing row both leave it
    ''' unchanged.
    ''' </summary>
    Public Function SetNewMensaje(Row As DataRow, Paso As Integer, Status As Boolean, Optional Mensaje As String = "") As Integer
        Try
            If Row IsNot Nothing Then
                Select Case Paso
                    Case 1
                        Row("Proceso") = Mensaje
                        Row("Guardado") = Status
                    Case 2
                        Row("Proceso") = Mensaje
                        Row("CFD") = Status
                    Case 3
                        Row("Proceso") = Mensaje
                        Row("Impreso") = Status
                    ' Only the message changes. Status is not used for this step.
                    Case 888
                        Row("Proceso") = Mensaje
                    Case 999
                        Row("Proceso") = String.Format("Error: {0}", Mensaje)
                        Row("Error") = Status
                End Select
            End If
        Catch ex As Exception

        End Try

    End Function
End Module
