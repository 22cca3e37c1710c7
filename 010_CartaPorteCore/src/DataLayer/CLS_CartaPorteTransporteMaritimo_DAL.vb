' Maps the maritime-transport book between its database tables and
' CLS_CartaPorteTransporteMaritimo_Info objects, each holding a list of containers. Reads look up
' the header and detail table names through CLS_MAESTRA, load one header row with GetEntityHeader,
' then turn each detail row into a container with GetEntityDetail. Writes flatten the object into
' CLS_FieldValues lists with GetHeaderFieldValues and GetDetailFieldValues, then hand them to the
' book's InsertinBook or UpdateinBook. The constructor reads the connection string from global
' config, and every call after that uses it. Each method with a Try rethrows failures as a new
' Exception prefixed with its own name, so nested calls produce messages such as "GetEntityObject:
' GetEntityHeader: ...".
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports CartaPorteCore.EntityObjects
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports eFieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType

Namespace DataLayer
Public Class CLS_CartaPorteTransporteMaritimo_DAL

#Region "Campos"

#Region "Constantes"
    ''' <summary>
    ''' Book key used for the table-name lookups and for the insert and update calls. It is reached
    ''' only through BookName.
    ''' </summary>
    Private Const m_BookName As String = "CartaPorteTransporteMaritimo"

#End Region 'Constantes

    ''' <summary>
    ''' Stays Nothing when the global config has no system connection string. In that case a caller
    ''' must assign ConnectionString before any read or write.
    ''' </summary>
    Private _ConnectionString As String

#End Region 'Campos

#Region "Propiedades"

    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Every method reads BookName rather than the constant. A subclass that overrides it therefore
    ''' points all lookups, queries and writes at another book.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property

#End Region 'Propiedades

#Region "Metodos Publicos"

    Public Sub New()

        ' Both checks must pass before the connection string is copied. A missing config object or
        ' an empty string leaves the property unset, and no exception is raised here.
        If LORVAVEX.PROCNASA.[GLOBAL].CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs two queries, one for the header and one for the details. Returns Nothing when no header
    ''' row matches, including any Id of zero or less.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteTransporteMaritimo_Info
        Try

            Dim maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' Table names are resolved from the book on every call, so a change to the book's
            ' tables takes effect without changes here.
            Dim strTableheader As String = maestra.GetHeaderTableName(BookName)
            Dim strTableDetail As String = maestra.GetDetailTableName(BookName)

            ' Both names are checked before any query runs. A book missing its detail table fails
            ' even if the record turns out to have no containers.
            If String.IsNullOrWhiteSpace(strTableheader) Then
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
            End If

            If String.IsNullOrWhiteSpace(strTableDetail) Then
                Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", BookName))
            End If

            ' Id is an Integer, so the formatted value can only be digits and a sign. "NUM_DOC >
            ' 0" makes Id 0 or any negative Id find nothing. TOP 1 keeps only the first row if
            ' several share the number.
            Dim strQuery As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", strTableheader, Id)
            Dim tblData As DataTable = SqlHelper.ExecuteDatatable(strQuery, ConnectionString)

            If tblData IsNot Nothing AndAlso tblData.Rows.Count > 0 Then

                Dim entObject As CLS_CartaPorteTransporteMaritimo_Info = GetEntityHeader(tblData.Rows(0))

                ' Uses the Id read back from the header row, which equals the parameter because
                ' the header query filtered on NUM_DOC = Id.
                strQuery = String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", strTableDetail, entObject.Id)
                tblData = SqlHelper.ExecuteDatatable(strQuery, ConnectionString)
                If tblData IsNot Nothing AndAlso tblData.Rows.Count > 0 Then

                    ' The list is created only when detail rows exist. With no rows, Contenedores
                    ' keeps whatever value the info object's constructor gave it.
                    entObject.Contenedores = New List(Of CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)
                    For Each rowDetail As DataRow In tblData.Rows
                        entObject.Contenedores.Add(GetEntityDetail(rowDetail))
                    Next
                End If
                Return entObject
            End If

            Return Nothing

        Catch ex As Exception
            ' Only the message text of the caught exception is carried into the new one.
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' A Nothing row returns Nothing. Each column is copied only when it is not DBNull, so a null
    ''' column leaves the property at its default. Every named column must exist in the row, or the
    ''' indexer throws and the error is rethrown as "GetEntityHeader: ...".
    ''' </summary>
    Public Function GetEntityHeader(ByVal Row As DataRow) As CLS_CartaPorteTransporteMaritimo_Info
        Try

            If Row Is Nothing Then
                Return Nothing
            End If


            Dim objReturn As New CLS_CartaPorteTransporteMaritimo_Info

            With objReturn
                If Not IsDBNull(Row("NUM_DOC")) Then
                    .Id = CType(Row("NUM_DOC"), Integer)
                End If
                If Not IsDBNull(Row("OperacionBookId")) Then
                    .OperacionBookId = CType(Row("OperacionBookId"), Integer)
                End If
                If Not IsDBNull(Row("OperacionId")) Then
                    .OperacionId = CType(Row("OperacionId"), Integer)
                End If
                If Not IsDBNull(Row("CartaPorteId")) Then
                    .CartaPorteId = CType(Row("CartaPorteId"), Integer)
                End If
                If Not IsDBNull(Row("PermisoSCT")) Then
                    .PermisoSCT = CType(Row("PermisoSCT"), String)
                End If
                If Not IsDBNull(Row("NumPermisoSCT")) Then
                    .NumPermisoSCT = CType(Row("NumPermisoSCT"), String)
                End If
                If Not IsDBNull(Row("NombreAseguradora")) Then
                    .NombreAseguradora = CType(Row("NombreAseguradora"), String)
                End If
                If Not IsDBNull(Row("NumPolizaSeguro")) Then
                    .NumPolizaSeguro = CType(Row("NumPolizaSeguro"), String)
                End If
                If Not IsDBNull(Row("TipoEmbarcacion")) Then
                    .TipoEmbarcacion = CType(Row("TipoEmbarcacion"), String)
                End If
                If Not IsDBNull(Row("Matricula")) Then
                    .Matricula = CType(Row("Matricula"), String)
                End If
                If Not IsDBNull(Row("NumeroOMI")) Then
                    .NumeroOMI = CType(Row("NumeroOMI"), String)
                End If
                If Not IsDBNull(Row("AnioEmbarcacion")) Then
                    ' Read as Decimal, although GetHeaderFieldValues sends it back tagged as
                    ' Integer. The same holds for UnidadesArqueoBruto, Eslora, Manga and Calado.
                    .AnioEmbarcacion = CType(Row("AnioEmbarcacion"), Decimal)
                End If
                If Not IsDBNull(Row("NombreEmbarcacion")) Then
                    .NombreEmbarcacion = CType(Row("NombreEmbarcacion"), String)
                End If
                If Not IsDBNull(Row("NacionalidadEmbarcacion")) Then
                    .NacionalidadEmbarcacion = CType(Row("NacionalidadEmbarcacion"), String)
                End If
                If Not IsDBNull(Row("UnidadesArqueoBruto")) Then
                    .UnidadesArqueoBruto = CType(Row("UnidadesArqueoBruto"), Decimal)
                End If
                If Not IsDBNull(Row("TipoCarga")) Then
                    .TipoCarga = CType(Row("TipoCarga"), String)
                End If
                If Not IsDBNull(Row("NumeroCertificadoITC")) Then
                    .NumeroCertificadoITC = CType(Row("NumeroCertificadoITC"), String)
                End If
                If Not IsDBNull(Row("Eslora")) Then
                    .Eslora = CType(Row("Eslora"), Decimal)
                End If
                If Not IsDBNull(Row("Manga")) Then
                    .Manga = CType(Row("Manga"), Decimal)
                End If
                If Not IsDBNull(Row("Calado")) Then
                    .Calado = CType(Row("Calado"), Decimal)
                End If
                If Not IsDBNull(Row("LineaNaviera")) Then
                    .LineaNaviera = CType(Row("LineaNaviera"), String)
                End If
                If Not IsDBNull(Row("NombreAgenteNaviero")) Then
                    .NombreAgenteNaviero = CType(Row("NombreAgenteNaviero"), String)
                End If
                If Not IsDBNull(Row("NumAutorizacionNaviero")) Then
                    .NumAutorizacionNaviero = CType(Row("NumAutorizacionNaviero"), String)
                End If
                If Not IsDBNull(Row("NumViaje")) Then
                    .NumViaje = CType(Row("NumViaje"), String)
                End If
                If Not IsDBNull(Row("NumConocimientoEmbarque")) Then
                    .NumConocimientoEmbarque = CType(Row("NumConocimientoEmbarque"), String)
                End If
                If Not IsDBNull(Row("ComprobanteId")) Then
                    .ComprobanteId = CType(Row("ComprobanteId"), Integer)
                End If

            End With

            Return objReturn

        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same null and DBNull rules as GetEntityHeader. The detail key idDet becomes the container
    ''' Id, but GetDetailFieldValues never writes that Id back.
    ''' </summary>
    Public Function GetEntityDetail(ByVal Row As DataRow) As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
        Try

            If Row Is Nothing Then
                Return Nothing
            End If


            Dim objReturn As New CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info

            With objReturn
                If Not IsDBNull(Row("idDet")) Then
                    .Id = CType(Row("idDet"), Integer)
                End If
                If Not IsDBNull(Row("TipoContenedor")) Then
                    .TipoContenedor = CType(Row("TipoContenedor"), String)
                End If
                If Not IsDBNull(Row("MatriculaContenedor")) Then
                    .MatriculaContenedor = CType(Row("MatriculaContenedor"), String)
                End If
                If Not IsDBNull(Row("NumPrecinto")) Then
                    .NumPrecinto = CType(Row("NumPrecinto"), String)
                End If

            End With

            Return objReturn

        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns whatever InsertinBook returns. The header list carries no NUM_DOC, so the book
    ''' function decides the document number.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As CLS_CartaPorteTransporteMaritimo_Info) As Integer
        Try

            If EntityObject IsNot Nothing Then

                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.Contenedores), ConnectionString)

            Else
                ' Raised inside the Try, so the caller sees "Insert: No se recibió el parámetro
                ' correcto".
                Throw New Exception("No se recibió el parámetro correcto")
            End If

        Catch ex As Exception
            Dim msgError As String = String.Format("Insert: {0}", ex.Message)
            ' The message is written to the console before it is rethrown, so it appears even if
            ' the caller swallows the exception.
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
    End Function

    ''' <summary>
    ''' Same shape as Insert, but also passes EntityObject.Id so UpdateinBook can find the existing
    ''' record. An object whose Id was never loaded keeps the default of its Id property.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_CartaPorteTransporteMaritimo_Info) As Integer
        Try

            If EntityObject IsNot Nothing Then

                ' Rebuilds the detail lists from the current Contenedores. How existing detail
                ' rows are matched or replaced is left to UpdateinBook.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), GetDetailFieldValues(EntityObject.Contenedores), EntityObject.Id, ConnectionString)

            Else
                Throw New Exception("No se recibió el parámetro correcto")
            End If

        Catch ex As Exception
            Dim msgError As String = String.Format("Update: {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
    End Function

#End Region 'Metodos Publicos

#Region "Metodos Privados"

    ''' <summary>
    ''' Builds one fixed, ordered list of column, text and type triples. Adding a header column
    ''' means adding it here and in GetEntityHeader.
    ''' </summary>
    Private Function GetHeaderFieldValues(ByVal EntityObject As CLS_CartaPorteTransporteMaritimo_Info) As List(Of CLS_FieldValues)
        Try
            Dim returnValue As New List(Of CLS_FieldValues)()

            With EntityObject
                ' CStr formats numbers with the current culture. For example, an Eslora of 12.5
                ' becomes "12,5" under a comma-decimal culture and "12.5" under an invariant one.
                returnValue.Add(New CLS_FieldValues("OperacionBookId", CStr(.OperacionBookId), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("OperacionId", CStr(.OperacionId), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("CartaPorteId", CStr(.CartaPorteId), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("PermisoSCT", .PermisoSCT, eFieldType.String))
                ' Several text columns are tagged Id rather than String. The tag is passed through
                ' unchanged and interpreted only by the book functions.
                returnValue.Add(New CLS_FieldValues("NumPermisoSCT", .NumPermisoSCT, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NombreAseguradora", .NombreAseguradora, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NumPolizaSeguro", .NumPolizaSeguro, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("TipoEmbarcacion", .TipoEmbarcacion, eFieldType.String))
                returnValue.Add(New CLS_FieldValues("Matricula", .Matricula, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NumeroOMI", .NumeroOMI, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("AnioEmbarcacion", CStr(.AnioEmbarcacion), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("NombreEmbarcacion", .NombreEmbarcacion, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NacionalidadEmbarcacion", .NacionalidadEmbarcacion, eFieldType.String))
                returnValue.Add(New CLS_FieldValues("UnidadesArqueoBruto", CStr(.UnidadesArqueoBruto), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("TipoCarga", .TipoCarga, eFieldType.String))
                returnValue.Add(New CLS_FieldValues("NumeroCertificadoITC", .NumeroCertificadoITC, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("Eslora", CStr(.Eslora), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("Manga", CStr(.Manga), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("Calado", CStr(.Calado), eFieldType.Integer))
                returnValue.Add(New CLS_FieldValues("LineaNaviera", .LineaNaviera, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NombreAgenteNaviero", .NombreAgenteNaviero, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NumAutorizacionNaviero", .NumAutorizacionNaviero, eFieldType.String))
                returnValue.Add(New CLS_FieldValues("NumViaje", .NumViaje, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("NumConocimientoEmbarque", .NumConocimientoEmbarque, eFieldType.Id))
                returnValue.Add(New CLS_FieldValues("ComprobanteId", CStr(.ComprobanteId), eFieldType.Integer))

            End With

            Return returnValue
        Catch ex As Exception
            ' A Nothing EntityObject would fail at the first property access. Insert and Update
            ' never call this method with Nothing, because they check the object first.
            Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing list or an empty list, so a record with no containers passes
    ''' Nothing as its details. Otherwise it returns one inner list per container, in list order,
    ''' each holding three fields and no idDet.
    ''' </summary>
    Private Function GetDetailFieldValues(ByVal DetailsInfo As List(Of CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)) As List(Of List(Of CLS_FieldValues))
        Try
            If DetailsInfo IsNot Nothing AndAlso DetailsInfo.Count > 0 Then

                Dim returnValue As New List(Of List(Of CLS_FieldValues))()

                For Each detail In DetailsInfo

                    Dim detailValues As New List(Of CLS_FieldValues)()
                    With detail
                        detailValues.Add(New CLS_FieldValues("TipoContenedor", .TipoContenedor, eFieldType.String))
                        detailValues.Add(New CLS_FieldValues("MatriculaContenedor", .MatriculaContenedor, eFieldType.Id))
                        detailValues.Add(New CLS_FieldValues("NumPrecinto", .NumPrecinto, eFieldType.Id))

                    End With
                    ' Each container's list is kept separate, so the book functions receive one
                    ' group of fields per detail row.
                    returnValue.Add(detailValues)

                Next

                Return returnValue
            End If

            ' An empty list also ends here, so Nothing and a zero-count list are sent alike.
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace
