' Maps one header record, an optional address and its detail rows to and from CLS_TipoFigura_Info
' objects, using the table names registered for BookName. On reads, GetEntityObject gets the
' header and detail table names from CLS_MAESTRA, queries the header row and then the detail rows
' sharing its NUM_DOC, and passes each row to GetEntityHeader or GetEntityDetail. Insert and
' Update work the other way: GetHeaderFieldValues and GetDetailFieldValues flatten the object into
' typed field/value lists, which go to Functions.InsertinBook or UpdateinBook. ConnectionString is
' the only shared state and must hold a usable value before any call. Each method rethrows
' failures as a new Exception prefixed with its own name, so a nested failure reads like
' "GetEntityObject: GetEntityHeader: ...".
Imports LORVAVEX.MINETRA.CoreFoundation, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA


Namespace DataLayer
    Public Class CLS_TipoFigura_DAL
        ''' <summary>
        ''' Used by every query and by both book writes. It stays Nothing when CONFIG is absent or
        ''' empty, unless the caller assigns it after construction.
        ''' </summary>
        Public Property ConnectionString As String
        ''' <summary>
        ''' Key used to look up the header and detail table names and to address the book on insert
        ''' and update. It is Overridable, so a subclass can map the same fields against a different
        ''' book.
        ''' </summary>
        Public Overridable ReadOnly Property BookName As String
            Get
                Return "eTiposFigura"
            End Get
        End Property
        Public Sub New()
            ' Copies the system connection string only when CONFIG exists and the string is
            ' non-empty. Otherwise ConnectionString stays unset.
            If Not CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
                ConnectionString = CONFIG.SystemConnectionString
            End If
        End Sub
        ''' <summary>
        ''' Returns Nothing when no header row matches. PartesTransporte is assigned only when at
        ''' least one detail row exists, so with none it keeps whatever value the entity starts
        ''' with.
        ''' </summary>
        Public Overridable Function GetEntityObject(ByVal Id As Integer) As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info
            Try
                Dim Maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim HeaderTable As String = Maestra.GetHeaderTableName(BookName)
                Dim DetailTable As String = Maestra.GetDetailTableName(BookName)
                ' Both table names are checked before any query runs. A book with missing table
                ' names therefore fails with a message naming the book instead of producing
                ' malformed SQL.
                If (String.IsNullOrWhiteSpace(HeaderTable)) Then
                    Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                End If
                If (String.IsNullOrWhiteSpace(DetailTable)) Then
                    Throw New Exception(String.Format("No se ha cargado el nombre de la tabla detalle del book <{0}>", BookName))
                End If
                ' Id is an Integer, so only digits (and a sign) are formatted into the text. With
                ' Id = 15 and header table H the query is "Select top 1 * from H where NUM_DOC > 0
                ' and NUM_DOC = 15". Because of the NUM_DOC > 0 condition, an Id of 0 or below
                ' never matches and the method returns Nothing.
                Dim str As String = String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", HeaderTable, Id)
                Dim dtHeader As DataTable = SqlHelper.ExecuteDatatable(str, ConnectionString)
                If Not dtHeader Is Nothing AndAlso dtHeader.Rows.Count > 0 Then
                    Dim item As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info = GetEntityHeader(dtHeader.Rows(0))
                    ' The detail query filters on item.Id as read back from the header row. This
                    ' equals the requested Id, because the header matched NUM_DOC = Id and NUM_DOC
                    ' > 0 rules out DBNull.
                    str = String.Format("Select * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", DetailTable, item.Id)
                    Dim dtDetail As DataTable = SqlHelper.ExecuteDatatable(str, ConnectionString)
                    If Not dtDetail Is Nothing AndAlso dtDetail.Rows.Count > 0 Then
                        ' A new list is created here, so any list the entity already held is
                        ' replaced rather than appended to.
                        item.PartesTransporte = New List(Of CartaPorteCore.EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
                        For Each dc As DataRow In dtDetail.Rows
                            item.PartesTransporte.Add(GetEntityDetail(dc))
                        Next
                    End If
                    Return item
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Each column is copied only when it is not DBNull, so null columns leave the property at
        ''' its default. Values go from Object to typed properties through Visual Basic's implicit
        ''' conversion. A missing column or an unconvertible value throws, and the exception is
        ''' reported under "GetEntityHeader:". A Nothing row gives Nothing.
        ''' </summary>
        Public Overridable Function GetEntityHeader(ByVal Row As DataRow) As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info
            Try
                If Row Is Nothing Then Return Nothing
                Dim entityInfo0 As New CartaPorteCore.EntityObjects.CLS_TipoFigura_Info
                Dim domicilio0 As New CartaPorteCore.EntityObjects.CLS_Domicilio_Info
                With entityInfo0
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                    If Not IsDBNull(Row("Extranjero")) Then .Extranjero = Row("Extranjero")
                    If Not IsDBNull(Row("RFC")) Then .RFC = Row("RFC")
                    If Not IsDBNull(Row("Nombre")) Then .Nombre = Row("Nombre")
                    If Not IsDBNull(Row("NumRegIdTrib")) Then .NumRegIdTrib = Row("NumRegIdTrib")
                    If Not IsDBNull(Row("ResidenciaFiscal")) Then .ResidenciaFiscal = Row("ResidenciaFiscal")
                    If Not IsDBNull(Row("NumLicencia")) Then .NumLicencia = Row("NumLicencia")
                    If Not IsDBNull(Row("DomicilioEspecificado")) Then .DomicilioEspecificado = Row("DomicilioEspecificado")
                    ' The address columns are always read into domicilio0, even when they will be
                    ' discarded.
                    If Not IsDBNull(Row("Calle")) Then domicilio0.Calle = Row("Calle")
                    If Not IsDBNull(Row("NumeroExterior")) Then domicilio0.NumeroExterior = Row("NumeroExterior")
                    If Not IsDBNull(Row("NumeroInterior")) Then domicilio0.NumeroInterior = Row("NumeroInterior")
                    If Not IsDBNull(Row("Colonia")) Then domicilio0.Colonia = Row("Colonia")
                    If Not IsDBNull(Row("Localidad")) Then domicilio0.Localidad = Row("Localidad")
                    If Not IsDBNull(Row("Referencia")) Then domicilio0.Referencia = Row("Referencia")
                    If Not IsDBNull(Row("Municipio")) Then domicilio0.Municipio = Row("Municipio")
                    If Not IsDBNull(Row("Estado")) Then domicilio0.Estado = Row("Estado")
                    If Not IsDBNull(Row("Pais")) Then domicilio0.Pais = Row("Pais")
                    If Not IsDBNull(Row("CodigoPostal")) Then domicilio0.CodigoPostal = Row("CodigoPostal")
                    ' The address is attached only when DomicilioEspecificado is True; otherwise
                    ' Domicilio keeps the entity's initial value. GetHeaderFieldValues decides by
                    ' whether Domicilio is Nothing, not by this flag.
                    If .DomicilioEspecificado Then
                        .Domicilio = domicilio0
                    End If
                End With
                Return entityInfo0
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Reads only idDet and ParteTransporteDet, each skipped when DBNull. GetEntityObject calls
        ''' this once per detail row, in the order the query returns them.
        ''' </summary>
        Public Overridable Function GetEntityDetail(ByVal Row As DataRow) As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info
            Try
                If Row Is Nothing Then Return Nothing
                Dim entityInfo0 As New CartaPorteCore.EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info
                Dim domicilio0 As New CartaPorteCore.EntityObjects.CLS_Domicilio_Info
                With entityInfo0
                    If Not IsDBNull(Row("idDet")) Then .Id = Row("idDet")
                    If Not IsDBNull(Row("ParteTransporteDet")) Then .ParteTransporte = Row("ParteTransporteDet")
                End With
                Return entityInfo0
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityDetail: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever InsertinBook returns. A Nothing argument raises an exception that the
        ''' Catch below rewraps, so the caller sees "Insert: No se recibió el parámetro correcto".
        ''' The same message is also written to the console.
        ''' </summary>
        Public Overridable Function Insert(ByVal TipoFigura_Info As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info) As Integer
            Try
                If Not TipoFigura_Info Is Nothing Then
                    ' Header values are built before detail values. If PartesTransporte is Nothing
                    ' or empty, the details argument is Nothing rather than an empty list.
                    Return Functions.InsertinBook(BookName, GetHeaderFieldValues(TipoFigura_Info), GetDetailFieldValues(TipoFigura_Info.PartesTransporte), ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("Insert: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Same flow as Insert, except TipoFiguraInfo.Id is passed separately to identify the
        ''' record being updated. The Id is not part of the header field list.
        ''' </summary>
        Public Overridable Function Update(ByVal TipoFiguraInfo As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info) As Integer
            Try
                If Not TipoFiguraInfo Is Nothing Then
                    Return Functions.UpdateinBook(BookName, GetHeaderFieldValues(TipoFiguraInfo), GetDetailFieldValues(TipoFiguraInfo.PartesTransporte), TipoFiguraInfo.Id, ConnectionString)
                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If
            Catch ex As Exception
                Dim message As String = String.Format("Update: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' Builds the header columns in a fixed order and tags each with its FieldType. Booleans
        ''' use Logico; RFC, ResidenciaFiscal and Pais use Catalogo; all others use Texto.
        ''' NUM_DOC/Id is not included.
        ''' </summary>
        Protected Overridable Function GetHeaderFieldValues(ByVal TipoFigura_Info As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info) As List(Of CLS_FieldValues)
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                With TipoFigura_Info
                    Fields.Add(New CLS_FieldValues("Extranjero", .Extranjero, eBOOK.DataLayer.ModEnums.FieldType.Logico))
                    Fields.Add(New CLS_FieldValues("RFC", .RFC, eBOOK.DataLayer.ModEnums.FieldType.Catalogo))
                    Fields.Add(New CLS_FieldValues("Nombre", .Nombre, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, eBOOK.DataLayer.ModEnums.FieldType.Catalogo))
                    Fields.Add(New CLS_FieldValues("NumLicencia", .NumLicencia, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("DomicilioEspecificado", .DomicilioEspecificado, eBOOK.DataLayer.ModEnums.FieldType.Logico))
                    ' Both branches add the same ten address columns with the same types. The list
                    ' therefore always has seventeen entries, whether or not an address is
                    ' present.
                    If Not .Domicilio Is Nothing Then
                        Fields.Add(New CLS_FieldValues("Calle", .Domicilio.Calle, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Colonia", .Domicilio.Colonia, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Localidad", .Domicilio.Localidad, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Referencia", .Domicilio.Referencia, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Municipio", .Domicilio.Municipio, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Estado", .Domicilio.Estado, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Pais", .Domicilio.Pais, eBOOK.DataLayer.ModEnums.FieldType.Catalogo))
                        Fields.Add(New CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Else
                        ' With no Domicilio, every address column is sent as an empty string
                        ' instead of being omitted.
                        Fields.Add(New CLS_FieldValues("Calle", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("NumeroExterior", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("NumeroInterior", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Colonia", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Localidad", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Referencia", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Municipio", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Estado", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues("Pais", "", eBOOK.DataLayer.ModEnums.FieldType.Catalogo))
                        Fields.Add(New CLS_FieldValues("CodigoPostal", "", eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    End If
                End With
                Return Fields
            Catch ex As Exception
                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Produces one inner list per detail item, each holding only ParteTransporteDet as
        ''' Catalogo. For example, two items give two one-field lists. The detail Id is not sent. A
        ''' Nothing or empty input returns Nothing, not an empty outer list.
        ''' </summary>
        Protected Overridable Function GetDetailFieldValues(ByVal DetailsInfo As List(Of CartaPorteCore.EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info)) As List(Of List(Of CLS_FieldValues))
            Try
                If Not DetailsInfo Is Nothing AndAlso DetailsInfo.Count > 0 Then
                    Dim AllDetails As New List(Of List(Of CLS_FieldValues))
                    For Each ItemInfo As CartaPorteCore.EntityObjects.CLS_TipoFigura_Info.CLS_ParteTransporte_Info In DetailsInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        With ItemInfo
                            Fields.Add(New CLS_FieldValues("ParteTransporteDet", .ParteTransporte, eBOOK.DataLayer.ModEnums.FieldType.Catalogo))
                        End With
                        AllDetails.Add(Fields)
                    Next
                    Return AllDetails
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetDetailFieldValues: {0}", ex.Message))
            End Try
        End Function

    End Class

End Namespace
