' Reads and writes the gConf_ImportVirtual configuration, which is a header naming an origin book
' and a destination book plus detail rows pairing an Origin_Field with a Destination_Field, and
' turns it into one T-SQL batch that copies remote rows into the destination book. Deletes negate
' NUM_DOC, so the entity and lookup queries keep to NUM_DOC > 0. InsertUpdategMaestra splices in
' SQL fragments from the other builders; those fragments name the temporary table #IMP_V_GM and
' variables that only its batch declares. GetCamposDetino and GetCamposOrigenInsertUpdate2 must
' return lists of equal length in matching order.
Option Explicit On
Option Infer Off

Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Data
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clase para el acceso a datos de la tabla gConf_ImportVirtual
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class CLS_gConf_ImportVirtualDAL
        ''' <summary>
        ''' Logical book name handed to the name lookups in the constructor and to InsertinBook and
        ''' UpdateinBook, so inserts and updates address the book by this name rather than by
        ''' HeaderTableName.
        ''' </summary>
        Public Const BookName As String = "gConf_ImportVirtual"
        ''' <summary>
        ''' Table used by every header query and by Delete. It starts equal to BookName and is
        ''' replaced in the constructor only when a global system connection string is configured;
        ''' being a public field, a caller can repoint those queries by assigning it.
        ''' </summary>
        Public HeaderTableName As String = BookName
        ''' <summary>
        ''' Table holding the field-mapping rows. Every detail read, DeleteDET and the helpers that
        ''' build the import SQL use it, so changing it changes which mapping those helpers see.
        ''' </summary>
        Public DetailTableName As String = "gConf_ImportVirtualDET"
        ''' <summary>
        ''' This is the Destination_Field value that marks the source column holding a record's
        ''' status. It is excluded from the insert columns and the UPDATE SET, and drives the rows
        ''' written by GetErroresFenreVik.
        ''' </summary>
        Public CampoErrores As String = "Errores"
#Region "Propiedades y campos"
        Private m_ConnectionString As String
        ''' <summary>
        ''' Connection used by the entity reads, the name check, Insert, Update, both deletes and
        ''' the UUID lookup inside InsertUpdategMaestra. GetSimpleHelpTable, GetBookOrigenDB,
        ''' InsertUpdategMaestra's own queries and the field-list builders read
        ''' PROCNASA.GLOBAL.CONFIG.SystemConnectionString directly, so setting this property does
        ''' not redirect them.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ConnectionString = Value
            End Set
        End Property
#End Region

#Region "Constructor"

        Public Sub New()
            ' The constructor resolves anything only when the global configuration exists and its
            ' system connection string is non-empty. Otherwise ConnectionString stays Nothing and
            ' both table names keep their defaults, so callers must set them before querying. When
            ' both conditions hold, the header name comes from CLS_MAESTRA and the detail name
            ' comes from the DataLayer Functions helper, each keyed by BookName.
            If (Not PROCNASA.GLOBAL.CONFIG Is Nothing) AndAlso (Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                Dim Maestra As New CLS_MAESTRA()
                Me.HeaderTableName = Maestra.GetHeaderTableName(BookName)
                Me.DetailTableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName)
            End If
        End Sub

#End Region

#Region "SELECT"

        ''' <summary>
        ''' Obtiene un mapeo de la tabla a un DataTable
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Try
                ' Lists the live configuration headers; rows whose NUM_DOC was negated by Delete
                ' fail the NUM_DOC > 0 test.
                Dim SqlText As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", Me.HeaderTableName)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlText, Me.ConnectionString)
                ' An empty result comes back as Nothing rather than as an empty table, so callers
                ' must test for Nothing before binding or iterating.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt
                End If

                Return Nothing
            Catch ex As Exception
                ' Most catches in this class share this shape. They prefix the message with the
                ' class and a method name, write it to the console, and rethrow it as a plain
                ' Exception without the original as inner exception. Callers therefore see only
                ' the message text, not the original exception type or stack trace.
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Llena los datos de un objeto CLS_gConf_ImportVirtualInfo
        ''' </summary>
        ''' <param name="Row">Fila a convertir</param>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_gConf_ImportVirtualInfo
            Try

                ' Throwing inside the Try sends control to this method's own Catch. A Nothing row
                ' therefore surfaces as "CLS_gConf_ImportVirtualDAL.GetEntityObject: No recibí los
                ' datos para llenar el objeto entidad."
                If Row Is Nothing Then
                    Throw New Exception("No recibí los datos para llenar el objeto entidad.")
                End If

                Dim Entidad As New CLS_gConf_ImportVirtualInfo

                If Not Row Is Nothing Then
                    With Entidad
                        ' Each named column must exist in the row's table, or the indexer raises
                        ' and the Catch rewraps the error. A DBNull value leaves the property at
                        ' the default of a new entity. Num_Doc becomes Id, and both book IDs are
                        ' read as Double.
                        If Not IsDBNull(Row("Num_Doc")) Then .Id = CInt(Row("Num_Doc"))
                        If Not IsDBNull(Row("Destination_Book")) Then .Destination_Book = CStr(Row("Destination_Book"))
                        If Not IsDBNull(Row("Book_ID_Destino")) Then .Book_ID_Destino = CDbl(Row("Book_ID_Destino"))
                        If Not IsDBNull(Row("Origin_Book")) Then .Origin_Book = CStr(Row("Origin_Book"))
                        If Not IsDBNull(Row("Book_ID_Origin")) Then .Book_ID_Origin = CDbl(Row("Book_ID_Origin"))
                        If Not IsDBNull(Row("Procedure_Name")) Then .Procedure_Name = CStr(Row("Procedure_Name"))
                    End With
                End If

                Return Entidad
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Obtiene un objeto CLS_gConf_ImportVirtualInfo con su detalle
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_gConf_ImportVirtualInfo
            Try
                ' Reads one live header by number. Because of the extra NUM_DOC > 0 test, a
                ' negative Id, such as the value Delete leaves behind, finds nothing.
                Dim SqlText As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", Me.HeaderTableName, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlText, Me.ConnectionString)
                Dim Entidad As New CLS_gConf_ImportVirtualInfo
                ' When no header matches, the entity keeps the defaults of a new
                ' CLS_gConf_ImportVirtualInfo instead of becoming Nothing.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Entidad = GetEntityObject(dt.Rows(0))
                End If

                'Obtengo detalle
                Entidad.Detalle = New List(Of CLS_gConf_ImportVirtualDETInfo)
                ' Detalle is loaded by Id whether or not a header was found. Delete negates only
                ' the header, so the number of a deleted configuration still returns its detail
                ' rows here.
                Entidad.Detalle = GetEntityObjectDET(Id)

                Return Entidad
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Llena los datos de un objeto CLS_gConf_ImportVirtualDETInfo
        ''' </summary>
        ''' <param name="Row">Fila a convertir</param>
        Public Function GetEntityObjectDET(ByVal Row As DataRow) As CLS_gConf_ImportVirtualDETInfo
            Try

                If Row Is Nothing Then
                    Throw New Exception("No recibí los datos para llenar el objeto entidad.")
                End If

                Dim Entidad As New CLS_gConf_ImportVirtualDETInfo

                If Not Row Is Nothing Then
                    With Entidad
                        ' NUM_DOC here is the owning header's number, so all detail entities of
                        ' one configuration share the same Id. The row's idDet column, which
                        ' DeleteDET needs, is not copied.
                        If Not IsDBNull(Row("NUM_DOC")) Then .Id = CInt(Row("NUM_DOC"))
                        If Not IsDBNull(Row("Destination_Field")) Then .Destination_Field = CStr(Row("Destination_Field"))
                        If Not IsDBNull(Row("Origin_Field")) Then .Origin_Field = CStr(Row("Origin_Field"))

                    End With
                End If

                Return Entidad
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetEntityObjectDET(ByVal Id As Integer) As List(Of CLS_gConf_ImportVirtualDETInfo)
            Try
                ' Returns the mapping rows of one configuration as entities, in whatever order the
                ' query yields them, since no ORDER BY is given.
                Dim SqlText As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", Me.DetailTableName, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlText, Me.ConnectionString)

                Dim Entidad As New CLS_gConf_ImportVirtualDETInfo
                Dim Lista As New List(Of CLS_gConf_ImportVirtualDETInfo)
                ' No matching rows gives an empty list, not Nothing; GetEntityObjectDETTable
                ' returns Nothing in the same case.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        Entidad = GetEntityObjectDET(Row)
                        Lista.Add(Entidad)
                    Next
                End If

                Return Lista
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetEntityObjectDETTable(ByVal Id As Integer) As DataTable
            Try
                ' Uses the same filter as the list overload but returns the raw DataTable, or
                ' Nothing when no detail row matches.
                Dim SqlText As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 and NUM_DOC={1}", Me.DetailTableName, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlText, Me.ConnectionString)


                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt
                End If

                Return Nothing
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObjectDET: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function



#End Region

#Region "Existe"
        Public Function ValidarNombreExistente(ByVal ProcedureName As String) As Boolean
            Try
                ' Returns True when no live header uses the name and False when one does, so True
                ' means the name is free. Single quotes are doubled before the name goes inside
                ' the SQL literal; for example a'b is sent as 'a''b' and matched as written.
                Dim SqlText As String = String.Format("SELECT * FROM {0} WHERE Procedure_name = '{1}' AND NUM_DOC > 0", Me.HeaderTableName, Replace(ProcedureName, "'", "''"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlText, Me.ConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return False
                End If

                Return True
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.ValidarNombreExistente: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
#End Region

#Region "INSERT"
        ''' <summary>
        ''' Inserta un objeto CLS_gConf_ImportVirtualInfo en la base de datos
        ''' </summary>
        ''' <param name="gConf_ImportVirtualInfo">objeto CLS_gConf_ImportVirtualInfo</param>
        ''' <returns>Regresa el consecutivo del objeto</returns>
        Public Function Insert(ByVal gConf_ImportVirtualInfo As CLS_gConf_ImportVirtualInfo) As Integer
            Try
                If (Not gConf_ImportVirtualInfo Is Nothing) Then
                    With gConf_ImportVirtualInfo
                        Dim FCollection As New List(Of CLS_FieldValues)
                        With gConf_ImportVirtualInfo
                            ' Header values are passed as name, value and FieldType triples.
                            ' NUM_DOC is not in the list; whatever InsertinBook returns becomes
                            ' this method's result.
                            FCollection.Add(New CLS_FieldValues("Destination_Book", .Destination_Book, ModEnums.FieldType.Texto))
                            FCollection.Add(New CLS_FieldValues("Book_ID_Destino", .Book_ID_Destino, ModEnums.FieldType.Numerico))
                            FCollection.Add(New CLS_FieldValues("Origin_Book", .Origin_Book, ModEnums.FieldType.Texto))
                            FCollection.Add(New CLS_FieldValues("Book_ID_Origin", .Book_ID_Origin, ModEnums.FieldType.Numerico))
                            FCollection.Add(New CLS_FieldValues("Procedure_Name", .Procedure_Name, ModEnums.FieldType.Texto))
                        End With
                        'Detalle
                        Dim FCollectionsDET As New List(Of List(Of CLS_FieldValues))
                        Dim FCollectionDET As List(Of CLS_FieldValues)
                        ' Each detail item becomes its own field list, in Detalle order. A Nothing
                        ' Detalle makes the For Each raise NullReferenceException, which the Catch
                        ' rewraps, so callers must supply at least an empty list.
                        For Each item As CLS_gConf_ImportVirtualDETInfo In gConf_ImportVirtualInfo.Detalle
                            FCollectionDET = New List(Of CLS_FieldValues)
                            With item
                                FCollectionDET.Add(New CLS_FieldValues("Destination_Field", .Destination_Field, ModEnums.FieldType.Texto))
                                FCollectionDET.Add(New CLS_FieldValues("Origin_Field", .Origin_Field, ModEnums.FieldType.Texto))
                            End With
                            FCollectionsDET.Add(FCollectionDET)
                        Next
                        ' The header list and all detail lists go to the shared writer in one
                        ' call, addressed by BookName rather than by HeaderTableName.
                        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FCollection, FCollectionsDET, Me.ConnectionString)
                    End With
                End If

                ' This line is reached only when the argument is Nothing. The Catch below rewraps
                ' it as "CLS_gConf_ImportVirtualDAL.Update: …" no — as
                ' "CLS_gConf_ImportVirtualDAL.Insert: No recibí el parámetro correcto."
                Throw New Exception("No recibí el parámetro correcto.")
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.Insert: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

#End Region

#Region "UPDATE"

        ''' <summary>
        ''' Actualiza los datos de una entidad.
        ''' </summary>
        ''' <param name="gConf_ImportVirtualInfo">objeto CLS_gConf_ImportVirtualInfo</param>
        ''' <returns>Regresa un valor entero</returns>
        Public Function Update(ByVal gConf_ImportVirtualInfo As CLS_gConf_ImportVirtualInfo) As Integer
            Try
                If (Not gConf_ImportVirtualInfo Is Nothing) Then
                    With gConf_ImportVirtualInfo
                        Dim FCollection As New List(Of CLS_FieldValues)
                        With gConf_ImportVirtualInfo
                            FCollection.Add(New CLS_FieldValues("Destination_Book", .Destination_Book, ModEnums.FieldType.Texto))
                            FCollection.Add(New CLS_FieldValues("Book_ID_Destino", .Book_ID_Destino, ModEnums.FieldType.Numerico))
                            FCollection.Add(New CLS_FieldValues("Origin_Book", .Origin_Book, ModEnums.FieldType.Texto))
                            FCollection.Add(New CLS_FieldValues("Book_ID_Origin", .Book_ID_Origin, ModEnums.FieldType.Numerico))
                            FCollection.Add(New CLS_FieldValues("Procedure_Name", .Procedure_Name, ModEnums.FieldType.Texto))
                        End With

                        'Detalle
                        Dim FCollectionsDET As New List(Of List(Of CLS_FieldValues))
                        Dim FCollectionDET As List(Of CLS_FieldValues)
                        For Each item As CLS_gConf_ImportVirtualDETInfo In gConf_ImportVirtualInfo.Detalle
                            FCollectionDET = New List(Of CLS_FieldValues)
                            With item
                                FCollectionDET.Add(New CLS_FieldValues("Destination_Field", .Destination_Field, ModEnums.FieldType.Texto))
                                FCollectionDET.Add(New CLS_FieldValues("Origin_Field", .Origin_Field, ModEnums.FieldType.Texto))
                            End With
                            FCollectionsDET.Add(FCollectionDET)
                        Next
                        ' The lists are built the same way as in Insert. The difference is that
                        ' the header's Id picks the record in UpdateinBook, so Id must hold the
                        ' NUM_DOC read back through GetEntityObject.
                        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FCollection, FCollectionsDET, gConf_ImportVirtualInfo.Id, Me.ConnectionString)
                    End With
                End If
                ' This line is reached only for a Nothing argument, which surfaces as
                ' "CLS_gConf_ImportVirtualDAL.Update: No recibí el parámetro correcto."
                Throw New Exception("No recibí el parámetro correcto.")
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.Update: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

#End Region

#Region "DELETE"
        ''' <summary>
        ''' Elimina un objeto CLS_gConf_ImportVirtualInfo de la base de datos
        ''' </summary>
        ''' <param name="Id">Identificador del registro</param>
        ''' <returns>Regresa un valor entero</returns>
        Public Function Delete(ByVal Id As Integer) As Integer
            ' Soft delete: NUM_DOC is multiplied by -1, so header 7 becomes -7 and drops out of
            ' the NUM_DOC > 0 filters. The value returned is @@RowCount. A second call with 7
            ' matches no row and returns 0, and the detail rows keep their positive NUM_DOC. No
            ' Try surrounds this, so database errors reach the caller unwrapped.
            Dim SqlText As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", Me.HeaderTableName, Id)

            'Borramos en la tabla principal:
            Return CInt(SqlHelper.ExecuteScalar(SqlText, Me.ConnectionString))
        End Function
#End Region

#Region "HELPERS"
        ''' <summary>
        ''' Obtiene un objeto tipo Table para ser usado como datasource de un control de ayuda
        ''' </summary>
        ''' <returns>DataTable</returns>
        Public Function GetSimpleHelpTable() As DataTable
            Try

                ' Feeds a lookup control with the number and procedure name of each live header.
                ' It queries through the global system connection, not through ConnectionString.
                Dim Sql As String = String.Format("SELECT NUM_DOC, PROCEDURE_NAME FROM {0} where num_doc>0", Me.HeaderTableName)
                Return SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetSimpleHelpTable: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetBookOrigenDB(ByVal BookID_Origen As Integer, ByVal ID_Conf As Integer) As DataTable
            Try

                ' Reads the transfer settings for the origin book from dbCONF_TRANSFVIRTUAL:
                ' server, database, schema, table and provider. When no settings row exists, the
                ' method returns Nothing without touching the remote side.
                Dim Sql As String = String.Format("SELECT * FROM dbCONF_TRANSFVIRTUAL where UCVE_BLOQ={0}", BookID_Origen)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim SQLSELECT As String = String.Empty
                Dim SqlCampos As String = String.Empty
                If dt.Rows.Count > 0 Then
                    ' The aliased list from GetCamposOrigen renames each origin column to its
                    ' destination name, so the returned table already carries destination column
                    ' names.
                    SqlCampos = GetCamposOrigen(ID_Conf)
                    ' Sql is overwritten on each pass and executed after the loop, so when several
                    ' settings rows exist, only the last row's query runs.
                    For Each Reg As DataRow In dt.Rows
                        If Reg.Item("PROVEEDORBD") = CLS_Conf_TransfVirtual.ProveedorBDV.SqlServer Then
                            Dim IP_SERVIDOR As String = Reg.Item("USERVIDOR").ToString().Trim()
                            Dim UDATABASE As String = Reg.Item("UDATABASE").ToString().Trim()
                            Dim UTABLESCHEMA As String = Reg.Item("UTABLESCHEMA").ToString().Trim()
                            Dim UTABLE As String = Reg.Item("UTABLE").ToString().Trim()
                            ' SQL Server sources use a four-part name through the linked server
                            ' named in USERVIDOR. Each part sits in brackets after Corchetes has
                            ' doubled any ']' in it.
                            Sql = "SELECT " & SqlCampos & "  FROM [" & Corchetes(IP_SERVIDOR) & "].[" & Corchetes(UDATABASE) & "].[" & Corchetes(UTABLESCHEMA) & "].[" & Corchetes(UTABLE) & "]"
                        Else
                            Dim IP_SERVIDOR As String = Reg.Item("USERVIDOR").ToString().Trim()
                            Dim UDATABASE As String = Reg.Item("UDATABASE").ToString().Trim()
                            Dim UTABLE As String = Reg.Item("UTABLE").ToString().Trim()
                            Dim SERVICE_NAME As String = Reg.Item("SERVICE_NAME").ToString()
                            Dim PROTOCOLO As String = Reg.Item("PROTOCOLO").ToString().Trim()
                            Dim PUERTO As String = Reg.Item("PUERTO").ToString().Trim()
                            Dim UUSUARIO As String = Reg.Item("UUSUARIO").ToString().Trim()
                            ' Other providers go through OPENQUERY on a linked server named
                            ' server-database; for example, USERVIDOR SRV and UDATABASE DB give
                            ' [SRV-DB]. The inner query strips the brackets from the column list
                            ' and qualifies the table with UUSUARIO. Its single quotes are doubled
                            ' because the whole query is embedded as a quoted string.
                            Sql = "SELECT * FROM OPENQUERY([" & Corchetes(IP_SERVIDOR & "-" & UDATABASE) & "],'" & ("SELECT " & SqlCampos.Replace("[", "").Replace("]", "") & " FROM " & UUSUARIO & "." & UTABLE).Replace("'", "''") & "')"
                        End If
                    Next
                    ' The statement runs on the local system connection, and the linked server
                    ' performs the remote read.
                    Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End If

                Return Nothing

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetSimpleHelpTable: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetCamposOrigen(ByVal ID As Integer) As String
            Try
                Dim Campos As String = String.Empty

                ' Unlike the entity reads, this query has no NUM_DOC > 0 test. A positive ID still
                ' returns only live mapping rows, because DeleteDET makes deleted rows negative.
                Dim Sql As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
                Dim dtDest As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                EscaparCamposDetalle(dtDest)
                For Each Reg As DataRow In dtDest.Rows
                    ' Each row yields "[Origin] as [Destination],". For example, origin FOLIO_X
                    ' and destination Folio give "[FOLIO_X] as [Folio],".
                    Campos += "[" & Reg.Item("Origin_Field").ToString() & "] as [" & Reg.Item("Destination_Field").ToString() & "],"
                Next
                ' Mid drops the trailing comma. At least one mapping row is needed: with none,
                ' Campos is empty, the requested length is -1, and Mid raises, which the Catch
                ' rewraps.
                Campos = Mid(Campos, 1, Campos.Length - 1)
                Return Campos
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        Private Shared Function Corchetes(ByVal Nombre As String) As String
            ' Doubles each ']' so that a name can sit inside [ ] as one identifier; for example,
            ' a]b becomes a]]b and is written [a]]b]. Nothing becomes an empty string, which later
            ' renders as [].
            If Nombre Is Nothing Then Return String.Empty
            Return Nombre.Replace("]", "]]")
        End Function

        Private Shared Sub EscaparCamposDetalle(ByVal dt As DataTable)
            If dt Is Nothing Then Return
            ' Escapes Origin_Field and Destination_Field in place, so later DataTable.Select
            ' filters on Destination_Field compare against the escaped text; DBNull values are
            ' left alone. Each builder calls this once, right after reading, and a second call
            ' would double the ']' characters again.
            For Each Row As DataRow In dt.Rows
                If Not IsDBNull(Row("Origin_Field")) Then Row("Origin_Field") = Corchetes(CStr(Row("Origin_Field")))
                If Not IsDBNull(Row("Destination_Field")) Then Row("Destination_Field") = Corchetes(CStr(Row("Destination_Field")))
            Next
        End Sub

#End Region
        Public Function InsertUpdategMaestra(ByVal BookID_Origen As Integer, ByVal ID_Conf As Integer, ByVal BookidDestino As Integer) As Boolean
            Try
                Dim SQLscript As String = String.Empty
                Dim SqlCampos As String = String.Empty
                ' Loads the transfer settings for the origin book. When none exist, nothing is
                ' built and the method returns False.
                Dim sqlConfigOrigen As String = String.Format("SELECT * FROM dbCONF_TRANSFVIRTUAL where UCVE_BLOQ={0}", BookID_Origen)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlConfigOrigen, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Dim ConsulOrien As String = String.Empty
                Dim IP_SERVIDOR As String
                Dim UDATABASE As String
                Dim UTABLESCHEMA As String
                Dim UTABLE As String
                Dim SERVICE_NAME As String
                Dim PROTOCOLO As String
                Dim PUERTO As String
                Dim UUSUARIO As String = String.Empty
                Dim PROVEEDORBD As Integer
                Dim CLS_MaestraDestino As New CLS_MAESTRA()
                Dim TablaDestino As String = CLS_MaestraDestino.GetHeaderTableName(BookidDestino)
                Dim TablaObservaciones As String = CLS_MaestraDestino.GetHeaderTableName("gMaestraObservaciones")
                If dt.Rows.Count > 0 Then
                    ' Each settings row overwrites the connection variables, so the last row
                    ' decides the source. The SqlServer branch fills the schema, and the other
                    ' branch fills the parts used by OPENQUERY.
                    For Each Reg As DataRow In dt.Rows
                        If Reg.Item("PROVEEDORBD") = CLS_Conf_TransfVirtual.ProveedorBDV.SqlServer Then
                            IP_SERVIDOR = Reg.Item("USERVIDOR").ToString().Trim()
                            UDATABASE = Reg.Item("UDATABASE").ToString().Trim()
                            UTABLESCHEMA = Reg.Item("UTABLESCHEMA").ToString().Trim()
                            UTABLE = Reg.Item("UTABLE").ToString().Trim()
                            PROVEEDORBD = Reg.Item("PROVEEDORBD")
                        Else
                            IP_SERVIDOR = Reg.Item("USERVIDOR").ToString().Trim()
                            UDATABASE = Reg.Item("UDATABASE").ToString().Trim()
                            UTABLE = Reg.Item("UTABLE").ToString().Trim()
                            SERVICE_NAME = Reg.Item("SERVICE_NAME").ToString()
                            PROTOCOLO = Reg.Item("PROTOCOLO").ToString().Trim()
                            PUERTO = Reg.Item("PUERTO").ToString().Trim()
                            UUSUARIO = Reg.Item("UUSUARIO").ToString().Trim()
                            PROVEEDORBD = Reg.Item("PROVEEDORBD")

                        End If
                    Next

                    ' Plain origin columns, used both to shape #IMP_V_GM and as the remote SELECT
                    ' list. Because both use the same list, the staging table and the remote
                    ' result line up by position.
                    SqlCampos = GetCamposOrigenInsertUpdate(ID_Conf)
                    Dim Maestra As New CLS_gMaestraInfo.FieldNames
                    Dim DetUuid As CLS_gConf_ImportVirtualDETInfo = GetEntityObjectDET(ID_Conf, Maestra.uuid)
                    ' Finds the origin column holding the UUID through the mapping whose
                    ' Destination_Field equals the master's uuid field name. Without such a
                    ' mapping, a column literally named UUID is assumed.
                    Dim CampoUuid As String = If(DetUuid Is Nothing, "UUID", Corchetes(DetUuid.Origin_Field))

                    'Actualiza Maestra'
                    SQLscript = "DECLARE @primeraAct int" & vbCrLf
                    SQLscript &= "DECLARE @Actualizados int" & vbCrLf
                    SQLscript &= "Declare @SegActualizados int" & vbCrLf
                    ' Counts UUIDs in dbENC plus the destination number, for example dbENC15 for
                    ' book 15. COUNT skips NULLs, so a destination whose UUIDs are all NULL still
                    ' counts 0 and takes the first-load branch.
                    SQLscript &= String.Format("SELECT @primeraAct = COUNT(UUID) FROM dbENC{0}", BookidDestino) & vbCrLf
                    ' The condition 1>2 is false for every row, so SELECT INTO creates an empty
                    ' #IMP_V_GM with the names and types of those columns in dbENCV plus the
                    ' origin number (for example, dbENCV12) and copies no rows.
                    SQLscript &= String.Format("SELECT {0} into #IMP_V_GM from dbENCV{1} where 1>2", SqlCampos, BookID_Origen) & vbCrLf
                    ' INSERT without a column list fills #IMP_V_GM by position from the remote
                    ' SELECT that follows, which uses the same column list.
                    SQLscript &= "INSERT #IMP_V_GM " & vbCrLf

                    ' Oracle sources are read through OPENQUERY on the server-database linked
                    ' server, with unbracketed columns and quotes doubled for the embedded string.
                    ' Any other provider is written as a four-part linked-server name.
                    If PROVEEDORBD = CLS_Conf_TransfVirtual.ProveedorBDV.Oracle Then
                        SQLscript &= "SELECT * FROM OPENQUERY([" & Corchetes(IP_SERVIDOR & "-" & UDATABASE) & "],'" & ("SELECT " & SqlCampos.Replace("[", "").Replace("]", "") & " FROM " & UUSUARIO & "." & UTABLE).Replace("'", "''") & "')" & vbCrLf
                    Else
                        SQLscript &= "SELECT " & SqlCampos & " FROM [" & Corchetes(IP_SERVIDOR) & "].[" & Corchetes(UDATABASE) & "].[" & Corchetes(UTABLESCHEMA) & "].[" & Corchetes(UTABLE) & "]" & vbCrLf
                    End If

                    ' Incremental branch, taken when the destination already holds counted UUIDs:
                    ' matched rows are updated first, then new rows are appended.
                    SQLscript &= "IF (@primeraAct>0) BEGIN" & vbCrLf
                    SQLscript &= String.Format("    UPDATE {0} ", TablaDestino) & vbCrLf
                    ' The fragment from GetUpdateCamposDetino completes this UPDATE with SET, FROM
                    ' and JOIN. It refreshes each destination row whose UUID matches a staged row
                    ' and stamps FHA_CAMBIO and ULTIMOUSR.
                    SQLscript &= String.Format("    {0} ", GetUpdateCamposDetino(ID_Conf, TablaDestino)) & vbCrLf
                    ' New UUIDs must be captured before the INSERT below. Afterwards they would
                    ' already exist in the destination, #NUEVOS_GM would be empty, and the new
                    ' rows would go unstamped. A NULL UUID in the destination makes NOT IN match
                    ' nothing, so no UUID is captured.
                    SQLscript &= String.Format("    SELECT V.[{1}] AS UUID INTO #NUEVOS_GM FROM #IMP_V_GM V where V.[{1}] not in  (select UUID from {0})", TablaDestino, CampoUuid) & vbCrLf
                    SQLscript &= String.Format("    INSERT {0} ({1})  ", TablaDestino, GetCamposDetino(ID_Conf)) & vbCrLf

                    ' The column list and the SELECT list come from two builders that must agree
                    ' in count and order. Staged rows whose UUID already exists are skipped.
                    SQLscript &= String.Format("    SELECT {0} FROM #IMP_V_GM V where V.[{2}] not in  (select UUID from {1})", GetCamposOrigenInsertUpdate2(ID_Conf), TablaDestino, CampoUuid) & vbCrLf
                    ' @@RowCount is read immediately, because the next statement resets it. For
                    ' example, with ten staged rows of which six already exist, it holds 4.
                    SQLscript &= "    SET @Actualizados = @@RowCount" & vbCrLf
                    ' Only the rows inserted in this run get NUM_DOC, CVE_BLOQ and USUARIO set.
                    ' Quotes in the login are doubled so it stays inside the literal.
                    SQLscript &= String.Format("    UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' WHERE UUID IN (SELECT UUID FROM #NUEVOS_GM) ", TablaDestino, BookidDestino, Replace(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                    SQLscript &= "    DROP TABLE #NUEVOS_GM" & vbCrLf
                    ' The destination book's FOL_ACT counter grows by the number of rows just
                    ' appended, so four new rows raise it by 4.
                    SQLscript &= String.Format("    UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT+ @Actualizados) WHERE CVE_BLOQ = {0}", BookidDestino) & vbCrLf
                    SQLscript &= ""
                    ' Observation rows are appended inside the same IF block. They reuse #IMP_V_GM
                    ' and the @SegActualizados declared at the top of the script, and the
                    ' empty-string appends around them add nothing.
                    SQLscript &= GetErroresFenreVik(ID_Conf)
                    SQLscript &= ""
                    ' First-load branch: staged rows not yet in dbENC plus the destination number
                    ' are inserted. The stamping UPDATE that follows has no WHERE, so it touches
                    ' every row of the destination table.
                    SQLscript &= "END ELSE BEGIN" & vbCrLf
                    SQLscript &= String.Format("    INSERT {0} ({1})  ", TablaDestino, GetCamposDetino(ID_Conf)) & vbCrLf
                    SQLscript &= String.Format("    SELECT {0} FROM #IMP_V_GM V where V.[{2}] not in  (select UUID from dbENC{1})", GetCamposOrigenInsertUpdate2(ID_Conf), BookidDestino, CampoUuid) & vbCrLf
                    SQLscript &= "    SET @Actualizados = @@RowCount" & vbCrLf
                    SQLscript &= String.Format("    UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' ", TablaDestino, BookidDestino, Replace(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                    ' Here FOL_ACT is set to the inserted count rather than increased; for
                    ' example, loading ten rows sets it to 10.
                    SQLscript &= String.Format("    UPDATE dbCONF_BLOQ SET FOL_ACT =  @Actualizados WHERE CVE_BLOQ = {0}", BookidDestino) & vbCrLf
                    SQLscript &= ""
                    SQLscript &= GetErroresFenreVik(ID_Conf)
                    SQLscript &= ""
                    SQLscript &= "END" & vbCrLf
                    ' #IMP_V_GM is dropped after either branch. #NUEVOS_GM exists only in the
                    ' incremental branch and is dropped inside it.
                    SQLscript &= "DROP TABLE #IMP_V_GM" & vbCrLf

                    ' The script is sent as one batch, so the declared variables and the temporary
                    ' tables stay in scope across all its statements.
                    SqlHelper.ExecuteNonQuery(SQLscript, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                    Return True
                End If

                ' False means only that no settings row exists for the origin book; failures raise
                ' instead.
                Return False
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.InsertUpdategMaestra: {0}", ex.Message)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetCamposOrigenInsertUpdate(ByVal ID As Integer) As String
            Try
                Dim Campos As String = String.Empty
                Dim Maestra As New CLS_gMaestraInfo.FieldNames
                ' Returns the origin columns as " [A], [B]" after the trailing comma is removed.
                ' An empty mapping makes Mid raise, as in GetCamposOrigen.
                Dim Sql As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
                Dim dtDest As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                EscaparCamposDetalle(dtDest)
                Dim FechaTimbrdo As String = String.Empty
                For Each Reg As DataRow In dtDest.Rows
                    Campos &= " [" & Reg.Item("Origin_Field").ToString() & "],"
                Next
                Campos = Mid(Campos, 1, Campos.Length - 1)
                Return Campos
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigenInsertUpdate: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetCamposOrigenInsertUpdate2(ByVal ID As Integer) As String
            Try
                ' Builds the SELECT expressions over #IMP_V_GM, aliased V, that feed the INSERT
                ' into the destination. There is one expression per recognised mapping row, in
                ' query order, followed by generated Año, Mes, AgrupacionId and Cancelado values
                ' when those fields are not mapped.
                Dim Campos As String = String.Empty
                Dim ConfBussines As New CLS_GeneralConfigInfo
                Dim ObjBusiness As New CLS_GeneralConfigBAL
                Dim Maestra As New CLS_gMaestraInfo.FieldNames
                Dim BookOriegen As String = String.Empty
                ' TipoFecha in the general configuration decides which date column drives Año and
                ' Mes.
                ConfBussines = ObjBusiness.GetGeneralConfig()
                Dim CampoOrigenAgrupacion As String = String.Empty
                Dim ObjMaestra As New CLS_MAESTRA
                Dim BookAgrupacion As String = ObjMaestra.GetHeaderTableName("gAgrupaciones")
                Dim Sql As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
                Dim dtDest As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                EscaparCamposDetalle(dtDest)
                Dim ArrayRows() As DataRow
                Dim CampoOrigenANIO As String
                Dim CampoOrigenMes As String
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Año))
                If ArrayRows.Length > 0 Then
                    CampoOrigenANIO = CStr(ArrayRows(0).Item("Origin_Field"))
                Else
                    CampoOrigenANIO = String.Empty
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Mes))
                If ArrayRows.Length > 0 Then
                    CampoOrigenMes = CStr(ArrayRows(0).Item("Origin_Field"))
                Else
                    CampoOrigenMes = String.Empty
                End If

                ' The chosen date mapping must exist. Without it, ArrayRows is empty and
                ' ArrayRows(0) raises, which the Catch rewraps.
                If ConfBussines.TipoFecha = "Fecha de Timbrado" Then
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.FechaTimbrado))
                    BookOriegen = CStr(ArrayRows(0).Item("Origin_Field"))
                Else
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.FechaFacturacion))
                    BookOriegen = CStr(ArrayRows(0).Item("Origin_Field"))
                End If
                ' Each branch below emits one expression for its row, and the Errores row emits
                ' none. GetCamposDetino lists every non-Errores destination column, so each
                ' non-Errores mapping must fall under one of these branches for the two lists to
                ' keep equal counts.
                For Each Reg As DataRow In dtDest.Rows
                    If Reg.Item("Destination_Field").ToString() = Maestra.Origen Then
                        ' Origen maps PROVEEDOR and ACREEDOR to Proveedores and CLIENTE to
                        ' Clientes; any other value passes through unchanged.
                        Campos += "CASE WHEN V.[" & Reg.Item("Origin_Field").ToString() & "]='PROVEEDOR' THEN  'Proveedores' WHEN V.[" & Reg.Item("Origin_Field").ToString() & "] ='CLIENTE' THEN 'Clientes' WHEN V.[" & Reg.Item("Origin_Field").ToString() & "] ='ACREEDOR' THEN 'Proveedores' ELSE V.[" & Reg.Item("Origin_Field").ToString() & "] END,"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.TipoComprobante Then
                        ' TipoComprobante maps I, E, P and T to ingreso, egreso, pago and
                        ' traslado. There is no ELSE, so any other code becomes NULL.
                        Campos += "CASE WHEN V.[" & Reg.Item("Origin_Field").ToString() & "]='I' THEN  'ingreso' WHEN V.[" & Reg.Item("Origin_Field").ToString() & "] ='E' THEN 'egreso' WHEN V.[" & Reg.Item("Origin_Field").ToString() & "] ='P' THEN 'pago' WHEN V.[" & Reg.Item("Origin_Field").ToString() & "]='T' then 'traslado' END,"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.FechaCambioEstatus Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaCancelacion Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaUltSAT Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaFacturacion Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaGeneracionPoliza Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaIniSAT Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaPago Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaTimbrado Then
                        ' Style 120 renders a date as text in the form yyyy-mm-dd hh:mi:ss, and
                        ' VARCHAR(19) holds exactly that length.
                        Campos += "CONVERT(VARCHAR(19), V.[" & Reg.Item("Origin_Field").ToString() & "], 120),"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Iva Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Subtotal Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Total Or
                            Reg.Item("Destination_Field").ToString() = Maestra.TipoDeCambio Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Descuento Or
                            Reg.Item("Destination_Field").ToString() = Maestra.ISHImporte Or
                            Reg.Item("Destination_Field").ToString() = Maestra.ISHPorcentaje Or
                            Reg.Item("Destination_Field").ToString() = Maestra.MontoPago Or
                            Reg.Item("Destination_Field").ToString() = Maestra.PolizaGenerada Or
                            Reg.Item("Destination_Field").ToString() = Maestra.IdPDF Or
                            Reg.Item("Destination_Field").ToString() = Maestra.IsValid Or
                            Reg.Item("Destination_Field").ToString() = Maestra.CanceladoContabilizado Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Sucursal Then
                        ' Numeric and flag fields have NULL replaced by 0.
                        Campos += "ISNULL(V.[" & Reg.Item("Origin_Field").ToString() & "],0),"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Folio Or
                            Reg.Item("Destination_Field").ToString() = Maestra.RFCEmisor Or
                            Reg.Item("Destination_Field").ToString() = Maestra.RazonSocialEmisor Or
                            Reg.Item("Destination_Field").ToString() = Maestra.RFCReceptor Or
                            Reg.Item("Destination_Field").ToString() = Maestra.RazonSocialReceptor Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Serie Or
                            Reg.Item("Destination_Field").ToString() = Maestra.uuid Or
                            Reg.Item("Destination_Field").ToString() = Maestra.XML Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Moneda Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Informacion Or
                            Reg.Item("Destination_Field").ToString() = Maestra.ClaveNomina Or
                            Reg.Item("Destination_Field").ToString() = Maestra.TipoNomina Or
                            Reg.Item("Destination_Field").ToString() = Maestra.PeriodicidadPago Or
                            Reg.Item("Destination_Field").ToString() = Maestra.AcuseCancelado Or
                            Reg.Item("Destination_Field").ToString() = Maestra.Version Or
                            Reg.Item("Destination_Field").ToString() = Maestra.FormaDePago Or
                            Reg.Item("Destination_Field").ToString() = Maestra.MetodoDePago Or
                            Reg.Item("Destination_Field").ToString() = Maestra.TipoNomina Or
                            Reg.Item("Destination_Field").ToString() = Maestra.EstatusSAT Or
                            Reg.Item("Destination_Field").ToString() = Maestra.LugarExpedicion Then
                        ' Text fields are copied unchanged from the staged row.
                        Campos += "V.[" & Reg.Item("Origin_Field").ToString() & "],"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Año Then
                        ' Año is derived from the date chosen by TipoFecha, not from the origin
                        ' column mapped to Año.
                        Campos += String.Format(" YEAR(CONVERT(VARCHAR(19), V.[{0}], 120)),", BookOriegen)
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Mes Then
                        ' Mes is derived from the same chosen date. MONTH gives 1 to 12, and the
                        ' CASE turns that number into the Spanish month name, so 3 becomes Marzo.
                        Campos += String.Format(" CASE WHEN MONTH (V.[{1}])=1 THEN 'Enero' ", Maestra.Mes, BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=2 THEN 'Febrero' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=3 THEN 'Marzo' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=4 THEN 'Abril' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=5 THEN 'Mayo' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=6 THEN 'Junio' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=7 THEN 'Julio' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=8 THEN 'Agosto' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=9 THEN 'Septiembre' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=10 THEN 'Octubre' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=11 THEN 'Noviembre' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=12 THEN 'Diciembre' ", BookOriegen)
                        Campos += " END,"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.AgrupacionId Then
                        ' AgrupacionId is a TOP 1 NUM_DOC from the gAgrupaciones table whose
                        ' ORIGEN and TipoComprobante match the translated values and whose Nombre
                        ' is 'Sin clasificar'. Both Origen and TipoComprobante must be mapped, or
                        ' ArrayRows(0) raises. Codes outside the CASE lists become NULL and find
                        ' no group.
                        ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Origen))
                        Campos += String.Format(" (SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE ", Maestra.AgrupacionId, BookAgrupacion)
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'CLIENTE'   THEN 'Clientes' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(" END ") & vbCrLf
                        Campos += String.Format(" AND TipoComprobante=CASE ")
                        ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.TipoComprobante))
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'I' THEN 'ingreso' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'E' THEN 'egreso' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'P' THEN 'pago' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN V.[{0}] = 'T' THEN 'traslado' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(" END AND Nombre ='Sin clasificar'),")
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Cancelado Then
                        ' Cancelado becomes 1 for CANCELADO and 0 for VIGENTE or any other value,
                        ' NULL included.
                        Campos += String.Format(" CASE WHEN V.[{0}]='VIGENTE' THEN 0 WHEN V.[{0}]='CANCELADO' THEN 1 ELSE 0 END,", Reg.Item("Origin_Field"))
                    End If
                Next
                ' Unmapped Año, Mes, AgrupacionId and Cancelado are appended in this order, which
                ' is the same order GetCamposDetino uses to append their column names.
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Año))
                If ArrayRows.Length = 0 Then
                    Campos += String.Format(" YEAR(CONVERT(VARCHAR(19), V.[{0}], 120)),", BookOriegen)
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Mes))
                If ArrayRows.Length = 0 Then
                    Campos += String.Format(" CASE WHEN MONTH (V.[{1}])=1 THEN 'Enero' ", Maestra.Mes, BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=2 THEN 'Febrero' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=3 THEN 'Marzo' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=4 THEN 'Abril' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=5 THEN 'Mayo' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=6 THEN 'Junio' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=7 THEN 'Julio' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=8 THEN 'Agosto' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=9 THEN 'Septiembre' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=10 THEN 'Octubre' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=11 THEN 'Noviembre' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=12 THEN 'Diciembre' ", BookOriegen)
                    Campos += " END,"
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.AgrupacionId))
                If ArrayRows.Length = 0 Then
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Origen))
                    Campos += String.Format(" (SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE ", Maestra.AgrupacionId, BookAgrupacion)
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'CLIENTE'   THEN 'Clientes' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(" END")
                    Campos += String.Format(" AND TipoComprobante=CASE")
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}' ", Maestra.TipoComprobante))
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'I' THEN 'ingreso' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'E' THEN 'egreso' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'P' THEN 'pago' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN V.[{0}] = 'T' THEN 'traslado' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(" END AND Nombre ='Sin clasificar'),")
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Cancelado))
                If ArrayRows.Length = 0 Then
                    ' An unmapped Cancelado is inserted as 0.
                    Campos += String.Format("0,")
                End If
                Campos = Mid(Campos, 1, Campos.Length - 1)
                Return Campos
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigenInsertUpdate: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetUpdateCamposDetino(ByVal ID As Integer, ByVal BookDestino As String) As String
            Try
                Dim Maestra As New CLS_gMaestraInfo.FieldNames
                Dim Campos As String = String.Empty
                ' Builds the tail of the UPDATE that InsertUpdategMaestra starts: a SET list, the
                ' audit columns, and a FROM clause joining the destination (GM) to #IMP_V_GM (BV)
                ' on UUID. BookDestino must name the same table as that UPDATE.
                Dim Sql As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
                Dim dtDest As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                EscaparCamposDetalle(dtDest)
                Dim ConfBussines As New CLS_GeneralConfigInfo
                Dim ObjBusiness As New CLS_GeneralConfigBAL
                Dim CampoUUID As String = String.Empty
                Dim CampoOrigenUUID As String = String.Empty
                Dim BookOriegen As String = String.Empty
                Dim ObjMaestra As New CLS_MAESTRA
                Dim BookAgrupacion As String = ObjMaestra.GetHeaderTableName("gAgrupaciones")
                ConfBussines = ObjBusiness.GetGeneralConfig()
                Dim ArrayRows() As DataRow
                ' Makes the same TipoFecha choice as GetCamposOrigenInsertUpdate2 and has the same
                ' requirement that the chosen date mapping exists.
                If ConfBussines.TipoFecha = "Fecha de Timbrado" Then
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.FechaTimbrado))
                    BookOriegen = CStr(ArrayRows(0).Item("Origin_Field"))
                Else
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.FechaFacturacion))
                    BookOriegen = CStr(ArrayRows(0).Item("Origin_Field"))
                End If
                Campos += "SET "
                For Each Reg As DataRow In dtDest.Rows
                    ' The UUID mapping is not assigned; it becomes the join key, with the
                    ' destination side taken from Destination_Field and the origin side from
                    ' Origin_Field. The Errores mapping is skipped entirely. Without a UUID
                    ' mapping, both names stay empty and the join reads GM.[] = BV.[].
                    If Reg.Item("Destination_Field").ToString() = Maestra.uuid Then
                        CampoUUID = Reg.Item("Destination_Field").ToString()
                        CampoOrigenUUID = Reg.Item("Origin_Field").ToString()
                    ElseIf Reg.Item("Destination_Field").ToString() = Me.CampoErrores Then

                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.FechaCambioEstatus Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaCancelacion Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaUltSAT Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaFacturacion Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaGeneracionPoliza Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaIniSAT Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaPago Or
                        Reg.Item("Destination_Field").ToString() = Maestra.FechaTimbrado Then
                        ' Dates, Origen, TipoComprobante, Año, Mes, AgrupacionId and Cancelado use
                        ' the same conversions as the insert expressions, here prefixed with the
                        ' target column and reading from BV.
                        Campos += String.Format(" [{0}]= CONVERT(VARCHAR(19),  BV.[{1}], 120),", Reg.Item("Destination_Field").ToString(), Reg.Item("Origin_Field").ToString())
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Origen Then
                        Campos += String.Format("  [{0}]=CASE WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "]='PROVEEDOR' THEN  'Proveedores' WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "] ='CLIENTE' THEN 'Clientes' WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "] ='ACREEDOR' THEN 'Proveedores' ELSE BV.[" & Reg.Item("Origin_Field").ToString() & "] END,", Reg.Item("Destination_Field").ToString())
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.TipoComprobante Then
                        Campos += String.Format(" [{0}]=CASE WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "]='I' THEN  'ingreso' WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "] ='E' THEN 'egreso' WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "] ='P' THEN 'pago' WHEN BV.[" & Reg.Item("Origin_Field").ToString() & "]='T' then 'traslado' END,", Reg.Item("Destination_Field").ToString())
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Año Then
                        Campos += String.Format(" [{0}]=YEAR(CONVERT(VARCHAR(19), BV.[{1}], 120)),", Maestra.Año, BookOriegen)
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Mes Then
                        Campos += String.Format(" [{0}]=CASE WHEN MONTH (BV.[{1}])=1 THEN 'Enero' ", Maestra.Mes, BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=2 THEN 'Febrero' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=3 THEN 'Marzo' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=4 THEN 'Abril' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=5 THEN 'Mayo' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=6 THEN 'Junio' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=7 THEN 'Julio' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=8 THEN 'Agosto' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=9 THEN 'Septiembre' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=10 THEN 'Octubre' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=11 THEN 'Noviembre' ", BookOriegen)
                        Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=12 THEN 'Diciembre' ", BookOriegen)
                        Campos += " END,"
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.AgrupacionId Then
                        ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Origen))
                        Campos += String.Format(" [{0}]=(SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE", Maestra.AgrupacionId, BookAgrupacion)
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'CLIENTE'   THEN 'Clientes' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(" END") & vbCrLf
                        Campos += String.Format(" AND TipoComprobante=CASE")
                        ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.TipoComprobante))
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'I' THEN 'ingreso' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'E' THEN 'egreso' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'P' THEN 'pago' ", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'T' THEN 'traslado'", ArrayRows(0).Item("Origin_Field"))
                        Campos += String.Format(" END AND Nombre ='Sin clasificar'),")
                    ElseIf Reg.Item("Destination_Field").ToString() = Maestra.Cancelado Then
                        Campos += String.Format("[{0}] = CASE WHEN BV.[{1}]='VIGENTE' THEN 0 WHEN BV.[{1}]='CANCELADO' THEN 1 ELSE 0 END,", Maestra.Cancelado, Reg.Item("Origin_Field"))
                    Else
                        ' Any other mapping is copied straight across. Unlike the insert builder,
                        ' this branch catches every remaining field, so all mapped fields except
                        ' UUID and Errores are updated.
                        Campos += String.Format(" [{0}]=BV.[{1}],", Reg.Item("Destination_Field").ToString(), Reg.Item("Origin_Field").ToString())
                    End If
                Next
                ' Unmapped Año, Mes, AgrupacionId and Cancelado are still assigned, so matched
                ' rows get recalculated values on each import, and Cancelado falls back to 0.
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Año))
                If ArrayRows.Length = 0 Then
                    Campos += String.Format(" [{0}]=YEAR(CONVERT(VARCHAR(19), BV.[{1}], 120)),", Maestra.Año, BookOriegen)
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Mes))
                If ArrayRows.Length = 0 Then
                    Campos += String.Format(" [{0}]=CASE WHEN MONTH (BV.[{1}])=1 THEN 'Enero' ", Maestra.Mes, BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=2 THEN 'Febrero' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=3 THEN 'Marzo' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=4 THEN 'Abril' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=5 THEN 'Mayo' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=6 THEN 'Junio' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=7 THEN 'Julio' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=8 THEN 'Agosto' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=9 THEN 'Septiembre' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=10 THEN 'Octubre' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=11 THEN 'Noviembre' ", BookOriegen)
                    Campos += String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=12 THEN 'Diciembre' ", BookOriegen)
                    Campos += " END,"
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.AgrupacionId))
                If ArrayRows.Length = 0 Then
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Origen))
                    Campos += String.Format(" [{0}]=(SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE", Maestra.AgrupacionId, BookAgrupacion) & vbCrLf
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'CLIENTE'   THEN 'Clientes' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(" END") & vbCrLf
                    Campos += String.Format(" AND TipoComprobante=CASE") & vbCrLf
                    ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.TipoComprobante))
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'I' THEN 'ingreso' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'E' THEN 'egreso' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'P' THEN 'pago' ", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(vbTab & "WHEN BV.[{0}] = 'T' THEN 'traslado'", ArrayRows(0).Item("Origin_Field"))
                    Campos += String.Format(" END AND Nombre ='Sin clasificar'),")
                End If
                ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.Cancelado))
                If ArrayRows.Length = 0 Then
                    Campos += String.Format("[{0}] = 0,", Maestra.Cancelado)
                End If
                ' FHA_CAMBIO and ULTIMOUSR close the SET list, which is why every earlier item can
                ' end with a comma. The login's quotes are doubled so that it stays inside the
                ' literal.
                Campos += String.Format("FHA_CAMBIO =getdate(), ULTIMOUSR ='{0}'", Replace(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                ' The WHERE repeats the join condition; destination rows with no staged match are
                ' left untouched.
                Campos += String.Format("    FROM {0} GM INNER JOIN #IMP_V_GM BV ON GM.[{1}] = BV.[{2}] WHERE GM.[{1}] = BV.[{2}]", BookDestino, CampoUUID, CampoOrigenUUID)

                Return Campos
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetCamposDetino(ByVal ID As Integer) As String
            Try
                Dim Maestra As New CLS_gMaestraInfo.FieldNames
                Dim Campos As String = String.Empty
                Dim Sql As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
                Dim dtDest As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                EscaparCamposDetalle(dtDest)
                ' Lists destination columns in query order and leaves out the Errores mapping,
                ' whose value goes to the observations table instead.
                For Each Reg As DataRow In dtDest.Rows
                    If (Reg.Item("Destination_Field") <> Me.CampoErrores) Then
                        Campos = Campos & "[" & Reg.Item("Destination_Field").ToString() & "],"
                    End If
                Next
                ' Contains looks for the whole bracketed name in the list, and
                ' GetCamposOrigenInsertUpdate2 tests for an exact Destination_Field. Both must
                ' agree on whether the column is appended, or the INSERT column counts differ.
                If Not Campos.Contains("[" & Maestra.Año & "]") Then
                    Campos = Campos & "[" & Maestra.Año & "],"
                End If
                If Not Campos.Contains("[" & Maestra.Mes & "]") Then
                    Campos = Campos & "[" & Maestra.Mes & "],"
                End If
                If Not Campos.Contains("[" & Maestra.AgrupacionId & "]") Then
                    Campos = Campos & "[" & Maestra.AgrupacionId & "],"
                End If
                If Not Campos.Contains("[" & Maestra.Cancelado & "]") Then
                    Campos = Campos & "[" & Maestra.Cancelado & "],"
                End If
                Campos = Mid(Campos, 1, Campos.Length - 1)
                Return Campos
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function DeleteDET(ByVal Id As Integer, ByVal IdDET As Integer) As Integer
            ' Soft-deletes one mapping row of header Id by negating its NUM_DOC. For example, row
            ' idDet 3 of header 7 moves to NUM_DOC -7 and drops out of the positive-number detail
            ' reads. The affected row count is returned, and no Try surrounds the call.
            Dim SqlText As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1} and idDet={2}; SELECT @@RowCount ", Me.DetailTableName, Id, IdDET)

            'Borramos en la tabla de detalle:
            Return CInt(SqlHelper.ExecuteScalar(SqlText, Me.ConnectionString))
        End Function
        Public Function GetEntityObjectDET(ByVal Id As Integer, ByVal CampoOrigen As String) As CLS_gConf_ImportVirtualDETInfo
            Try
                ' Despite the parameter name, the value is matched against Destination_Field.
                ' InsertUpdategMaestra passes the master's uuid field name here to learn which
                ' origin column carries the UUID. Quotes are doubled before the value enters the
                ' literal.
                Dim SqlText As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0 and Destination_Field='{2}'", Me.DetailTableName, Id, Replace(CampoOrigen, "'", "''"))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlText, Me.ConnectionString)

                Dim Entidad As New CLS_gConf_ImportVirtualDETInfo
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' With several matches, the loop keeps overwriting Entidad, so the last row
                    ' returned wins.
                    For Each Row As DataRow In dt.Rows
                        Entidad = GetEntityObjectDET(Row)
                    Next
                Else
                    ' No match returns Nothing, and InsertUpdategMaestra tests for that before
                    ' using the result.
                    Return Nothing
                End If

                Return Entidad
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
        Public Function GetErroresFenreVik(ByVal ID As Integer) As String
            Try
                Dim Maestra As New CLS_gMaestraInfo.FieldNames
                Dim ObjMaestra As New CLS_MAESTRA
                ' Builds the observation-logging SQL spliced into InsertUpdategMaestra's batch.
                ' The fragment relies on that batch's #IMP_V_GM and @SegActualizados. The
                ' observations book is resolved twice: once for its physical table and once for
                ' the book Id written to CVE_BLOQ and dbCONF_BLOQ.
                Dim TablaObservaciones As String = ObjMaestra.GetHeaderTableName("gMaestraObservaciones")
                Dim CLS_BookinfoObserv As New CLS_BookInfo
                Dim CLS_bookObserv As New CLS_Book
                CLS_BookinfoObserv = CLS_bookObserv.GetBook("gMaestraObservaciones")
                Dim BookIdObserv As Integer = CLS_BookinfoObserv.Id
                Dim SqlGetcamposOrigen As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
                Dim dtDest As DataTable = SqlHelper.ExecuteDatatable(SqlGetcamposOrigen, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                EscaparCamposDetalle(dtDest)
                Dim SQLErrores As String = String.Empty
                Dim ArrayRows() As DataRow
                For Each Reg As DataRow In dtDest.Rows
                    ' A fragment is produced for each mapping row whose Destination_Field equals
                    ' CampoErrores. With no such row, the result is an empty string and nothing is
                    ' logged.
                    If Reg.Item("Destination_Field") = Me.CampoErrores Then
                        ' The UUID mapping must exist, or ArrayRows(0) raises and the Catch
                        ' rewraps the error.
                        ArrayRows = dtDest.Select(String.Format("Destination_Field='{0}'", Maestra.uuid))
                        SQLErrores += String.Format("INSERT {0} ([UUID],[Observaciones1])  ", TablaObservaciones) & vbCrLf
                        ' Staged rows whose status is anything other than ACEPTADA or VIGENTE are
                        ' logged with their UUID. A NULL status fails both comparisons and is not
                        ' logged.
                        SQLErrores += String.Format("SELECT V.[{0}],V.[{1}] FROM #IMP_V_GM  V where  V.[{1}]<>'ACEPTADA' and  V.[{1}]<>'VIGENTE'", ArrayRows(0).Item("Origin_Field"), Reg.Item("Origin_Field"), TablaObservaciones) & vbCrLf
                        ' The count is taken right after the INSERT, before the next statement
                        ' resets @@RowCount.
                        SQLErrores += "SET @SegActualizados = @@RowCount" & vbCrLf
                        ' This UPDATE has no WHERE, so every row of the observations table gets
                        ' NUM_DOC = CVE_ENC, the observations book Id and the current login.
                        SQLErrores += String.Format("UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}'", TablaObservaciones, BookIdObserv, Replace(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                        ' FOL_ACT for the observations book grows by this run's logged count.
                        SQLErrores += String.Format("UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT + @SegActualizados) WHERE CVE_BLOQ = {0}", BookIdObserv) & vbCrLf
                    End If
                Next


                Return SQLErrores
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_gConf_ImportVirtualDAL.GetErroresFenreVik: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function
    End Class

End Namespace
