' Maintains the "Estatus Cobranza" catalog book. Inserts and updates go through the eBOOK
' Functions helpers, keyed by the book prefix. Reads query the resolved header table and map each
' row to a CLS_EstatusCobranzaInfo. VerifyEstatusCobranzaHelp registers a help-lookup entry for
' the book only once. InstallDefaultValues uses the read path to decide whether to seed three
' default statuses through Insert. The connection string comes from the global system
' configuration when it is available.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_EstatusCobranzaDAL
    Public Const m_BookNamePrefix As String = "Estatus Cobranza"
    ''' <summary>
    ''' This description is the lookup key in the help table. VerifyEstatusCobranzaHelp searches by
    ''' it before creating a new entry, so repeated calls find the first entry instead of adding
    ''' another.
    ''' </summary>
    Private Const CobranzaHelp As String = "AYUDA-Estatus cobranza"

    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' The connection string is copied only when the global config exists and its system connection
    ''' string is non-empty. Otherwise it stays Nothing until the property is set.
    ''' </summary>
    Public Sub New()
        If PROCNASA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
            Me.m_ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Only Name and Description are written. The integer returned is whatever InsertinBook
    ''' returns. On failure a new exception is thrown that keeps only the original message.
    ''' </summary>
    Public Function Insert(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Try
            Dim FieldValuesList As New List(Of CLS_FieldValues)

            With EstatusCobranzaInfo
                FieldValuesList.Add(New CLS_FieldValues("Name", .Name))
                FieldValuesList.Add(New CLS_FieldValues("Description", .Description))
            End With

            Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_EstatusCobranzaDAL.m_BookNamePrefix, FieldValuesList, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function Update(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Try
            Dim FieldValuesList As New List(Of CLS_FieldValues)

            With EstatusCobranzaInfo
                FieldValuesList.Add(New CLS_FieldValues("Name", .Name))
                FieldValuesList.Add(New CLS_FieldValues("Description", .Description))
            End With

            ' The record is identified by EstatusCobranzaInfo.Id, which GetentityObject fills from
            ' Num_Doc.
            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_EstatusCobranzaDAL.m_BookNamePrefix, FieldValuesList, Nothing, EstatusCobranzaInfo.Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps one row to an info object. Columns holding DBNull leave the property at its default.
    ''' Any exception, such as a missing column, is swallowed, and a Nothing row also yields
    ''' Nothing.
    ''' </summary>
    Public Function GetentityObject(ByVal Row As DataRow) As CLS_EstatusCobranzaInfo
        Dim returnValue As CLS_EstatusCobranzaInfo = Nothing

        Try
            If Row IsNot Nothing Then
                Dim EstatusCobranzaInfo As CLS_EstatusCobranzaInfo = New CLS_EstatusCobranzaInfo()

                With EstatusCobranzaInfo
                    If Not IsDBNull(Row("Description")) Then .Description = CType(Row("Description"), String)
                    If Not IsDBNull(Row("Name")) Then .Name = CType(Row("Name"), String)
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = CType(Row("Num_Doc"), Integer)
                End With

                ' The object is assigned only after all three columns are read, so a failure
                ' partway through returns Nothing instead of a partial object.
                returnValue = EstatusCobranzaInfo
            End If
        Catch ex As Exception
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns every header row with num_doc greater than zero as info objects. Query failures are
    ''' rethrown carrying only their message.
    ''' </summary>
    Public Function GetentityObject() As List(Of CLS_EstatusCobranzaInfo)
        Dim returnValue As List(Of CLS_EstatusCobranzaInfo) = Nothing

        Try
            Dim HeaderTable = CType(New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(CLS_EstatusCobranzaDAL.m_BookNamePrefix), String)
            Dim EstatusCobranzaInfoList = New List(Of CLS_EstatusCobranzaInfo)()
            Dim DatatableRows = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"Select * from {HeaderTable} where num_doc > 0;", Me.ConnectionString)

            For Each Row As DataRow In DatatableRows.Rows
                ' A row that fails to map adds Nothing to the list instead of stopping the loop.
                EstatusCobranzaInfoList.Add(Me.GetentityObject(Row))
            Next

            returnValue = EstatusCobranzaInfoList
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the Id of an existing help entry described by CobranzaHelp, or else the result of
    ''' inserting a new one. When the book id is not positive, nothing is looked up or inserted and
    ''' 0 is returned.
    ''' </summary>
    Public Function VerifyEstatusCobranzaHelp() As Integer
        Dim iHelp As Integer
        Try
            'verifica catalogo
            Dim m_BookId As Integer = New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(m_BookNamePrefix)
            'busca tabla de ayudas
            If m_BookId > 0 Then
                Dim m_TabEst As New CLS_TAB_EST
                Dim m_TabEstInfo As New CLS_TabEstInfo
                Dim m_VerifyCobranzaHelp As List(Of CLS_TabEstInfo)
                'verifica si esta ya dada de alta
                m_TabEstInfo.Description = CobranzaHelp
                m_VerifyCobranzaHelp = m_TabEst.FindBy(m_TabEstInfo)
                If Not m_VerifyCobranzaHelp Is Nothing Then
                    If m_VerifyCobranzaHelp.Count > 0 Then
                        ' If several entries share the description, only the first one returned by
                        ' FindBy is used.
                        Return m_VerifyCobranzaHelp(0).Id
                    End If
                End If
                'doy de alta la ayuda para el bloq del usuario
                Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                m_TabEstInfo.Field1 = "Name"
                m_TabEstInfo.Field2 = "Description"
                ' The code joins a fixed prefix with the book id, so book id 12 gives "AF4-12".
                m_TabEstInfo.Code = "AF4-" & m_BookId
                m_TabEstInfo.Header1 = "Nombre"
                m_TabEstInfo.Header2 = "Descripcion"
                ' The help entry points at the resolved header table, with Name and Description
                ' shown under the Nombre and Descripcion headers.
                m_TabEstInfo.TableName = Maestra.GetHeaderTableName(m_BookNamePrefix)
                iHelp = m_TabEst.Insert(m_TabEstInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return iHelp
    End Function

    ''' <summary>
    ''' Seeds the catalog with three statuses, but only when it currently has no rows with num_doc
    ''' greater than zero. An existing catalog is left untouched even if these names are absent from
    ''' it.
    ''' </summary>
    Public Function InstallDefaultValues() As Boolean
        Try
            Dim EstatusCobranzaInfoList As List(Of CLS_EstatusCobranzaInfo) = GetentityObject()

            If EstatusCobranzaInfoList Is Nothing Or EstatusCobranzaInfoList.Count <= 0 Then
                EstatusCobranzaInfoList = New List(Of CLS_EstatusCobranzaInfo)
                Dim EstatusCobranzaInfo As New CLS_EstatusCobranzaInfo()

                EstatusCobranzaInfo.Name = "En curso"
                EstatusCobranzaInfo.Description = "La operacion esta siendo procesada."
                EstatusCobranzaInfoList.Add(EstatusCobranzaInfo)

                EstatusCobranzaInfo = New CLS_EstatusCobranzaInfo()
                EstatusCobranzaInfo.Name = "Pendiente"
                EstatusCobranzaInfo.Description = "La operacion esta pendeinte."
                EstatusCobranzaInfoList.Add(EstatusCobranzaInfo)

                EstatusCobranzaInfo = New CLS_EstatusCobranzaInfo()
                EstatusCobranzaInfo.Name = "Terminada"
                EstatusCobranzaInfo.Description = "La operacion ha sido terminada."
                EstatusCobranzaInfoList.Add(EstatusCobranzaInfo)

                ' Insert results are ignored. If any insert throws, the remaining ones are skipped
                ' and the message is rethrown. Otherwise the method returns True.
                For Each Estatus As CLS_EstatusCobranzaInfo In EstatusCobranzaInfoList
                    Me.Insert(Estatus)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return True
    End Function

End Class
