' Reads and writes location records of the "eUbicaciones" book through a header table whose name
' is looked up at call time with CLS_MAESTRA. Both GetEntityObject overloads resolve that table
' and query one row with NUM_DOC > 0 that matches either the numeric id or the IDUbicacion text.
' They pass that row to GetEntityHeader, which maps its columns onto a CLS_eUbicacion_Info and its
' CLS_Domicilio_Info. Insert and Update work the other way: GetHeaderFieldValues flattens the
' entity into column name, value and field type entries, and Functions.InsertinBook or
' UpdateinBook receives them under the same book name. The only state the methods share is the
' connection string, which the constructor takes from the global configuration when one is set.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    Public Class CLS_eUbicacion_DAL

#Region "Propiedades"

        ''' <summary>
        ''' Serves two purposes: it is the key for looking up the header table name when reading,
        ''' and the book passed to InsertinBook and UpdateinBook when writing. Reads and writes
        ''' therefore reach the same book only while both use this value.
        ''' </summary>
        Public Const BookName As String = "eUbicaciones"

        ''' <summary>
        ''' Every method passes this value on to its data calls. It stays Nothing unless the
        ''' constructor finds a configured value or a caller assigns one.
        ''' </summary>
        Private _ConnectionString As String
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

#End Region

#Region "Constructor"

        Sub New()
            ' Copies the system connection string only when the global CONFIG exists and its
            ' string is not empty. Otherwise a new instance keeps Nothing, and the caller must set
            ' ConnectionString before querying.
            If Not LORVAVEX.EVRERA.[GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
        End Sub

#End Region

#Region "Functions"

        ''' <summary>
        ''' Looks a record up by NUM_DOC. Because Id is an Integer, it is formatted directly into
        ''' the SQL text. The NUM_DOC &gt; 0 filter means an Id of 0 or less never matches. In that
        ''' case, and whenever no row is found, the method returns Nothing instead of throwing.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_eUbicacion_Info
            Try

                '--------------------------------------------------------------------
                ' 1. Optiene el nombre de la tabla de datos 
                '--------------------------------------------------------------------
                Dim _TableName As String = New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                ' The table name is resolved again on every call. A blank name throws here, and
                ' the catch below rewraps it with the "GetEntityObject: " prefix.
                If String.IsNullOrWhiteSpace(_TableName) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))

                '--------------------------------------------------------------------
                ' 2. se ejecuta la consulta necesaria para traer la información
                '--------------------------------------------------------------------
                Dim _Datos As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", _TableName, Id), ConnectionString)

                '--------------------------------------------------------------------
                ' 3. Se crea el objeto
                '-------------------------------------------------------------------
                If Not _Datos Is Nothing AndAlso _Datos.Rows.Count > 0 Then
                    Return GetEntityHeader(_Datos.Rows(0))
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' Every failure resurfaces as a plain Exception carrying only the prefixed
                ' message. For example, a mapping error reads "GetEntityObject: GetEntityHeader:
                ' ..." because each layer adds its own prefix.
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Matches on the IDUbicacion column instead of NUM_DOC. A Nothing argument is treated as
        ''' an empty string, and single quotes are doubled so that O'Brien goes into the literal as
        ''' O''Brien. Without an ORDER BY, the query does not determine which row "top 1" returns
        ''' when several rows share the same IDUbicacion.
        ''' </summary>
        Public Function GetEntityObject(IDUbicacion As String) As EntityObjects.CLS_eUbicacion_Info
            Try

                '--------------------------------------------------------------------
                ' 1. Optiene el nombre de la tabla de datos 
                '--------------------------------------------------------------------
                Dim _TableName As String = New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                If String.IsNullOrWhiteSpace(_TableName) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))

                '--------------------------------------------------------------------
                ' 2. se ejecuta la consulta necesaria para traer la información
                '--------------------------------------------------------------------
                Dim _Datos As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where  NUM_DOC > 0 and {1}='{2}'", _TableName, "IDUbicacion", If(IDUbicacion, "").Replace("'", "''")), ConnectionString)

                '--------------------------------------------------------------------
                ' 3. Se crea el objeto
                '-------------------------------------------------------------------
                If Not _Datos Is Nothing AndAlso _Datos.Rows.Count > 0 Then
                    Return GetEntityHeader(_Datos.Rows(0))
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds the entity from a row of the header table; a Nothing row yields Nothing. Each
        ''' column is copied only when it is not DBNull, so a null column leaves the property at its
        ''' default. Every column named below must exist in the row, because a missing one throws
        ''' and comes back with the "GetEntityHeader: " prefix.
        ''' </summary>
        Public Function GetEntityHeader(Row As DataRow) As EntityObjects.CLS_eUbicacion_Info
            Try

                If Row Is Nothing Then Return Nothing

                Dim EntityObject As New EntityObjects.CLS_eUbicacion_Info
                Dim _Domicilio As New EntityObjects.CLS_Domicilio_Info

                With EntityObject
                    ' Row!Column returns Object, so these assignments rely on VB's implicit
                    ' conversion. A stored value that cannot convert to the property's type throws
                    ' at that line.
                    If Not IsDBNull(Row!NUM_DOC) Then .Id = Row!NUM_DOC
                    If Not IsDBNull(Row!IDUbicacion) Then .IDUbicacion = Row!IDUbicacion
                    If Not IsDBNull(Row!Extranjero) Then .Extranjero = Row!Extranjero
                    If Not IsDBNull(Row!RFC) Then .RFC = Row!RFC
                    If Not IsDBNull(Row!Nombre) Then .Nombre = Row!Nombre
                    If Not IsDBNull(Row!NumRegIdTrib) Then .NumRegIdTrib = Row!NumRegIdTrib
                    If Not IsDBNull(Row!ResidenciaFiscal) Then .ResidenciaFiscal = Row!ResidenciaFiscal
                    If Not IsDBNull(Row!NumEstacion) Then .NumEstacion = Row!NumEstacion
                    If Not IsDBNull(Row!NombreEstacion) Then .NombreEstacion = Row!NombreEstacion
                    If Not IsDBNull(Row!NavegacionTrafico) Then
                        ' The text is trimmed and upper-cased before matching, so " cabotaje "
                        ' maps to CABOTAJE. Any other text, including an empty string, maps to
                        ' SIN_DEFINIR.
                        Select Case Row!NavegacionTrafico.ToString.Trim.ToUpper
                            Case "ALTURA" : .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA
                            Case "CABOTAJE" : .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.CABOTAJE
                            Case Else : .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.SIN_DEFINIR
                        End Select
                    End If
                    If Not IsDBNull(Row!TipoEstacion) Then .TipoEstacion = Row!TipoEstacion
                    ' The address columns go into a separate object. The entity only receives that
                    ' object through the check after the With block.
                    If Not IsDBNull(Row!Calle) Then _Domicilio.Calle = Row!Calle
                    If Not IsDBNull(Row!NumeroExterior) Then _Domicilio.NumeroExterior = Row!NumeroExterior
                    If Not IsDBNull(Row!NumeroInterior) Then _Domicilio.NumeroInterior = Row!NumeroInterior
                    If Not IsDBNull(Row!Colonia) Then _Domicilio.Colonia = Row!Colonia
                    If Not IsDBNull(Row!Localidad) Then _Domicilio.Localidad = Row!Localidad
                    If Not IsDBNull(Row!Referencia) Then _Domicilio.Referencia = Row!Referencia
                    If Not IsDBNull(Row!Municipio) Then _Domicilio.Municipio = Row!Municipio
                    If Not IsDBNull(Row!Estado) Then _Domicilio.Estado = Row!Estado
                    If Not IsDBNull(Row!Pais) Then _Domicilio.Pais = Row!Pais
                    If Not IsDBNull(Row!CodigoPostal) Then _Domicilio.CodigoPostal = Row!CodigoPostal
                End With

                ' The address is attached when any of its columns has text. A row whose address
                ' columns are all blank loads with Domicilio = Nothing.
                If Array.Exists(New String() {_Domicilio.Calle, _Domicilio.NumeroExterior, _Domicilio.NumeroInterior, _Domicilio.Colonia, _Domicilio.Localidad, _Domicilio.Referencia, _Domicilio.Municipio, _Domicilio.Estado, _Domicilio.Pais, _Domicilio.CodigoPostal}, Function(s) Not String.IsNullOrWhiteSpace(s)) Then EntityObject.Domicilio = _Domicilio

                Return EntityObject

            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever InsertinBook returns for the new record. A Nothing entity throws, so
        ''' the message becomes "Insert: No se recibió el parámetro correcto", and it is written to
        ''' the console before being rethrown.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As EntityObjects.CLS_eUbicacion_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then

                    Return Functions.InsertinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, ConnectionString)

                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

            Catch ex As Exception
                Dim _msg As String = String.Format("Insert: {0}", ex.Message)
                Console.WriteLine(_msg)
                Throw New Exception(_msg)
            End Try
        End Function

        ''' <summary>
        ''' The record to change is identified only by EntityObject.Id, which is the NUM_DOC read by
        ''' GetEntityHeader. The entity must still carry the Id it was loaded with.
        ''' </summary>
        Public Function Update(EntityObject As EntityObjects.CLS_eUbicacion_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then

                    Return Functions.UpdateinBook(BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, ConnectionString)

                Else
                    Throw New Exception("No se recibió el parámetro correcto")
                End If

            Catch ex As Exception
                Dim _msg As String = String.Format("Update: {0}", ex.Message)
                Console.WriteLine(_msg)
                Throw New Exception(_msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the column list shared by Insert and Update. Id is not included because Update
        ''' passes it separately. Each entry pairs a column name with its value and the field type
        ''' the book functions receive.
        ''' </summary>
        Private Function GetHeaderFieldValues(EntityObject As EntityObjects.CLS_eUbicacion_Info) As List(Of CLS_FieldValues)
            Try
                Dim _ListFieldValues As New List(Of CLS_FieldValues)
                Dim FechaZero As New Date(1900, 1, 1)

                With EntityObject
                    _ListFieldValues.Add(New CLS_FieldValues("IDUbicacion", .IDUbicacion, ModEnums.FieldType.Text))
                    _ListFieldValues.Add(New CLS_FieldValues("Extranjero", .Extranjero, ModEnums.FieldType.SiNo))
                    _ListFieldValues.Add(New CLS_FieldValues("RFC", .RFC, ModEnums.FieldType.Text))
                    _ListFieldValues.Add(New CLS_FieldValues("Nombre", .Nombre, ModEnums.FieldType.Varchar))
                    _ListFieldValues.Add(New CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, ModEnums.FieldType.Varchar))
                    _ListFieldValues.Add(New CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, ModEnums.FieldType.Text))
                    _ListFieldValues.Add(New CLS_FieldValues("NumEstacion", .NumEstacion, ModEnums.FieldType.Text))
                    _ListFieldValues.Add(New CLS_FieldValues("NombreEstacion", .NombreEstacion, ModEnums.FieldType.Varchar))
                    ' The column is added only for ALTURA or CABOTAJE, so SIN_DEFINIR puts no
                    ' NavegacionTrafico entry in the list. Enum ToString yields the member name,
                    ' such as "ALTURA", which is the same text GetEntityHeader matches when
                    ' reading it back.
                    If .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.ALTURA OrElse
                       .NavegacionTrafico = General.CLS_Enumeradores.eNavegacionTrafico.CABOTAJE Then
                        _ListFieldValues.Add(New CLS_FieldValues("NavegacionTrafico", .NavegacionTrafico.ToString, ModEnums.FieldType.Text))
                    End If
                    _ListFieldValues.Add(New CLS_FieldValues("TipoEstacion", .TipoEstacion, ModEnums.FieldType.Text)) ' c_TipoEstacion

                    ' With an address present, its ten fields are sent as they are. Without one,
                    ' the same ten columns are sent as empty strings. If those blanks are stored,
                    ' GetEntityHeader's all-blank check loads the record back with Domicilio =
                    ' Nothing.
                    If Not .Domicilio Is Nothing Then
                        _ListFieldValues.Add(New CLS_FieldValues("Calle", .Domicilio.Calle, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("NumeroExterior", .Domicilio.NumeroExterior, ModEnums.FieldType.Varchar))
                        _ListFieldValues.Add(New CLS_FieldValues("NumeroInterior", .Domicilio.NumeroInterior, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Colonia", .Domicilio.Colonia, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Localidad", .Domicilio.Localidad, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Referencia", .Domicilio.Referencia, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Municipio", .Domicilio.Municipio, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Estado", .Domicilio.Estado, ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Pais", .Domicilio.Pais, ModEnums.FieldType.Text)) 'c_Pais
                        _ListFieldValues.Add(New CLS_FieldValues("CodigoPostal", .Domicilio.CodigoPostal, ModEnums.FieldType.Varchar)) ' Varchar
                    Else
                        _ListFieldValues.Add(New CLS_FieldValues("Calle", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("NumeroExterior", "", ModEnums.FieldType.Varchar))
                        _ListFieldValues.Add(New CLS_FieldValues("NumeroInterior", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Colonia", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Localidad", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Referencia", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Municipio", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Estado", "", ModEnums.FieldType.Varchar)) ' Varchar
                        _ListFieldValues.Add(New CLS_FieldValues("Pais", "", ModEnums.FieldType.Text)) 'c_Pais
                        _ListFieldValues.Add(New CLS_FieldValues("CodigoPostal", "", ModEnums.FieldType.Varchar)) ' Varchar
                    End If

                End With

                Return _ListFieldValues

            Catch ex As Exception
                ' Wraps any failure while building the list. Insert and Update then add their own
                ' prefix on top, for example "Update: GetHeaderFieldValues: ...".
                Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class
End Namespace
