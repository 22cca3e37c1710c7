' Maps the header record of a ComplementoCartaPorte book to and from
' CLS_ComplementoCartaPorte_Info. The read methods resolve the header table through CLS_MAESTRA,
' fetch one row by NUM_DOC or by the pair of operation IDs, and hand that row to GetEntityHeader.
' Writes go the other way: GetHeaderFieldValues turns the entity into a list of typed field
' values, which Functions.InsertinBook or Functions.UpdateinBook then store. Every path uses the
' overridable BookName, so a subclass can point all reads and writes at another book. Errors are
' thrown again with the method name as a prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer

  Public Class CLS_ComplementoCartaPorte_DAL

#Region " Variables "

    ''' <summary>
    ''' This is the default book behind BookName.
    ''' </summary>
    Private Const m_BookName As String = "ComplementoCartaPorte"

    Public Property ConnectionString As String

#End Region

#Region " Constructor "

    Public Sub New()
      ' ConnectionString stays Nothing unless the global configuration gives a non-empty value; it
      ' can be set afterwards.
      If LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then _
        ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Overridable so a derived class can send every query, insert and update to a different book
    ''' without changing any method.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
      Get
        Return m_BookName
      End Get
    End Property

#End Region

#Region " Select "

    ''' <summary>
    ''' Id is matched against NUM_DOC. Because the query also requires NUM_DOC &gt; 0, an Id of 0 or
    ''' less always returns Nothing.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_ComplementoCartaPorte_Info
      Try
        'Get the header tablename from the database
        Dim headertablename As String = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(Me.BookName)
        If String.IsNullOrWhiteSpace(headertablename) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", Me.BookName))
        'Get the requested record
        Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and NUM_DOC = {1}", headertablename, Id), Me.ConnectionString)
        ' No matching row gives Nothing, not an empty entity.
        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
          'Process the entity
          Return GetEntityHeader(DT.Rows(0))

        Else
          Return Nothing
        End If
      Catch ex As Exception
        Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
      End Try
    End Function

    ''' <summary>
    ''' Looks the complement up by the operation it belongs to. If several rows share the pair of
    ''' IDs, TOP 1 returns only one of them.
    ''' </summary>
    Public Function GetComplementoCartaPorteGeneral(ByVal operacion_bookid As Integer, operacion_id As Integer) As EntityObjects.CLS_ComplementoCartaPorte_Info
      Try
        'Get the header tablename from the database
        Dim headertablename As String = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(Me.BookName)
        If String.IsNullOrWhiteSpace(headertablename) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", Me.BookName))
        'Get the requested record
        Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0 and OperacionBookId = {1} and OperacionId = {2};", headertablename, operacion_bookid, operacion_id), Me.ConnectionString)
        ' As with GetEntityObject, no match returns Nothing.
        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
          'Process the entity
          Return GetEntityHeader(DT.Rows(0))

        Else
          Return Nothing
        End If
      Catch ex As Exception
        Throw New Exception(String.Format("GetComplementoCartaPorteGeneral: {0}", ex.Message))
      End Try
    End Function

    ''' <summary>
    ''' Every column read below must exist in the row; a missing column raises an error, which is
    ''' wrapped below.
    ''' </summary>
    Public Function GetEntityHeader(ByVal Row As DataRow) As EntityObjects.CLS_ComplementoCartaPorte_Info
      Try
        ' A Nothing row gives Nothing rather than an error, so the entity's defaults are never
        ' returned for a missing row.
        If Row Is Nothing Then Return Nothing
        'Crea Nueva Instancia de la entidad
        Dim Entity As New EntityObjects.CLS_ComplementoCartaPorte_Info
        With Entity
          'Carga los Datos de la entidad
          'Group Properties
          If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
          ' Columns holding DBNull are skipped, so those properties keep the default values of a
          ' new entity. A value that fails to convert to its property type raises an error and is
          ' wrapped below.
          If Not IsDBNull(Row("OperacionBookId")) Then .OperacionBookId = Row("OperacionBookId")
          If Not IsDBNull(Row("OperacionId")) Then .OperacionId = Row("OperacionId")
          If Not IsDBNull(Row("Version")) Then .Version = Row("Version")
          If Not IsDBNull(Row("TransporteInternacional")) Then .TransporteInternacional = Row("TransporteInternacional")

          If Not IsDBNull(Row("EntradaSalidaMercancia")) Then
            ' The stored text is trimmed and upper-cased before matching. For example, " entrada "
            ' maps to ENTRADA.
            Select Case Row("EntradaSalidaMercancia").ToString.Trim.ToUpper
              Case "ENTRADA"
                .EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA
              Case "SALIDA"
                .EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA
              ' Any other non-null text, such as "X", becomes SIN_DEFINIR. A DBNull column leaves
              ' the property at its default.
              Case Else
                .EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.SIN_DEFINIR
            End Select
          End If

          If Not IsDBNull(Row("ViaEntradaSalida")) Then .ViaEntradaSalida = Row("ViaEntradaSalida")

          If Not IsDBNull(Row("PaisOrigenDestino")) Then .PaisOrigenDestino = Row("PaisOrigenDestino")
          If Not IsDBNull(Row("TotalDistanciaRecorrida")) Then .TotalDistanciaRecorrida = Row("TotalDistanciaRecorrida")
          If Not IsDBNull(Row("FiguraCveTransporte")) Then .FiguraCveTransporte = Row("FiguraCveTransporte")
          If Not IsDBNull(Row("PesoBrutoTotal")) Then .PesoBrutoTotal = Row("PesoBrutoTotal")
          If Not IsDBNull(Row("UnidadPeso")) Then .UnidadPeso = Row("UnidadPeso")
          If Not IsDBNull(Row("PesoNetoTotal")) Then .PesoNetoTotal = Row("PesoNetoTotal")
          If Not IsDBNull(Row("NumTotalMercancias")) Then .NumTotalMercancias = Row("NumTotalMercancias")
          If Not IsDBNull(Row("CargoPorTasacion")) Then .CargoPorTasacion = Row("CargoPorTasacion")
          If Not IsDBNull(Row("TipoTransporte")) Then .TipoTransporte = Row("TipoTransporte")
          If Not IsDBNull(Row("IdCCP")) Then .IdCCP = Row("IdCCP")
          If Not IsDBNull(Row("RegistroISTMO")) Then .RegistroISTMO = Row("RegistroISTMO")
          If Not IsDBNull(Row("LogisticaInversaRecoleccionDevolucion")) Then .LogisticaInversaRecoleccionDevolucion = Row("LogisticaInversaRecoleccionDevolucion")
          If Not IsDBNull(Row("ComprobanteId")) Then .ComprobanteId = Row("ComprobanteId")

        End With
        'Return Entity
        Return Entity
      Catch ex As Exception
        Throw New Exception(String.Format("GetEntityHeader: {0}", ex.Message))
      End Try
    End Function

#End Region

#Region " Insert "

    ''' <summary>
    ''' Returns whatever Functions.InsertinBook returns for the header field list. The third
    ''' argument is always Nothing here.
    ''' </summary>
    Public Function Insert(ByVal EntityObject As EntityObjects.CLS_ComplementoCartaPorte_Info) As Integer
      Try
        If EntityObject IsNot Nothing Then
          ' The entity's Id is not part of the field list; only the mapped columns are sent.
          Return Functions.InsertinBook(Me.BookName, GetHeaderFieldValues(EntityObject), Nothing, Me.ConnectionString)

        Else : Throw New Exception("No se recibió el parámetro correcto")
        End If
      Catch ex As Exception
        ' A Nothing entity also ends up here, as "Insert: No se recibió el parámetro correcto".
        ' The message is written to the console and then thrown again.
        Dim strerror As String = String.Format("Insert: {0}", ex.Message)
        Console.WriteLine(strerror)
        Throw New Exception(strerror)
      End Try
    End Function

#End Region

#Region " Update "

    Public Function Update(ByVal EntityObject As EntityObjects.CLS_ComplementoCartaPorte_Info) As Integer
      Try
        If EntityObject IsNot Nothing Then
          ' EntityObject.Id picks the record to update, so it must hold the NUM_DOC that
          ' GetEntityObject or GetEntityHeader loaded.
          Return Functions.UpdateinBook(Me.BookName, GetHeaderFieldValues(EntityObject), Nothing, EntityObject.Id, Me.ConnectionString)

        Else : Throw New Exception("No se recibió el parámetro correcto")
        End If
      Catch ex As Exception
        Dim strerror As String = String.Format("Update: {0}", ex.Message)
        Console.WriteLine(strerror)
        Throw New Exception(strerror)
      End Try
    End Function

#End Region

#Region " GetFieldValues "

    ''' <summary>
    ''' Builds the column and value pairs for inserts and updates. The column names match those read
    ''' in GetEntityHeader, except NUM_DOC, which is omitted.
    ''' </summary>
    Private Function GetHeaderFieldValues(ByVal EntityObject As EntityObjects.CLS_ComplementoCartaPorte_Info) As List(Of CLS_FieldValues)
      Try
        Dim MyFieldValues As New List(Of CLS_FieldValues)
        'Set default-value for the "empty" date
        Dim dtinicio As New System.DateTime(1900, 1, 1)

        With EntityObject
          'Group Properties
          MyFieldValues.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("OperacionId", .OperacionId, ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("Version", .Version, ModEnums.FieldType.Cadena))
          MyFieldValues.Add(New CLS_FieldValues("TransporteInternacional", .TransporteInternacional, ModEnums.FieldType.Si_No))
          ' EntradaSalidaMercancia is written only for ENTRADA or SALIDA, as the enum name text,
          ' for example "SALIDA". The Case in GetEntityHeader reads that text back to the same
          ' value. SIN_DEFINIR adds no field at all.
          If .EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA OrElse .EntradaSalidaMercancia = General.CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA Then
            MyFieldValues.Add(New CLS_FieldValues("EntradaSalidaMercancia", .EntradaSalidaMercancia.ToString, ModEnums.FieldType.Valor_Fijo))
          End If
          MyFieldValues.Add(New CLS_FieldValues("ViaEntradaSalida", .ViaEntradaSalida, ModEnums.FieldType.Valor_Fijo))
          MyFieldValues.Add(New CLS_FieldValues("PaisOrigenDestino", .PaisOrigenDestino, ModEnums.FieldType.Valor_Fijo))
          MyFieldValues.Add(New CLS_FieldValues("TotalDistanciaRecorrida", .TotalDistanciaRecorrida, ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("FiguraCveTransporte", .FiguraCveTransporte, ModEnums.FieldType.Valor_Fijo))
          MyFieldValues.Add(New CLS_FieldValues("PesoBrutoTotal", .PesoBrutoTotal, ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("UnidadPeso", .UnidadPeso, ModEnums.FieldType.Valor_Fijo))
          MyFieldValues.Add(New CLS_FieldValues("PesoNetoTotal", .PesoNetoTotal, ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("NumTotalMercancias", .NumTotalMercancias, ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("CargoPorTasacion", .CargoPorTasacion, ModEnums.FieldType._Entero))
          ' TipoTransporte is converted to its integer value before it is stored.
          MyFieldValues.Add(New CLS_FieldValues("TipoTransporte", CInt(.TipoTransporte), ModEnums.FieldType._Entero))
          MyFieldValues.Add(New CLS_FieldValues("IdCCP", .IdCCP, ModEnums.FieldType.Cadena))
          MyFieldValues.Add(New CLS_FieldValues("RegistroISTMO", .RegistroISTMO, ModEnums.FieldType.Si_No))
          MyFieldValues.Add(New CLS_FieldValues("LogisticaInversaRecoleccionDevolucion", .LogisticaInversaRecoleccionDevolucion, ModEnums.FieldType.Si_No))
          MyFieldValues.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, ModEnums.FieldType._Entero))
        End With

        ' The list order follows the Add calls above.
        Return MyFieldValues
      Catch ex As Exception
        Throw New Exception(String.Format("GetHeaderFieldValues: {0}", ex.Message))
      End Try
    End Function

#End Region

  End Class

End Namespace
