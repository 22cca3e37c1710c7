' Reads and writes event-log records of type CLS_BitacoraWelvoNiaInfo in the book named by
' m_BookName, using the connection string from the global system configuration or one set
' afterwards. Every operation first asks CLS_MAESTRA for the book's header table and returns
' Nothing or 0 when none is found. Reads and deletes build SQL against that table, while Insert
' and Update hand field lists to Functions.InsertinBook and UpdateinBook by book name. Delete
' negates NUM_DOC instead of removing the row, and lookups by Id only match positive NUM_DOC, so
' deleted entries drop out of reads.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Tools
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Interfaces
''' <summary>
''' Esta clase guarda informacion relacionada con los diferentes eventos generados por el sistema cuando se importan archivos DATA.
''' </summary>
Public Class CLS_BitacoraWelvoNiaDAL

    Public Const m_BookName As String = "BitacoraWelvoNia"
    ''' <summary>
    ''' Every public operation refreshes this from CLS_MAESTRA before using it, so it holds whatever
    ''' the most recent call resolved.
    ''' </summary>
    Private HeaderTableName As String = String.Empty
    ''' <summary>
    ''' Supplies the column names used both to read DataRow values and to build the insert and
    ''' update field lists.
    ''' </summary>
    Private m_fieldNames As New CLS_BitacoraWelvoNiaInfo.FieldNames()
    Private m_ConnectionString As String

    ''' <summary>
    ''' ConnectionString stays Nothing when the global system connection string is blank, so callers
    ''' must then set the property before any operation.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property

    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName As CLS_BitacoraWelvoNiaInfo.FieldNames
        Get
            Return m_fieldNames
        End Get
    End Property

    ''' <summary>
    ''' Maps one row to a model, and each column holding DBNull is skipped so it keeps the model's
    ''' default value. The header table lookup only decides whether mapping happens: with no table,
    ''' Nothing is returned. Any failure, such as a missing column or a failed CInt or CDate, is
    ''' rethrown as a plain Exception carrying only the original message.
    ''' </summary>
    Public Overloads Function GetEntityObjects(ByVal Row As DataRow) As CLS_BitacoraWelvoNiaInfo
        Try
            Dim HeaderDA As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                                    }
            HeaderTableName = HeaderDA.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim model As New CLS_BitacoraWelvoNiaInfo()
                With model
                    If Not IsDBNull(Row(FieldName.Id)) Then .Id = CInt(Row(FieldName.Id))
                    If Not IsDBNull(Row(FieldName.FechaDeEvento)) Then .FechaDeEvento = CDate(Row(FieldName.FechaDeEvento))
                    If Not IsDBNull(Row(FieldName.Origen)) Then .Origen = CStr(Row(FieldName.Origen))
                    If Not IsDBNull(Row(FieldName.Evento)) Then .Evento = CStr(Row(FieldName.Evento))
                    If Not IsDBNull(Row(FieldName.Descripcion)) Then .Descripcion = CStr(Row(FieldName.Descripcion))
                    If Not IsDBNull(Row(FieldName.UsuarioEvento)) Then .UsuarioEvento = CStr(Row(FieldName.UsuarioEvento))
                    If Not IsDBNull(Row(FieldName.Messsage)) Then .Message = CStr(Row(FieldName.Messsage))
                End With
                Return model
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Looks up the entry whose num_doc equals Id and maps the first matching row. The num_doc &gt;
    ''' 0 condition excludes rows soft-deleted by Delete. After Delete(42) the row is stored as -42,
    ''' so this returns Nothing for 42; a zero or negative Id also returns Nothing.
    ''' </summary>
    Public Overloads Function GetEntityObjects(ByVal Id As Integer) As CLS_BitacoraWelvoNiaInfo
        Try
            Dim HeaderDA As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                                    }
            HeaderTableName = HeaderDA.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim SQLCmd As String = String.Format("Select * from {0} where num_doc > 0 and num_doc = '{1}' ", HeaderTableName, Id)
                Dim Table As DataTable = SqlHelper.ExecuteDatatable(SQLCmd, ConnectionString)
                If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                    Return GetEntityObjects(Table.Rows(0))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Sends six fields and leaves Id out, returning whatever InsertinBook returns. The event date
    ''' is passed as its string form, marked Date_Kind. Returns 0 when BitacoraInfo is Nothing or
    ''' the book has no header table.
    ''' </summary>
    Public Function Insert(ByVal BitacoraInfo As CLS_BitacoraWelvoNiaInfo) As Integer
        Try
            Dim HeaderDA As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                                    }
            HeaderTableName = HeaderDA.GetHeaderTableName(BookName)
            If BitacoraInfo IsNot Nothing Then
                With BitacoraInfo
                    Dim fields As New List(Of CLS_FieldValues)
                    fields.Add(New CLS_FieldValues(FieldName.FechaDeEvento, CStr(.FechaDeEvento), ModEnums.FieldType.Date_Kind))
                    fields.Add(New CLS_FieldValues(FieldName.Origen, .Origen))
                    fields.Add(New CLS_FieldValues(FieldName.Evento, .Evento))
                    fields.Add(New CLS_FieldValues(FieldName.Descripcion, .Descripcion))
                    fields.Add(New CLS_FieldValues(FieldName.UsuarioEvento, .UsuarioEvento))
                    fields.Add(New CLS_FieldValues(FieldName.Messsage, .Message))
                    If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                        Return Functions.InsertinBook(BookName, fields, Nothing, ConnectionString)
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Sends the same six fields as Insert and identifies the record by BitacoraInfo.Id. Returns
    ''' UpdateinBook's result, or 0 when BitacoraInfo is Nothing or no header table is found.
    ''' </summary>
    Public Function Update(ByVal BitacoraInfo As CLS_BitacoraWelvoNiaInfo) As Integer
        Try
            Dim HeaderDA As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                                    }
            HeaderTableName = HeaderDA.GetHeaderTableName(BookName)
            If BitacoraInfo IsNot Nothing Then
                With BitacoraInfo
                    Dim fields As New List(Of CLS_FieldValues)
                    fields.Add(New CLS_FieldValues(FieldName.FechaDeEvento, CStr(.FechaDeEvento), ModEnums.FieldType.Date_Kind))
                    fields.Add(New CLS_FieldValues(FieldName.Origen, .Origen))
                    fields.Add(New CLS_FieldValues(FieldName.Evento, .Evento))
                    fields.Add(New CLS_FieldValues(FieldName.Descripcion, .Descripcion))
                    fields.Add(New CLS_FieldValues(FieldName.UsuarioEvento, .UsuarioEvento))
                    fields.Add(New CLS_FieldValues(FieldName.Messsage, .Message))
                    If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                        Return Functions.UpdateinBook(BookName, fields, Nothing, .Id, m_ConnectionString)
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Dim HeaderDA As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                                    }
            HeaderTableName = HeaderDA.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim SQLCmd As String = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
                Return CType(SqlHelper.ExecuteScalar(SQLCmd, ConnectionString, 0), Integer)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function

End Class
End Namespace
