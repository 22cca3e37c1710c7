' Reads and writes the single InterfaseBetaCfg configuration record. GetConfiguration maps the
' first header row with num_doc above zero onto a CLS_InterfaseBetaConfigInfo and returns Nothing
' when no such row exists. Insert and Update write the same columns back: booleans become 1/0
' Logic fields, text is trimmed and written as Storable fields, and OrdenarProcesadosPor is
' converted to an integer. Update also sends the record's Id as NUM_DOC and passes it to
' UpdateinBook, so the Id read by GetConfiguration is what ties a later update to the existing
' record.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.DataAccess

Namespace DataLayer.Interfaces
    Public Class CLS_InterfaseBetaConfigDAO
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Book name resolved to a header table for reading and passed to the Functions helpers for
        ''' writing.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "InterfaseBetaCfg"


        ''' <summary>
        ''' Unlike the Galbedex reader, this returns Nothing instead of an empty object when no
        ''' qualifying row exists, so callers must check for Nothing.
        ''' </summary>
        Public Function GetConfiguration() As CLS_InterfaseBetaConfigInfo
            Dim InterfaseBetaConfigInfo As CLS_InterfaseBetaConfigInfo = Nothing
            Try
                Dim bookComponents As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim header As String = bookComponents.GetHeaderTableName(m_BookNamePrefix)
                If String.IsNullOrEmpty(header) Then
                    Throw New Exception(String.Format("No existe book {0}. Favor de ejecutar la verificación de tablas de Facturak.", m_BookNamePrefix))
                End If
                ' Buscar el primer Registro...
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where (num_doc>0);", header), Me.ConnectionString)
                If dt IsNot Nothing And dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    InterfaseBetaConfigInfo = New CLS_InterfaseBetaConfigInfo
                    With InterfaseBetaConfigInfo
                        ' num_doc is kept as Id because Update needs it to target this record.
                        .Id = CInt(row.Item("num_doc"))
                        If Not IsDBNull(row.Item("AutoStart")) AndAlso row.Item("AutoStart") = 1 Then
                            .AutoStart = True
                        Else
                            .AutoStart = False
                        End If
                        If Not IsDBNull(row.Item("CloseWhenFinish")) AndAlso row.Item("CloseWhenFinish") = 1 Then
                            .CloseWhenFinish = True
                        Else
                            .CloseWhenFinish = False
                        End If
                        ' Calling ToString on a DBNull gives an empty string, so these three text
                        ' fields come back empty, not null, when the column is NULL.
                        .EmailForResults = row.Item("EmailForResults").ToString.Trim
                        .ImportPath = row.Item("ImportPath").ToString.Trim
                        .ProcessedPath = CStr(row.Item("ProcessedPath").ToString.Trim)
                        ' Only the True case is assigned here. On a NULL or non-1 value, the
                        ' property keeps whatever the new instance starts with.
                        If Not IsDBNull(row.Item("SendResultEmail")) AndAlso row.Item("SendResultEmail") = 1 Then
                            .SendResultEmail = True
                        End If
                        If Not IsDBNull(row.Item("SendResultsToSuppliers")) AndAlso row.Item("SendResultsToSuppliers") = 1 Then
                            .SendResultsToSuppliers = True
                        Else
                            .SendResultsToSuppliers = False
                        End If
                        ' A NULL leaves the property at the new instance's value.
                        If Not IsDBNull(row.Item("OrdenarProcesadosPor")) Then
                            .OrdenarProcesadosPor = CInt(row.Item("OrdenarProcesadosPor"))
                        End If
                        If Not IsDBNull(row.Item("AttachResultFile")) AndAlso row.Item("AttachResultFile") = 1 Then
                            .AttachResultFile = True
                        End If

                    End With
                End If
                Return InterfaseBetaConfigInfo

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' All three string properties must be non-null, because Trim is called on each of them. A
        ''' Nothing argument or a null string ends in the wrapped exception thrown below.
        ''' </summary>
        Public Function Insert(ByVal InterfaseConfigInfo As CLS_InterfaseBetaConfigInfo) As Integer
            Try
                If InterfaseConfigInfo IsNot Nothing Then
                    Dim RightValues As New List(Of CLS_FieldValues)
                    With InterfaseConfigInfo
                        ' IIf returns Object, so the flag goes out as the integer 1 or 0 to match
                        ' how GetConfiguration tests it with "= 1".
                        RightValues.Add(New CLS_FieldValues("AutoStart", IIf(.AutoStart, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("CloseWhenFinish", IIf(.CloseWhenFinish, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("EmailForResults", .EmailForResults.Trim, FieldType.Storable))
                        RightValues.Add(New CLS_FieldValues("ImportPath", .ImportPath.Trim, FieldType.Storable))
                        RightValues.Add(New CLS_FieldValues("ProcessedPath", .ProcessedPath.Trim, FieldType.Storable))
                        RightValues.Add(New CLS_FieldValues("SendResultEmail", IIf(.SendResultEmail, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("SendResultsToSuppliers", IIf(.SendResultsToSuppliers, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("OrdenarProcesadosPor", CInt(.OrdenarProcesadosPor), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("AttachResultFile", IIf(.AttachResultFile, 1, 0), FieldType.Logic))
                    End With
                    ' The result of InsertinBook is passed through unchanged as this method's
                    ' return value.
                    Return Functions.InsertinBook(m_BookNamePrefix, RightValues, Nothing)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim MessageError As String = String.Format("CLS_InterfaseBetaConfigDAO.Insert: {0}", ex.Message)
                Console.WriteLine(MessageError)
                Throw New Exception(MessageError)
            End Try
        End Function

        ''' <summary>
        ''' Writes the same column set as Insert, plus NUM_DOC. The target record is chosen by the
        ''' Id passed to UpdateinBook, so an object not obtained from GetConfiguration needs its Id
        ''' set first.
        ''' </summary>
        Public Function Update(ByVal InterfaseConfig As CLS_InterfaseBetaConfigInfo) As Integer
            Try
                If InterfaseConfig IsNot Nothing Then
                    With InterfaseConfig
                        Dim RightValues As New List(Of CLS_FieldValues)
                        ' NUM_DOC is included in the field list in addition to being given as the
                        ' record key.
                        RightValues.Add(New CLS_FieldValues("NUM_DOC", .Id, FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("AutoStart", IIf(.AutoStart, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("CloseWhenFinish", IIf(.CloseWhenFinish, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("EmailForResults", .EmailForResults.Trim, FieldType.Storable))
                        RightValues.Add(New CLS_FieldValues("ImportPath", .ImportPath.Trim, FieldType.Storable))
                        RightValues.Add(New CLS_FieldValues("ProcessedPath", .ProcessedPath.Trim, FieldType.Storable))
                        RightValues.Add(New CLS_FieldValues("SendResultEmail", IIf(.SendResultEmail, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("SendResultsToSuppliers", IIf(.SendResultsToSuppliers, 1, 0), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("OrdenarProcesadosPor", CInt(.OrdenarProcesadosPor), FieldType.Logic))
                        RightValues.Add(New CLS_FieldValues("AttachResultFile", IIf(.AttachResultFile, 1, 0), FieldType.Logic))
                        ' Returning from inside the With block is fine; the With only shortens
                        ' access to the argument.
                        Return Functions.UpdateinBook(m_BookNamePrefix, RightValues, Nothing, .Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch ex As Exception
                Dim MessageError As String = String.Format("CLS_GeneralConfigDAO.Update: {0}", ex.Message)
                Console.WriteLine(MessageError)
                Throw New Exception(MessageError)
            End Try
        End Function

    End Class
End Namespace
