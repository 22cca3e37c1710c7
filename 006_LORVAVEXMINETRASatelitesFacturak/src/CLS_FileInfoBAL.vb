''' <summary>
''' Records processed files by file name, avoiding duplicates. Save first looks the name up; when
''' nothing is stored it inserts, and when a record exists, the stored ID, name, operation,
''' comprobante and folio values are copied into the caller's object. The stored FolioSerie is then
''' checked: an update happens only when it begins with "NC". Any other existing record leaves the
''' database unchanged, and 0 is returned. The other methods each create a fresh data-access object
''' before marking a file processed or listing pending files.
''' </summary>
Public Class CLS_FileInfoBAL

#Region "Variables"

    Private m_FileInfoDAO As CLS_FileInfoDAO

#End Region

#Region "Constructor"

    Public Sub New()

    End Sub

#End Region

#Region "Methods"

    Public Function Save(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim FileInfoDAO As New CLS_FileInfoDAO

        If Not ExisteFileInfo(FileInfo) Then
            Return FileInfoDAO.Insert(FileInfo)
        Else
            If Mid(FileInfo.FolioSerie, 1, 2) = "NC" Then
                Return FileInfoDAO.Update(FileInfo)
            End If
        End If
        Return 0
    End Function

    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        m_FileInfoDAO = New CLS_FileInfoDAO
        Return m_FileInfoDAO.UpdateStatusProcessed(FileInfo)
    End Function

    '****************************************************
    '** Devuelve los archivos para procesar
    '****************************************************
    Public Function GetFilesToProcesses() As DataTable
        m_FileInfoDAO = New CLS_FileInfoDAO
        Return m_FileInfoDAO.GetFilesToProcesses
    End Function

#End Region

#Region "Helper Methods"

    Private Function ExisteFileInfo(ByVal FileInfo As CLS_FileInfo) As Boolean
        Dim FileInfoDAO As New CLS_FileInfoDAO
        Dim ExtrasFileInfo As CLS_FileInfo = FileInfoDAO.GetFileInfoByName(FileInfo.FileName)

        If ExtrasFileInfo Is Nothing Then
            Return False
        Else
            FileInfo.ID = ExtrasFileInfo.ID
            FileInfo.FileName = ExtrasFileInfo.FileName
            FileInfo.OperationID = ExtrasFileInfo.OperationID
            FileInfo.ComprobanteID = ExtrasFileInfo.ComprobanteID
            FileInfo.FolioSerie = ExtrasFileInfo.FolioSerie
            FileInfo.FolioNumber = ExtrasFileInfo.FolioNumber
            Return True
        End If
    End Function

#End Region

End Class
