' Stands in for the maker's Azure blob storage client BlobStorage.BlobStorage: reads a blob of a container. No Azure account is
' reached here: the containers are folders of the local blob store (<CommonApplicationData>\Minetra\BlobStorage\<container>), the
' blob's name its path below it; the account's connection string only names the store.
Namespace BlobStorage
    Public Class BlobStorage
        ''' <summary>The folder of the local blob store.</summary>
        Public Shared ReadOnly Property Root As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Minetra", "BlobStorage")

        ''' <summary>The blob's content; FileNotFoundException when the container holds no blob of this name.</summary>
        Public Async Function GetBlob(connectionString As String, container As String, blobName As String) As Task(Of IO.MemoryStream)
            Dim path = IO.Path.Combine(Root, container, blobName.Replace("/"c, IO.Path.DirectorySeparatorChar).TrimStart(IO.Path.DirectorySeparatorChar))
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException(String.Format("No existe el blob {0} en el contenedor {1}.", blobName, container), path)
            Dim ms As New IO.MemoryStream
            Using f = IO.File.OpenRead(path)
                Await f.CopyToAsync(ms)
            End Using
            ms.Position = 0
            Return ms
        End Function
    End Class
End Namespace
