' Saves file records through CLS_FileInfoDAO. A file name not yet stored is inserted; an existing
' one is updated only when its stored FolioSerie begins with "NC". In every other case nothing is
' written and 0 is returned.
Imports Minetra.Componentes.BaseDatos.Clases
Imports System.IO
Imports System.Data

Public Class CLS_FileInfoBAL
    Private m_FileInfoDAO As CLS_FileInfoDAO


    Public Function Save(ByVal FileInfo As CLS_FileInfo) As Integer
        Dim FileInfoDAO As New CLS_FileInfoDAO
        ' ExisteFileInfo copies the stored ID, name, operation, comprobante and folio values onto
        ' FileInfo. As a result, the NC test below reads the stored FolioSerie: a stored "NC12"
        ' leads to an update even if the caller passed "FA12".
        If Not ExisteFileInfo(FileInfo) Then
            Return FileInfoDAO.Insert(FileInfo)
        Else
            If Mid(FileInfo.FolioSerie, 1, 2) = "NC" Then 'Se Actualiza Solo si es NC
                Return FileInfoDAO.Update(FileInfo)
            End If
        End If
        Return 0
    End Function

    Public Function UpdateStatusProcessed(ByVal FileInfo As CLS_FileInfo) As Integer
        ' A new DAO is created on each call, so the field carries no state from one call to the
        ' next.
        m_FileInfoDAO = New CLS_FileInfoDAO
        Return m_FileInfoDAO.UpdateStatusProcessed(FileInfo)
    End Function

    Public Function GetFilesToProcesses() As DataTable
        m_FileInfoDAO = New CLS_FileInfoDAO
        Return m_FileInfoDAO.GetFilesToProcesses()
    End Function

    Private Function ExisteFileInfo(ByVal FileInfo As CLS_FileInfo) As Boolean
        Dim FileInfoDAO As New CLS_FileInfoDAO
        Dim FileInfo_ As CLS_FileInfo = FileInfoDAO.GetFileInfoByName(FileInfo.FileName)
        If FileInfo_ Is Nothing Then
            Return False
        Else
            FileInfo.ID = FileInfo_.ID
            FileInfo.FileName = FileInfo_.FileName
            FileInfo.OperationID = FileInfo_.OperationID
            FileInfo.ComprobanteID = FileInfo_.ComprobanteID
            FileInfo.FolioSerie = FileInfo_.FolioSerie
            FileInfo.FolioNumber = FileInfo_.FolioNumber
            Return True
        End If
    End Function


End Class
