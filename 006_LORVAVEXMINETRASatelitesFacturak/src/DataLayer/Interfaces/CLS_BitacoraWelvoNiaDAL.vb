' Converts "BitacoraWelvoNia" records between DataRows or entity objects and the book's storage
' table. Each method first asks CLS_MAESTRA, built with this instance's connection string, for the
' table name and stores it in HeaderTableName. Reads and deletes then run SQL against that table
' directly. Inserts and updates instead hand a field list, keyed by book name, to the eBOOK
' InsertinBook and UpdateinBook functions. A deleted row stays in the table with a negated
' num_doc, and the Id lookup skips it.
Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Reads and writes records of the "BitacoraWelvoNia" book. The table name is looked up
    ''' again on every call, and when none is found the methods return Nothing, which is 0 for the
    ''' Integer ones.
    ''' </summary>
    Public Class CLS_BitacoraWelvoNiaDAL

        ''' <summary>
        ''' Key passed both to GetHeaderTableName and to InsertinBook/UpdateinBook; the methods read
        ''' it through the Overridable BookName property, so a subclass that overrides BookName
        ''' redirects every call.
        ''' </summary>
        Public Const m_BookName As String = "BitacoraWelvoNia"

        ''' <summary>
        ''' Overwritten by each method call, so it only reflects the most recent lookup made by this
        ''' instance.
        ''' </summary>
        Private HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Holds the column names used to index DataRows and to label insert/update fields; it is
        ''' read back through the typed FieldName property.
        ''' </summary>
        Private m_fieldNames As Object = New EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo.FieldNames
        Private m_ConnectionString As String




        Public Sub New()


            ' When the global connection string is empty or whitespace, m_ConnectionString stays
            ' Nothing and the caller must assign ConnectionString before any call.
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

        End Sub

#Region "PROPERTIES"
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Overridable ReadOnly Property FieldName() As EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo.FieldNames
            Get
                Return m_fieldNames
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Copies each non-DBNull column into a new entity, leaving properties at their defaults
        ''' for DBNull columns; the row is only read after the table-name lookup succeeds, and a row
        ''' lacking any named column makes the DataRow indexer throw, which is rethrown as a plain
        ''' Exception carrying just the message.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo

            Try

                Dim HeadersDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = HeadersDAL.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then


                    Dim entinfo As New EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo
                    With entinfo


                        If Not (IsDBNull(Row(FieldName.Id))) Then .Id = CType(Row(FieldName.Id), Integer)
                        If Not (IsDBNull(Row(FieldName.FechaDeEvento))) Then .FechaDeEvento = CType(Row(FieldName.FechaDeEvento), DateTime)
                        If Not (IsDBNull(Row(FieldName.Origen))) Then .Origen = CType(Row(FieldName.Origen), String)
                        If Not (IsDBNull(Row(FieldName.Evento))) Then .Evento = CType(Row(FieldName.Evento), String)
                        If Not (IsDBNull(Row(FieldName.Descripcion))) Then .Descripcion = CType(Row(FieldName.Descripcion), String)
                        If Not (IsDBNull(Row(FieldName.UsuarioEvento))) Then .UsuarioEvento = CType(Row(FieldName.UsuarioEvento), String)
                        ' The column key is FieldName.Messsage while the entity property is
                        ' Message; both names are used as they stand.
                        If Not (IsDBNull(Row(FieldName.Messsage))) Then .Message = CType(Row(FieldName.Messsage), String)
                    End With
                    Return entinfo
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function


        ''' <summary>
        ''' Fetches the row whose num_doc equals Id and is positive, and maps the first match
        ''' through the DataRow overload, which repeats the table lookup. Example: after Delete(15)
        ''' sets num_doc to -15, GetEntityObjects(15) finds no row and returns Nothing; an Id of 0
        ''' or below never matches.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo

            Try

                Dim HeadersDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = HeadersDAL.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then

                    Dim dtb As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0 and num_doc = '{1}' ", HeaderTableName, Id), ConnectionString)
                    If (Not dtb Is Nothing) AndAlso (dtb.Rows.Count > 0) Then
                        Return GetEntityObjects(dtb.Rows(0))
                    End If
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return Nothing
        End Function


        ''' <summary>
        ''' Sends every entity property except Id to InsertinBook and returns its result; a Nothing
        ''' entity or an empty table name returns 0.
        ''' </summary>
        Public Function Insert(ByVal BitacoraInfo As EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo) As Integer
            Try
                Dim HeadersDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = HeadersDAL.GetHeaderTableName(BookName)

                If (Not BitacoraInfo Is Nothing) Then

                    With BitacoraInfo

                        '-------------------------------------------------------
                        '---HEADER FIELDS----
                        Dim headerFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                        ' CStr formats the date by the current culture, so the text InsertinBook
                        ' receives depends on the machine's regional settings.
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.FechaDeEvento, CStr(.FechaDeEvento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FT_DATETIME))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Origen, .Origen))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Evento, .Evento))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Descripcion, .Descripcion))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.UsuarioEvento, .UsuarioEvento))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Messsage, .Message))
                        '-------------------------------------------------------

                        If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, headerFields, , ConnectionString)
                        End If
                    End With
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the same field list as Insert; the record to change is identified only by .Id,
        ''' passed separately to UpdateinBook, and Id itself is not among the fields.
        ''' </summary>
        Public Function Update(ByVal BitacoraInfo As EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo) As Integer
            Try
                Dim HeadersDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = HeadersDAL.GetHeaderTableName(BookName)

                If (Not BitacoraInfo Is Nothing) Then

                    With BitacoraInfo

                        '-------------------------------------------------------
                        '---HEADER FIELDS----
                        Dim headerFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.FechaDeEvento, CStr(.FechaDeEvento), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.FT_DATETIME))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Origen, .Origen))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Evento, .Evento))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Descripcion, .Descripcion))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.UsuarioEvento, .UsuarioEvento))
                        headerFields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(.FieldName.Messsage, .Message))
                        '-------------------------------------------------------

                        If Not String.IsNullOrWhiteSpace(HeaderTableName) Then

                            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, headerFields, , .Id, m_ConnectionString)

                        End If
                    End With
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Dim HeadersDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                HeaderTableName = HeadersDAL.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then

                    Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString, 0)

                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function


    End Class
End Namespace
