' Reads and writes a maritime transport record that is stored as one header row plus container
' detail rows, with both tables found through a book name resolved by CLS_MAESTRA. GetEntityObject
' resolves the two table names and loads one header row by NUM_DOC, mapping it with
' GetEntityHeader. It then loads every detail row with the same NUM_DOC, maps each with
' GetEntityDetail, and collects them into Contenedores. Insert and Update work the other way:
' GetHeaderFieldValues and GetDetailFieldValues flatten the entity into named, typed field lists,
' which Functions.InsertinBook or UpdateinBook write under the same book name. Each public method
' rethrows failures as a new Exception whose message is prefixed with the method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

Imports LORVAVEX.EVRERA.DataAccess
Imports MinetraLogic
Imports LORVAVEX.EVRERA.GLOBAL

Imports EDICartaPorteCore.SharedComponents.XMLTools
Imports CartaPorteCore.EntityObjects

Namespace DataLayer

Public Class CLS_CartaPorteTransporteMaritimo_DAL

    ''' <summary>
    ''' Book key used both to look up the header and detail table names and to tell the Functions
    ''' helpers which book to write.
    ''' </summary>
    Private Const m_BookName As String = "CartaPorteTransporteMaritimo"

    Public Property ConnectionString As String

    ''' <summary>
    ''' Every method reads Me.BookName rather than the constant, so a derived class that overrides
    ''' this sends all lookups, reads and writes to another book.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property

    Public Sub New()
        ' The value is copied only when CONFIG exists and holds a non-empty string. Otherwise
        ' ConnectionString stays Nothing and must be set before any call, because every query and
        ' write passes it on.
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then Me.ConnectionString = CONFIG.SystemConnectionString
    End Sub

    Public Function GetEntityObject(Id As Integer) As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info
        Try
            ' The lookup object gets the same connection string, so table names are resolved in
            ' the database that is later queried.
            Dim mMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeaderTableName As String = mMaestra.GetHeaderTableName(Me.BookName)
            Dim DetailTableName As String = mMaestra.GetDetailTableName(Me.BookName)
            ' Both names are checked before any SQL is built, so a book with no configured tables
            ' fails with its name in the message.
            If String.IsNullOrWhiteSpace(HeaderTableName) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", Me.BookName))
            If String.IsNullOrWhiteSpace(DetailTableName) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", Me.BookName))

            ' The NUM_DOC > 0 filter means an Id of 0 or below always yields no row and so returns
            ' Nothing. For example, Id = 0 gives an empty table, and the method returns at the
            ' final line.
            Dim SqlCmd As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTableName, Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlCmd, Me.ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim o = GetEntityHeader(dt.Rows(0))
                ' Detail rows are matched by the Id read back from the header's NUM_DOC, which
                ' equals the requested Id because the header query filtered on it.
                SqlCmd = String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", DetailTableName, o.Id)
                dt = SqlHelper.ExecuteDatatable(SqlCmd, Me.ConnectionString)
                ' Contenedores is assigned only when detail rows exist. A header with no
                ' containers keeps whatever value the entity starts with.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    o.Contenedores = New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)
                    For Each dc As DataRow In dt.Rows
                        o.Contenedores.Add(GetEntityDetail(dc))
                    Next
                End If
                Return o
            End If
            ' A missing header returns Nothing rather than throwing, so callers must test the
            ' result.
            Return Nothing
        Catch ex As Exception
            ' Only the message is carried into the new exception. A nested failure therefore reads
            ' like "GetEntityObject: GetEntityHeader: ...".
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Each column is read by name, so a row lacking any of these columns raises an error that is
    ''' rewrapped here. A DBNull value leaves the property at its default. Values arrive as Object,
    ''' so a value the property type cannot take raises a conversion error.
    ''' </summary>
    Public Function GetEntityHeader(Row As DataRow) As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info
        Try
            If Row Is Nothing Then Return Nothing
            Dim o = New CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info
            With o
                ' NUM_DOC becomes Id, which Update later passes as the record key and
                ' GetEntityObject uses to fetch the detail rows.
                If Not IsDBNull(Row.Item("NUM_DOC")) Then .Id = Row.Item("NUM_DOC")
                If Not IsDBNull(Row.Item("OperacionBookId")) Then .OperacionBookId = Row.Item("OperacionBookId")
                If Not IsDBNull(Row.Item("OperacionId")) Then .OperacionId = Row.Item("OperacionId")
                If Not IsDBNull(Row.Item("CartaPorteId")) Then .CartaPorteId = Row.Item("CartaPorteId")
                If Not IsDBNull(Row.Item("PermisoSCT")) Then .PermisoSCT = Row.Item("PermisoSCT")
                If Not IsDBNull(Row.Item("NumPermisoSCT")) Then .NumPermisoSCT = Row.Item("NumPermisoSCT")
                If Not IsDBNull(Row.Item("NombreAseguradora")) Then .NombreAseguradora = Row.Item("NombreAseguradora")
                If Not IsDBNull(Row.Item("NumPolizaSeguro")) Then .NumPolizaSeguro = Row.Item("NumPolizaSeguro")
                If Not IsDBNull(Row.Item("TipoEmbarcacion")) Then .TipoEmbarcacion = Row.Item("TipoEmbarcacion")
                If Not IsDBNull(Row.Item("Matricula")) Then .Matricula = Row.Item("Matricula")
                If Not IsDBNull(Row.Item("NumeroOMI")) Then .NumeroOMI = Row.Item("NumeroOMI")
                If Not IsDBNull(Row.Item("AnioEmbarcacion")) Then .AnioEmbarcacion = Row.Item("AnioEmbarcacion")
                If Not IsDBNull(Row.Item("NombreEmbarcacion")) Then .NombreEmbarcacion = Row.Item("NombreEmbarcacion")
                If Not IsDBNull(Row.Item("NacionalidadEmbarcacion")) Then .NacionalidadEmbarcacion = Row.Item("NacionalidadEmbarcacion")
                If Not IsDBNull(Row.Item("UnidadesArqueoBruto")) Then .UnidadesArqueoBruto = Row.Item("UnidadesArqueoBruto")
                If Not IsDBNull(Row.Item("TipoCarga")) Then .TipoCarga = Row.Item("TipoCarga")
                If Not IsDBNull(Row.Item("NumeroCertificadoITC")) Then .NumeroCertificadoITC = Row.Item("NumeroCertificadoITC")
                If Not IsDBNull(Row.Item("Eslora")) Then .Eslora = Row.Item("Eslora")
                If Not IsDBNull(Row.Item("Manga")) Then .Manga = Row.Item("Manga")
                If Not IsDBNull(Row.Item("Calado")) Then .Calado = Row.Item("Calado")
                If Not IsDBNull(Row.Item("LineaNaviera")) Then .LineaNaviera = Row.Item("LineaNaviera")
                If Not IsDBNull(Row.Item("NombreAgenteNaviero")) Then .NombreAgenteNaviero = Row.Item("NombreAgenteNaviero")
                If Not IsDBNull(Row.Item("NumAutorizacionNaviero")) Then .NumAutorizacionNaviero = Row.Item("NumAutorizacionNaviero")
                If Not IsDBNull(Row.Item("NumViaje")) Then .NumViaje = Row.Item("NumViaje")
                If Not IsDBNull(Row.Item("NumConocimientoEmbarque")) Then .NumConocimientoEmbarque = Row.Item("NumConocimientoEmbarque")
                If Not IsDBNull(Row.Item("ComprobanteId")) Then .ComprobanteId = Row.Item("ComprobanteId")
            End With
            Return o
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one detail row into a container. The idDet column becomes the container Id, and a
    ''' DBNull column leaves its property at the default.
    ''' </summary>
    Public Function GetEntityDetail(Row As DataRow) As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
        Try
            If Row Is Nothing Then Return Nothing
            Dim o = New CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
            With o
                If Not IsDBNull(Row.Item("idDet")) Then .Id = Row.Item("idDet")
                If Not IsDBNull(Row.Item("TipoContenedor")) Then .TipoContenedor = Row.Item("TipoContenedor")
                If Not IsDBNull(Row.Item("MatriculaContenedor")) Then .MatriculaContenedor = Row.Item("MatriculaContenedor")
                If Not IsDBNull(Row.Item("NumPrecinto")) Then .NumPrecinto = Row.Item("NumPrecinto")
            End With
            Return o
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Both field lists are built before the helper runs, and the helper's integer result is
    ''' returned unchanged. The detail argument is Nothing when the entity has no containers.
    ''' </summary>
    Public Function Insert(EntityObject As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                Return Functions.InsertinBook(Me.BookName, Me.GetHeaderFieldValues(EntityObject), Me.GetDetailFieldValues(EntityObject.Contenedores), ConnectionString)
            Else
                ' This throw is caught by the method's own Catch, so a null argument surfaces as
                ' "Insert: No se recibió el parámetro correcto".
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Insert: {0}", ex.Message)
            ' The message is echoed to the console before it is rethrown, so it appears even if a
            ' caller swallows the exception.
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    Public Function Update(EntityObject As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                ' The record to change is identified by EntityObject.Id, which is separate from
                ' the field list. An entity built by GetEntityHeader carries the NUM_DOC it was
                ' read from.
                Return Functions.UpdateinBook(Me.BookName, Me.GetHeaderFieldValues(EntityObject), Me.GetDetailFieldValues(EntityObject.Contenedores), EntityObject.Id, ConnectionString)
            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Produces one CLS_FieldValues per header column in a fixed order, each tagged with a
    ''' ModEnums.FieldType for the book helpers. NUM_DOC is not among them; Update supplies the key
    ''' separately as EntityObject.Id.
    ''' </summary>
    Private Function GetHeaderFieldValues(EntityObject As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info) As List(Of CLS_FieldValues)
        Try
            Dim FV As New List(Of CLS_FieldValues)
            Dim o As New DateTime(1753, 1, 1)

            With EntityObject

                FV.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("CartaPorteId", .CartaPorteId, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("PermisoSCT", .PermisoSCT, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("NumPermisoSCT", .NumPermisoSCT, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("NombreAseguradora", .NombreAseguradora, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("NumPolizaSeguro", .NumPolizaSeguro, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("TipoEmbarcacion", .TipoEmbarcacion, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("Matricula", .Matricula, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("NumeroOMI", .NumeroOMI, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("AnioEmbarcacion", .AnioEmbarcacion, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("NombreEmbarcacion", .NombreEmbarcacion, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("NacionalidadEmbarcacion", .NacionalidadEmbarcacion, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("UnidadesArqueoBruto", .UnidadesArqueoBruto, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("TipoCarga", .TipoCarga, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("NumeroCertificadoITC", .NumeroCertificadoITC, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("Eslora", .Eslora, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("Manga", .Manga, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("Calado", .Calado, ModEnums.FieldType.GUID))
                FV.Add(New CLS_FieldValues("LineaNaviera", .LineaNaviera, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("NombreAgenteNaviero", .NombreAgenteNaviero, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("NumAutorizacionNaviero", .NumAutorizacionNaviero, ModEnums.FieldType.TEXTO))
                FV.Add(New CLS_FieldValues("NumViaje", .NumViaje, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("NumConocimientoEmbarque", .NumConocimientoEmbarque, ModEnums.FieldType.NUMERO))
                FV.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, ModEnums.FieldType.GUID))


            End With
            Return FV
        Catch ex As Exception
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' A null or empty list returns Nothing rather than an empty list, so Insert and Update pass
    ''' Nothing as details when there are no containers. The container Id (idDet) is not emitted, so
    ''' only the three listed columns are written per container.
    ''' </summary>
    Private Function GetDetailFieldValues(DetailsInfo As List(Of CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)) As List(Of List(Of CLS_FieldValues))
        Try
            If DetailsInfo IsNot Nothing AndAlso DetailsInfo.Count > 0 Then
                Dim DetailsFieldList As New List(Of List(Of CLS_FieldValues))
                Dim o As New DateTime(1753, 1, 1)

                For Each item In DetailsInfo

                    Dim FV As New List(Of CLS_FieldValues)
                    With item


                        FV.Add(New CLS_FieldValues("TipoContenedor", .TipoContenedor, ModEnums.FieldType.TEXTO))
                        FV.Add(New CLS_FieldValues("MatriculaContenedor", .MatriculaContenedor, ModEnums.FieldType.NUMERO))
                        FV.Add(New CLS_FieldValues("NumPrecinto", .NumPrecinto, ModEnums.FieldType.NUMERO))

                    End With
                    ' Adds one inner list per container, in the same order as the input list.
                    DetailsFieldList.Add(FV)
                Next

                Return DetailsFieldList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
        End Try
    End Function

End Class

End Namespace
