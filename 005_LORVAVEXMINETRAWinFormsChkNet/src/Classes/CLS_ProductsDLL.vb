' Keeps an XML file in the working directory that records, per satellite name and version, which
' DLL files and file versions belong to it. AddFiles and SaveCurrentDLLs both read the current
' rows through LoadXML, drop every row of one satellite, append fresh rows and hand the whole list
' to SaveXML, which rewrites the file. LoadXML returns Nothing when the file is absent, so callers
' treat that as an empty list. Each method rethrows failures as a new exception whose message is
' prefixed with the method name.
Imports System.IO
Imports System.Xml.Serialization
Namespace Classes

    Public Class CLS_ProductsDLL
        ''' <summary>
        ''' The name is always combined with Environment.CurrentDirectory, so the file used depends
        ''' on the process working directory, not on the startup folder.
        ''' </summary>
        Public Const filename As String = "DDLProducts.xml"



        ''' <summary>
        ''' One row per DLL: a satellite with three files is stored as three rows sharing
        ''' NameSatelite and VersionSatelite.
        ''' </summary>
        Public Class SateliteInfo

            Public Property NameSatelite As String
            Public Property VersionSatelite As String
            Public Property NameDll As String
            Public Property VersionDll As String
        End Class
        ''' <summary>
        ''' Replaces one satellite's rows. Example: the file holds two rows for A and one for B, and
        ''' AddFiles("A", "2.0", three files) keeps B's row and adds three A rows, four in total. An
        ''' empty Archivos just removes the satellite.
        ''' </summary>
        Public Shared Sub AddFiles(Satellite As String, Version As String, Archivos As ProductsService.CLS_ArchivoInfo())

            Try

                Dim ltsInfos As List(Of SateliteInfo) = LoadXML()
                Dim ltsSateliteInfo As New List(Of SateliteInfo)
                ' LoadXML gives Nothing when the file does not exist, leaving the copy empty.
                If Not ltsInfos Is Nothing Then
                    For Each itInfo In ltsInfos
                        Dim oSatInfo As New SateliteInfo
                        oSatInfo.NameSatelite = itInfo.NameSatelite
                        oSatInfo.VersionSatelite = itInfo.VersionSatelite
                        oSatInfo.NameDll = itInfo.NameDll
                        oSatInfo.VersionDll = itInfo.VersionDll
                        ltsSateliteInfo.Add(oSatInfo)
                    Next
                End If
                'Borramos si hay alguno con este nombre
                If ltsSateliteInfo.Count > 0 Then
                    ' Exact, case-sensitive name match, so re-adding a satellite never duplicates
                    ' its old rows.
                    ltsSateliteInfo.RemoveAll(Function(x) x.NameSatelite = Satellite)
                End If
                For Each itArchivo In Archivos
                    Dim oSatInfo As New SateliteInfo
                    oSatInfo.NameSatelite = Satellite
                    oSatInfo.VersionSatelite = Version
                    oSatInfo.NameDll = itArchivo.Nombre
                    oSatInfo.VersionDll = itArchivo.Version
                    ltsSateliteInfo.Add(oSatInfo)
                Next
                SaveXML(ltsSateliteInfo)
            Catch ex As Exception
                ' Only the message survives; the original exception is not attached as the inner
                ' exception.
                Throw New Exception(String.Format("AddFiles:{0}", ex.Message))
            End Try
        End Sub
        Public Shared Function LoadXML() As List(Of SateliteInfo)

            Try
                Dim returnValue As Object = Nothing
                Dim FileToRead As String = Path.Combine(Environment.CurrentDirectory, filename)
                If File.Exists(FileToRead) Then
                    Using reader = New StreamReader(FileToRead)

                        Dim serializer = New XmlSerializer(GetType(List(Of SateliteInfo)))
                        returnValue = serializer.Deserialize(reader)
                    End Using
                End If

                ' Returns Nothing when the file is missing, not an empty list.
                Return CType(returnValue, List(Of SateliteInfo))
            Catch ex As Exception
                Throw New Exception(String.Format("LoadXML:{0}", ex.Message))
            End Try
        End Function

        Public Shared Sub SaveXML(Satelite As List(Of SateliteInfo))

            Try
                ' A Nothing list is saved as an empty list, giving a file with an empty root
                ' element.
                If Satelite Is Nothing Then
                    Satelite = New List(Of SateliteInfo)
                End If


                Using memoryStream = New MemoryStream()

                    Using streamWriter = New StreamWriter(memoryStream, System.Text.Encoding.UTF8)
                        Dim serializer = New XmlSerializer(Satelite.GetType())
                        serializer.Serialize(streamWriter, Satelite)
                        Dim strXMLContent = System.Text.Encoding.UTF8.GetString(memoryStream.ToArray())
                        ' WriteAllBytes replaces the whole file, so the list passed in must
                        ' already contain every row to keep.
                        System.IO.File.WriteAllBytes(System.IO.Path.Combine(Environment.CurrentDirectory, filename), memoryStream.ToArray())

                    End Using
                End Using
            Catch ex As Exception
                Throw New Exception(String.Format("SaveXML:{0}", ex.Message))
            End Try

        End Sub
        Public Shared Sub SaveCurrentDLLs()
            Try

                'Vamos a cargar los archivos actuales y borrar todo lo de minetra
                Dim sateliteinfo = LoadXML()
                If Not sateliteinfo Is Nothing Then
                    ' Only the "Minetra" rows are rebuilt; rows of other satellites are kept.
                    sateliteinfo.RemoveAll(Function(x) x.NameSatelite = "Minetra")
                Else
                    sateliteinfo = New List(Of SateliteInfo)
                End If
                Dim folder = New DirectoryInfo(Application.StartupPath)
                ' Every file in the startup folder becomes a row, not just DLLs.
                Dim archivos As FileInfo() = folder.GetFiles
                ' Fallback satellite version used when eBook.exe is not present.
                Dim version As String = "1.0.0.0"
                'Obtenemos la version del ejecutable eBook
                Dim rutaEjecutable As String = $"{Application.StartupPath}\{"eBook.exe"}"
                If File.Exists(rutaEjecutable) Then
                    version = FileVersionInfo.GetVersionInfo(rutaEjecutable).FileVersion
                End If
                For Each itFile In archivos
                    Dim oSatInfo As New SateliteInfo
                    oSatInfo.NameSatelite = "Minetra"
                    oSatInfo.VersionSatelite = version
                    oSatInfo.NameDll = itFile.Name
                    ' Files without a file version resource return Nothing here and take the
                    ' satellite version instead.
                    oSatInfo.VersionDll = If(FileVersionInfo.GetVersionInfo(itFile.FullName).FileVersion, version)
                    sateliteinfo.Add(oSatInfo)
                Next
                SaveXML(sateliteinfo)
            Catch ex As Exception
                Throw New Exception($"SaveCurrentDLLs: {ex.Message}")

            End Try
        End Sub

    End Class
End Namespace
