' Reads and writes one goods record of the eMercancia book. GetEntityObject resolves the book's
' header table, fetches the row by its NUM_DOC and hands it to GetEntityHeader, which copies the
' columns into a CLS_eMercancia_Info and its DetalleMercancia detail. Insert and Update go the
' other way: GetHeaderFieldValues flattens the entity into typed field values, and the shared book
' functions store them. Every call uses the ConnectionString property, which the constructor fills
' from the global configuration when one is set. Each public method rewraps failures with its own
' name in front of the message.
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer
    ''' <summary>Data layer of the goods catalogue (book eMercancia), written like CLS_eOperador_DAL.</summary>
    Public Class CLS_eMercancia_DAL
        ''' <summary>
        ''' The book key, used both to look up the header table name and by the shared insert and
        ''' update functions.
        ''' </summary>
        Public Const BookName As String = "eMercancia"
        Public Property ConnectionString As String

        ''' <summary>
        ''' If the global configuration is missing or its connection string is empty,
        ''' ConnectionString stays Nothing, and the caller must set it before any query.
        ''' </summary>
        Sub New()
            If LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_eMercancia_Info
            Try
                ' The header table is named by the master catalogue, so it is read on every call
                ' before the select is built.
                Dim HeaderTable As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                If String.IsNullOrWhiteSpace(HeaderTable) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                Dim dt As New DataTable
                ' NUM_DOC > 0 means an Id of 0 or below finds no row and the method returns
                ' Nothing.
                Using da As New SqlClient.SqlDataAdapter(String.Format("select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = @Id", HeaderTable), ConnectionString)
                    da.SelectCommand.Parameters.AddWithValue("@Id", Id)
                    da.Fill(dt)
                End Using
                ' A missing record gives Nothing, not an exception.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Return GetEntityHeader(dt.Rows(0))
                Return Nothing
            Catch ex As Exception
                ' Messages nest, so a failure inside GetEntityHeader reaches the caller as
                ' "GetEntityObject: GetEntityHeader: ...".
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_eMercancia_Info
            Try
                If Row Is Nothing Then Return Nothing
                ' DetalleMercancia is created up front, so the nested With below can assign to it
                ' even when no detail columns are present.
                Dim result As New CLS_eMercancia_Info With {.DetalleMercancia = New CLS_eMercancia_Info.CLS_DetalleMercancia_Info}
                ' F returns Nothing both for a column the row's table lacks and for a DBNull
                ' value, so a partial select does not throw.
                Dim F = Function(name As String) If(Row.Table.Columns.Contains(name) AndAlso Not IsDBNull(Row(name)), Row(name), Nothing)
                With result
                    ' Id, MaterialPeligroso and the four numeric details are assigned only when a
                    ' value is present; the other properties receive Nothing for an absent column.
                    If F("NUM_DOC") IsNot Nothing Then .Id = F("NUM_DOC")
                    .Clave = F(CLS_eMercancia_Info.FieldName.Clave)
                    .BienesTransportados = F(CLS_eMercancia_Info.FieldName.BienesTransportados)
                    .ClaveSTCC = F(CLS_eMercancia_Info.FieldName.ClaveSTCC)
                    .Descripcion = F(CLS_eMercancia_Info.FieldName.Descripcion)
                    .ClaveUnidad = F(CLS_eMercancia_Info.FieldName.ClaveUnidad)
                    .Unidad = F(CLS_eMercancia_Info.FieldName.Unidad)
                    If F(CLS_eMercancia_Info.FieldName.MaterialPeligroso) IsNot Nothing Then .MaterialPeligroso = F(CLS_eMercancia_Info.FieldName.MaterialPeligroso)
                    .CveMaterialPeligroso = F(CLS_eMercancia_Info.FieldName.CveMaterialPeligroso)
                    .Embalaje = F(CLS_eMercancia_Info.FieldName.Embalaje)
                    .DescripcionEmbalaje = F(CLS_eMercancia_Info.FieldName.DescripcionEmbalaje)
                    .Moneda = F(CLS_eMercancia_Info.FieldName.Moneda)
                    With .DetalleMercancia
                        .UnidadPeso = F(CLS_eMercancia_Info.FieldName.DetUnidadPeso)
                        If F(CLS_eMercancia_Info.FieldName.DetPesoBruto) IsNot Nothing Then .PesoBruto = F(CLS_eMercancia_Info.FieldName.DetPesoBruto)
                        If F(CLS_eMercancia_Info.FieldName.DetPesoNeto) IsNot Nothing Then .PesoNeto = F(CLS_eMercancia_Info.FieldName.DetPesoNeto)
                        If F(CLS_eMercancia_Info.FieldName.DetPesoTara) IsNot Nothing Then .PesoTara = F(CLS_eMercancia_Info.FieldName.DetPesoTara)
                        If F(CLS_eMercancia_Info.FieldName.DetNumPiezas) IsNot Nothing Then .NumPiezas = F(CLS_eMercancia_Info.FieldName.DetNumPiezas)
                    End With
                End With
                Return result
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The weight detail travels inside the header field list built by GetHeaderFieldValues, so
        ''' it is stored with the header rather than as separate rows.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_eMercancia_Info) As Integer
            Try
                Return Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("Insert: {0}", ex.Message))
            End Try
        End Function

        Public Function Update(ByVal EntityObject As CLS_eMercancia_Info) As Integer
            Try
                ' EntityObject.Id, filled from NUM_DOC by GetEntityHeader, selects the record to
                ' update.
                Return Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("Update: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds one field value per column, using the same FieldName names that GetEntityHeader
        ''' reads back, each tagged with the FieldType the book functions use for that column.
        ''' </summary>
        Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_eMercancia_Info) As List(Of CLS_FieldValues)
            Dim Fields As New List(Of CLS_FieldValues)
            With EntityObject
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.Clave, .Clave, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.BienesTransportados, .BienesTransportados, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.ClaveSTCC, .ClaveSTCC, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.Descripcion, .Descripcion, FieldType.String))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.ClaveUnidad, .ClaveUnidad, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.Unidad, .Unidad, FieldType.String))
                ' The flag and the numeric details go in as text through CStr; for example, a set
                ' flag becomes "True".
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.MaterialPeligroso, CStr(.MaterialPeligroso), FieldType.Boolean))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.CveMaterialPeligroso, .CveMaterialPeligroso, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.Embalaje, .Embalaje, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.DescripcionEmbalaje, .DescripcionEmbalaje, FieldType.String))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.Moneda, .Moneda, FieldType.Text))
                ' A missing detail is replaced by an empty one, so the detail columns are still
                ' written, with that instance's default values.
                Dim det = If(.DetalleMercancia, New CLS_eMercancia_Info.CLS_DetalleMercancia_Info)
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.DetUnidadPeso, det.UnidadPeso, FieldType.Text))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.DetPesoBruto, CStr(det.PesoBruto), FieldType.Numero))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.DetPesoNeto, CStr(det.PesoNeto), FieldType.Numero))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.DetPesoTara, CStr(det.PesoTara), FieldType.Numero))
                Fields.Add(New CLS_FieldValues(CLS_eMercancia_Info.FieldName.DetNumPiezas, CStr(det.NumPiezas), FieldType.Numero))
            End With
            Return Fields
        End Function
    End Class
End Namespace
