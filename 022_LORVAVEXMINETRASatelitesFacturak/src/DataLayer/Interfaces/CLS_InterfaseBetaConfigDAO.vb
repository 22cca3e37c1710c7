' Reads, creates and updates the configuration record of an import interface kept in an eBOOK book
' found by a fixed name prefix. GetConfiguration resolves the book's header table through
' CLS_MAESTRA, reads one row with a positive num_doc and maps its columns onto a
' CLS_InterfaseBetaConfigInfo, turning 1/0 flags into booleans. Insert and Update build matching
' CLS_FieldValues lists from the same object and pass them to the eBOOK insert and update
' functions under the same prefix. The Id filled from num_doc by GetConfiguration is what Update
' uses to pick the row to change.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer.Interfaces

    Public Class CLS_InterfaseBetaConfigDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' All three methods locate the book by this prefix, so changing it points reads and writes
        ''' at a different book.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "InterfaseBetaCfg"

#Region "Get"

        ''' <summary>
        ''' Returns Nothing when the table has no row with num_doc above zero, and throws when the
        ''' book itself cannot be found.
        ''' </summary>
        Public Function GetConfiguration() As CLS_InterfaseBetaConfigInfo
            Dim oInterfaseConfig As CLS_InterfaseBetaConfigInfo = Nothing

            Try

                Dim dao As CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                ' An empty result means no header table exists for the prefix, which is turned
                ' into an exception on the next line.
                Dim strEbTable As String = dao.GetHeaderTableName(m_BookNamePrefix)

                If String.IsNullOrEmpty(strEbTable) Then Throw New Exception($"No existe book {m_BookNamePrefix}. Favor de ejecutar la verificación de tablas de Facturak.")

                ' Rows with num_doc of zero or less are ignored, and only one row is read even if
                ' several qualify.
                Dim query As String = String.Format("select top 1 * from {0} where (num_doc>0);", strEbTable)
                Dim dtData As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query, ConnectionString)
                If dtData IsNot Nothing AndAlso dtData.Rows.Count > 0 Then
                    Dim dr As DataRow = dtData.Rows(0)

                    oInterfaseConfig = New CLS_InterfaseBetaConfigInfo()
                    With oInterfaseConfig
                        .Id = dr("num_doc")
                        ' A flag becomes True only when the column is non-null and equal to 1;
                        ' NULL, 0 or 2 all give False.
                        If Not IsDBNull(dr("AutoStart")) AndAlso dr("AutoStart") = 1 Then
                            .AutoStart = True
                        Else
                            .AutoStart = False
                        End If
                        If Not IsDBNull(dr("CloseWhenFinish")) AndAlso dr("CloseWhenFinish") = 1 Then
                            .CloseWhenFinish = True
                        Else
                            .CloseWhenFinish = False
                        End If
                        ' ToString on a DBNull value gives an empty string, so null text columns
                        ' come back as "" instead of Nothing.
                        .EmailForResults = dr("EmailForResults").ToString.Trim
                        .ImportPath = dr("ImportPath").ToString.Trim
                        .ProcessedPath = dr("ProcessedPath").ToString.Trim
                        ' Unlike the other flags there is no Else branch, so SendResultEmail keeps
                        ' whatever value the new object starts with when the column is not 1.
                        If Not IsDBNull(dr("SendResultEmail")) AndAlso dr("SendResultEmail") = 1 Then
                            .SendResultEmail = True
                        End If
                        If Not IsDBNull(dr("SendResultsToSuppliers")) AndAlso dr("SendResultsToSuppliers") = 1 Then
                            .SendResultsToSuppliers = True
                        Else
                            .SendResultsToSuppliers = False
                        End If
                        ' When the column is null the property is left at its initial value.
                        If Not IsDBNull(dr("OrdenarProcesadosPor")) Then .OrdenarProcesadosPor = dr("OrdenarProcesadosPor")
                        If Not IsDBNull(dr("AttachResultFile")) AndAlso dr("AttachResultFile") = 1 Then .AttachResultFile = True
                    End With
                End If
            Catch ex As Exception
                Throw ex
            End Try

            Return oInterfaseConfig
        End Function

#End Region

#Region "Insert"

        ''' <summary>
        ''' Returns the value produced by InsertinBook; a Nothing argument or any failure ends in an
        ''' exception whose message is prefixed with the class and method name.
        ''' </summary>
        Public Function Insert(InterfaseConfigInfo As CLS_InterfaseBetaConfigInfo) As Integer
            Try

                If InterfaseConfigInfo IsNot Nothing Then
                    Dim lstFieldValues As New List(Of CLS_FieldValues)

                    With InterfaseConfigInfo

                        ' Booleans are stored as 1 or 0, the same encoding GetConfiguration reads
                        ' back, where only 1 means True.
                        lstFieldValues.Add(New CLS_FieldValues("AutoStart", IIf(.AutoStart, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("CloseWhenFinish", IIf(.CloseWhenFinish, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        ' EmailForResults, ImportPath and ProcessedPath must not be Nothing,
                        ' because Trim is called on each and would throw.
                        lstFieldValues.Add(New CLS_FieldValues("EmailForResults", .EmailForResults.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                        lstFieldValues.Add(New CLS_FieldValues("ImportPath", .ImportPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                        lstFieldValues.Add(New CLS_FieldValues("ProcessedPath", .ProcessedPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                        lstFieldValues.Add(New CLS_FieldValues("SendResultEmail", IIf(.SendResultEmail, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("SendResultsToSuppliers", IIf(.SendResultsToSuppliers, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("OrdenarProcesadosPor", .OrdenarProcesadosPor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("AttachResultFile", IIf(.AttachResultFile, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))

                    End With

                    ' The field names here match the columns GetConfiguration reads, so a value
                    ' written here is read back under the same name.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, lstFieldValues, Nothing)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' The error is written to the console and rethrown as a new exception carrying
                ' only the prefixed message.
                Dim strError As String = String.Format("CLS_InterfaseBetaConfigDAO.Insert: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

#End Region

#Region "Update"

        ''' <summary>
        ''' Expects an object whose Id holds the num_doc of an existing row, as set by
        ''' GetConfiguration.
        ''' </summary>
        Public Function Update(InterfaseConfig As CLS_InterfaseBetaConfigInfo) As Integer
            Try

                If InterfaseConfig IsNot Nothing Then

                    With InterfaseConfig

                        Dim lstFieldValues As New List(Of CLS_FieldValues)
                        ' NUM_DOC is sent as a field and the same Id is also passed as the last
                        ' argument to UpdateinBook.
                        lstFieldValues.Add(New CLS_FieldValues("NUM_DOC", .Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("AutoStart", IIf(.AutoStart, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("CloseWhenFinish", IIf(.CloseWhenFinish, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("EmailForResults", .EmailForResults.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                        lstFieldValues.Add(New CLS_FieldValues("ImportPath", .ImportPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                        lstFieldValues.Add(New CLS_FieldValues("ProcessedPath", .ProcessedPath.Trim, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                        lstFieldValues.Add(New CLS_FieldValues("SendResultEmail", IIf(.SendResultEmail, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("SendResultsToSuppliers", IIf(.SendResultsToSuppliers, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("OrdenarProcesadosPor", .OrdenarProcesadosPor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))
                        lstFieldValues.Add(New CLS_FieldValues("AttachResultFile", IIf(.AttachResultFile, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType._Boolean))

                        ' Returns the value produced by UpdateinBook for the row identified by Id.
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, lstFieldValues, Nothing, .Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If

            Catch ex As Exception
                ' As in Insert, the error is logged to the console and rethrown as a new exception
                ' with a prefixed message.
                Dim strError As String = String.Format("CLS_GeneralConfigDAO.Update: {0}", ex.Message)
                Console.WriteLine(strError)
                Throw New Exception(strError)
            End Try
        End Function

#End Region

    End Class

End Namespace
