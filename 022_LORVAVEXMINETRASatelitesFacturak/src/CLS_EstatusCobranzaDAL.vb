' Reads and writes collection-status records kept in the "Estatus Cobranza" eBOOK book, each with
' a Name, a Description and a Num_Doc key. Insert and Update pass a field list to the eBOOK data
' layer. The list reader resolves the book's header table name and queries that table on
' ConnectionString, mapping each row through the single-row overload. InstallDefaultValues uses
' that reader to decide whether to seed default statuses, and VerifyEstatusCobranzaHelp registers
' the book once in the TAB_EST lookup table.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Public Class CLS_EstatusCobranzaDAL

    ''' <summary>
    ''' Book name passed to every eBOOK lookup here; the physical table name is resolved from it at
    ''' run time instead of being fixed in code.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Estatus Cobranza"
    ''' <summary>
    ''' Description used as the lookup key for this book's TAB_EST entry, so
    ''' VerifyEstatusCobranzaHelp can find an entry it created on an earlier call.
    ''' </summary>
    Private Const CobranzaHelp As String = "AYUDA-Estatus cobranza"
#Region "Properties"
    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return Me.m_ConnectionString
        End Get
        Set(ByVal value As String)
            Me.m_ConnectionString = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Takes the system connection string only when the global config exists and the string is
    ''' non-empty; otherwise ConnectionString stays Nothing until a caller sets it, which the list
    ''' reader needs.
    ''' </summary>
    Public Sub New()
        If Not PROCNASA.GLOBAL.CONFIG Is Nothing Then
            If PROCNASA.GLOBAL.CONFIG.SystemConnectionString IsNot Nothing AndAlso PROCNASA.GLOBAL.CONFIG.SystemConnectionString <> String.Empty Then
                m_ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends only Name and Description as character fields; no record key is sent, and the integer
    ''' from InsertinBook is returned unchanged.
    ''' </summary>
    Public Function Insert(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Try
            Dim m_values As New List(Of CLS_FieldValues)
            With EstatusCobranzaInfo
                m_values.Add(New CLS_FieldValues("Name", .Name, eBOOK.DataLayer.ModEnums.FieldType.Caracteres))
                m_values.Add(New CLS_FieldValues("Description", .Description, eBOOK.DataLayer.ModEnums.FieldType.Caracteres))
            End With
            Return eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, m_values, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same field list as Insert, with Id telling UpdateinBook which record to change, so
    ''' the object must carry the Num_Doc that GetentityObject read.
    ''' </summary>
    Public Function Update(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Try
            Dim m_values As New List(Of CLS_FieldValues)
            With EstatusCobranzaInfo
                m_values.Add(New CLS_FieldValues("Name", .Name, eBOOK.DataLayer.ModEnums.FieldType.Caracteres))
                m_values.Add(New CLS_FieldValues("Description", .Description, eBOOK.DataLayer.ModEnums.FieldType.Caracteres))
            End With
            Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, m_values, Nothing, EstatusCobranzaInfo.Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Copies Num_Doc into Id and leaves any DBNull column at the object's default. When Row is
    ''' Nothing, or a column read throws, the exception is caught and no Return runs, so the caller
    ''' gets Nothing.
    ''' </summary>
    Public Function GetentityObject(ByVal Row As DataRow) As CLS_EstatusCobranzaInfo
        Try
            If Not Row Is Nothing Then
                Dim EstatusCobranzaInfo As New CLS_EstatusCobranzaInfo
                With EstatusCobranzaInfo
                    If Not IsDBNull(Row("Description")) Then .Description = CType(Row("Description"), String)
                    If Not IsDBNull(Row("Name")) Then .Name = CType(Row("Name"), String)
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = CType(Row("Num_Doc"), Integer)
                End With
                Return EstatusCobranzaInfo
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Loads the book's records whose num_doc is above zero, mapping each through the row overload;
    ''' errors are rethrown carrying only their message.
    ''' </summary>
    Public Function GetentityObject() As List(Of CLS_EstatusCobranzaInfo)
        Dim m_BOMObjects As List(Of CLS_EstatusCobranzaInfo) = Nothing
        Try
            Dim dalMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim TableHeader = dalMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim objects = New List(Of CLS_EstatusCobranzaInfo)
            Dim sSQL As String = String.Format("Select * from {0} where num_doc > 0;", TableHeader)
            Dim table As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sSQL, ConnectionString)
            For Each Row As DataRow In table.Rows
                objects.Add(GetentityObject(Row))
            Next
            m_BOMObjects = objects
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return m_BOMObjects
    End Function
    ''' <summary>
    ''' Returns the Id of this book's TAB_EST help entry and creates the entry on the first call.
    ''' When GetBookId gives 0 or less, nothing is looked up and the Integer default 0 comes back.
    ''' </summary>
    Public Function VerifyEstatusCobranzaHelp() As Integer
        Try
            Dim dalConfBlog As New eBOOK.DataLayer.CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            Dim bookid = dalConfBlog.GetBookId(m_BookNamePrefix)
            If bookid > 0 Then
                Dim dalTabEst As New eBook.DataLayer.CLS_TAB_EST
                Dim tabestInfo As New eBook.EntityObjects.CLS_TabEstInfo
                tabestInfo.Description = CobranzaHelp
                Dim tabestsList = dalTabEst.FindBy(tabestInfo)
                If tabestsList IsNot Nothing AndAlso tabestsList.Count > 0 Then
                    'Ya Existe el tipo de cobro...
                    Return tabestsList.Item(0).Id
                Else
                    'No existe, entonces se agrega a la tabla TAB_EST
                    Dim bookDAL As New eBOOK.DataLayer.CLS_MAESTRA()
                    With tabestInfo
                        .Field1 = "Name"
                        .Field2 = "Description"
                        ' Code joins a fixed prefix and the book id, so bookid 12 gives "AF4-12";
                        ' Field1 and Field2 name the shown columns, and Header1 and Header2 are
                        ' their captions.
                        .Code = "AF4-" & bookid
                        .Header1 = "Nombre"
                        .Header2 = "Descripcion"
                        .TableName = bookDAL.GetHeaderTableName(m_BookNamePrefix)
                    End With
                    Return dalTabEst.Insert(tabestInfo)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Seeds "En curso", "Pendiente" and "Terminada" only when the book holds no records, so
    ''' repeated calls add nothing once any record exists. Each status is inserted separately, so a
    ''' failure partway through leaves the earlier ones stored.
    ''' </summary>
    Public Function InstallDefaultValues() As Boolean
        Try
            Dim EstatusCobranzaInfos As List(Of CLS_EstatusCobranzaInfo) = Me.GetentityObject
            If EstatusCobranzaInfos Is Nothing Or EstatusCobranzaInfos.Count <= 0 Then
                EstatusCobranzaInfos = New List(Of CLS_EstatusCobranzaInfo)
                Dim EstatusCobranzaInfo As New CLS_EstatusCobranzaInfo
                With EstatusCobranzaInfo
                    .Name = "En curso"
                    .Description = "La operacion esta siendo procesada."
                End With
                EstatusCobranzaInfos.Add(EstatusCobranzaInfo)
                EstatusCobranzaInfo = New CLS_EstatusCobranzaInfo
                With EstatusCobranzaInfo
                    .Name = "Pendiente"
                    .Description = "La operacion esta pendeinte."
                End With
                EstatusCobranzaInfos.Add(EstatusCobranzaInfo)
                EstatusCobranzaInfo = New CLS_EstatusCobranzaInfo
                With EstatusCobranzaInfo
                    .Name = "Terminada"
                    .Description = "La operacion ha sido terminada."
                End With
                EstatusCobranzaInfos.Add(EstatusCobranzaInfo)
                For Each Row In EstatusCobranzaInfos
                    Me.Insert(Row)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return True
    End Function
End Class
