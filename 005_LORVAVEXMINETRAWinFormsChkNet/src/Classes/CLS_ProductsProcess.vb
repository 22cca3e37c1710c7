' Gathers environment and product data for a WinForms client: whether a host name resolves, the
' login's SQL Server backup permission and whether the server runs on the client machine, and
' sizes summed over the system, Pass and eStuder databases from CONFIG. It also keeps the local
' product table in step with a SOAP service. GetProducts and GetLastProducts read the service,
' UpdateTableProducts and UpdateVersionsTableProducts save the results by name, and getProductos
' reads the table back into a sorted grid-ready DataTable. DeleteProductoByWs uses the service's
' installation file lists to remove a product's files that nothing else installed still lists.
' Every service call sends the two shared credentials, decrypted once and re-encrypted on each
' call.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Classes

    Public Class CLS_ProductsProcess
        ''' <summary>
        ''' Shared field initializers run once, on first use of the class, so the decrypted values
        ''' are reused by every service call; if decryption throws here, the class fails to
        ''' initialize and every later member access fails too.
        ''' </summary>
        Private Shared WebServiceUser As String = PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_WEBSERVICE_USER")

        Private Shared WebServicePass As String = PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_WEBSERVICE_PASSWORD")

        ''' <summary>
        ''' Only DNS resolution is tested, not whether the host answers, so a cached or local
        ''' resolution still reports True.
        ''' </summary>
        Public Shared Function IsConectedToInternet() As Boolean
            Try
                ' Any exception, whether from an unknown host or no network, is turned into False
                ' instead of being passed on.
                Dns.GetHostEntry(My.MySettings.Default.CHK_NETWinForms_InternetCheckHost)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function HasBackupPermission() As Boolean
            Try
                ' fn_my_permissions lists the effective permissions of the current login on the
                ' database of the connection string, so one returned row means BACKUP DATABASE is
                ' granted there.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM fn_my_permissions (NULL, 'DATABASE') where permission_name='BACKUP DATABASE'", CONFIG.SystemConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("HasBackupPermission: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function IsLocalDB() As Boolean
            Try
                ' HOST_NAME() is the client workstation and @@SERVERNAME is cut at the backslash
                ' to drop any instance name; for example "PC01\SQLEXPRESS" becomes "PC01", which
                ' matches a client named PC01 and yields 1.
                Dim val As Object = SqlHelper.ExecuteScalar("SELECT Case when HOST_NAME()= Case When CharIndex('\',@@SERVERNAME)=0 then @@SERVERNAME else LEFT(@@SERVERNAME,CharIndex('\',@@SERVERNAME)-1) end then 1 else 0 end", CONFIG.SystemConnectionString)
                If val IsNot Nothing Then
                    ' The scalar is read as text, then as Int16, then as Boolean, so 1 gives True
                    ' and 0 gives False.
                    Return Convert.ToBoolean(Convert.ToInt16(val.ToString()))
                Else
                    ' Nothing converted to Boolean is False, so a missing scalar is reported as
                    ' not local.
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("IsLocalDB: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function CheckSizeDB_InMB() As Double
            Try
                'Check Size Minetra
                Dim sb_dbc As New StringBuilder
                ' The match runs from the lowercase "database=" to the end of the string, so the
                ' name is read correctly only when that key is written in lowercase and is the
                ' last one in the connection string.
                Dim m_minetra As Match = Regex.Match(CONFIG.SystemConnectionString, "database=(.*)")
                Dim databaseMinetra As String = m_minetra.Value.Replace("database=", "")
                Dim nMinetraBytes As Integer
                'Check Size Pass
                Dim sb_dpass As New StringBuilder
                Dim m_pass As Match = Regex.Match(CONFIG.PassConnectionString, "database=(.*)")
                Dim databasePass As String = m_pass.Value.Replace("database=", "")
                Dim nPassBytes As Integer
                'Check Size eStuder
                Dim sb_destuder As New StringBuilder
                Dim m_estuder As Match = Regex.Match(CONFIG.EstuderConnectionString, "database=(.*)")
                Dim databaseEstuder As String = m_estuder.Value.Replace("database=", "")
                Dim nEstuderBytes As Integer

                'Query Minetra
                sb_dbc.AppendLine("Select CONVERT(VARCHAR, SUM(Size) * 8 / 1024) ")
                sb_dbc.AppendLine("From sys.databases ")
                sb_dbc.AppendLine("Join sys.master_files ")
                ' Doubling single quotes keeps a name that contains an apostrophe inside the SQL
                ' string literal.
                sb_dbc.AppendFormat("On sys.databases.database_id=sys.master_files.database_id  And sys.databases.name='{0}' ", databaseMinetra.Replace("'", "''"))
                sb_dbc.AppendLine("GROUP BY sys.databases.name ")
                sb_dbc.AppendLine("ORDER BY sys.databases.name ")
                ' sys.master_files counts size in 8 KB pages, so SUM(Size)*8/1024 is whole
                ' megabytes after SQL integer division; for example 12800 pages gives 100 MB. All
                ' three queries run on the system connection, because sys.databases lists every
                ' database on the server.
                nMinetraBytes = Convert.ToInt32(SqlHelper.ExecuteScalar(sb_dbc.ToString(), CONFIG.SystemConnectionString))

                'Query Pass
                sb_dpass.AppendLine("Select CONVERT(VARCHAR, SUM(Size) * 8 / 1024) ")
                sb_dpass.AppendLine("From sys.databases ")
                sb_dpass.AppendLine("Join sys.master_files ")
                sb_dpass.AppendFormat("On sys.databases.database_id=sys.master_files.database_id  And sys.databases.name='{0}' ", databasePass.Replace("'", "''"))
                sb_dpass.AppendLine("GROUP BY sys.databases.name ")
                sb_dpass.AppendLine("ORDER BY sys.databases.name ")
                nPassBytes = Convert.ToInt32(SqlHelper.ExecuteScalar(sb_dpass.ToString(), CONFIG.SystemConnectionString))

                'Query eStuder
                sb_destuder.AppendLine("Select CONVERT(VARCHAR, SUM(Size) * 8 / 1024) ")
                sb_destuder.AppendLine("From sys.databases ")
                sb_destuder.AppendLine("Join sys.master_files ")
                sb_destuder.AppendFormat("On sys.databases.database_id=sys.master_files.database_id  And sys.databases.name='{0}' ", databaseEstuder.Replace("'", "''"))
                sb_destuder.AppendLine("GROUP BY sys.databases.name ")
                sb_destuder.AppendLine("ORDER BY sys.databases.name ")
                ' The result is the sum of the three databases in MB; a database that is not found
                ' returns no row, and if the scalar comes back as Nothing, Convert.ToInt32 counts
                ' it as 0.
                nEstuderBytes = Convert.ToInt32(SqlHelper.ExecuteScalar(sb_destuder.ToString(), CONFIG.SystemConnectionString))


                'Return sum of all
                Return (nMinetraBytes + nEstuderBytes + nPassBytes)
            Catch ex As Exception
                Throw New Exception(String.Format("CheckSizeDB_InMB: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Delegates to CheckSizeDB, so the value is a whole number of GB, not a fraction.
        ''' </summary>
        Public Shared Function CheckSizeDB_InGB() As Double
            Return CheckSizeDB()
        End Function

        Public Shared Function CheckSizeDB_InTB() As Double
            ' Two divisions by 1024 turn megabytes into terabytes; for example 524288 MB gives
            ' 0.5.
            Return (CheckSizeDB_InMB() / 1024 / 1024)
        End Function

        Public Shared Function CheckSizeDB() As Integer
            Try
                ' CInt rounds half to even, so 1536 MB (1.5 GB) gives 2 and 2560 MB (2.5 GB) also
                ' gives 2.
                Return CInt(CheckSizeDB_InMB() / 1024)
            Catch ex As Exception
                Throw New Exception(String.Format("CheckSizeDB: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function CheckSizeBackupDB_InMB() As Double
            Try
                Dim hash As New Hashtable
                ' @updateusage makes sp_spaceused refresh its space counters before reporting, so
                ' the figures are current, at the cost of a slower call.
                hash.Add("@updateusage", "true")

                ' Each call runs against the database named in its own connection string; the
                ' second result set's "reserved" column is text such as "20480 KB", and \d+ takes
                ' its leading digits.
                Dim databaseMinetra As Double = Convert.ToDouble(Regex.Match(SqlHelper.GetDataSetFromStoredProcedure("sp_spaceused", hash, CONFIG.SystemConnectionString, 90).Tables(1).Rows(0)("reserved"), "\d+").Value)
                Dim databaseEstuder As Double = Convert.ToDouble(Regex.Match(SqlHelper.GetDataSetFromStoredProcedure("sp_spaceused", hash, CONFIG.EstuderConnectionString, 90).Tables(1).Rows(0)("reserved").ToString, "\d+").Value)
                Dim databasePass As Double = Convert.ToDouble(Regex.Match(SqlHelper.GetDataSetFromStoredProcedure("sp_spaceused", hash, CONFIG.PassConnectionString, 90).Tables(1).Rows(0)("reserved").ToString, "\d+").Value)
                ' The three reserved sizes are in KB, so dividing by 1024 gives MB rounded to two
                ' places; for example 20480 + 10240 + 0 KB gives 30.
                Return Math.Round((databaseMinetra + databaseEstuder + databasePass) / 1024, 2)
            Catch ex As Exception
                Throw New Exception(String.Format("CheckSizeBackupDB_InMB: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function CheckSizeBackupDB() As Double
            Try
                ' Divides the MB total once more by 1024 and rounds again, so the result is in GB.
                Return Math.Round(CheckSizeBackupDB_InMB() / 1024, 2)
            Catch ex As Exception
                Throw New Exception(String.Format("CheckSizeBackupDB: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds the product grid from the local product table only; the service is not called
        ''' here, so UpdateTableProducts must run first for new products to show.
        ''' </summary>
        Public Shared Function getProductos() As DataTable
            Try
                Dim AppExtAssemblies As New DataTable("AppExtAssemblies")
                AppExtAssemblies.Columns.Add("AssemblyName", GetType(String))
                AppExtAssemblies.Columns.Add("AssemblyDescription", GetType(String))
                AppExtAssemblies.Columns.Add("AssemblyIcon", GetType(Image))
                AppExtAssemblies.Columns.Add("IsInstalled", GetType(Boolean))
                AppExtAssemblies.Columns.Add("MoreInfoUrl", GetType(String))
                AppExtAssemblies.Columns.Add("SerialKey", GetType(String))
                AppExtAssemblies.Columns.Add("ExpirationDate", GetType(String))
                AppExtAssemblies.Columns.Add("HasUpdate", GetType(Boolean))
                AppExtAssemblies.Columns.Add("AssemblyVersion", GetType(String))
                AppExtAssemblies.Columns.Add("NewVersion", GetType(String))
                ' SerialKey, ExpirationDate and ServerVersion are declared but no assignment fills
                ' them, so every row leaves them DBNull.
                AppExtAssemblies.Columns.Add("ServerVersion", GetType(String))

                Dim objProductos As List(Of CLS_ProductoSatelliteInfo) = New CLS_ProductoSatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}.GetProductos()
                If objProductos IsNot Nothing AndAlso objProductos.Count > 0 Then
                    For Each objProductoSatelliteInfo As CLS_ProductoSatelliteInfo In objProductos
                        Dim objAssembly As DataRow = AppExtAssemblies.NewRow
                        objAssembly("AssemblyName") = objProductoSatelliteInfo.Name
                        ' The installed version comes from the exe file in the startup folder,
                        ' while NewVersion below is the version stored in the table, so the two
                        ' can be compared for updates.
                        objAssembly("AssemblyVersion") = GetAssemblyVersion(objProductoSatelliteInfo.ExeFile)
                        objAssembly("AssemblyDescription") = objProductoSatelliteInfo.Description
                        ' Both flags start False for every row; nothing here sets them True.
                        objAssembly("IsInstalled") = False
                        objAssembly("HasUpdate") = False
                        objAssembly("AssemblyIcon") = GetImage(objProductoSatelliteInfo.Icon)
                        objAssembly("MoreInfoUrl") = objProductoSatelliteInfo.URL
                        objAssembly("NewVersion") = objProductoSatelliteInfo.Version
                        AppExtAssemblies.Rows.Add(objAssembly)
                    Next
                End If

                If AppExtAssemblies IsNot Nothing AndAlso AppExtAssemblies.Rows.Count > 0 Then
                    AppExtAssemblies.DefaultView.Sort = "AssemblyName"
                    ' ToTable copies the sorted view into a new table, so the returned rows really
                    ' are in name order, not just shown that way; an empty table is returned
                    ' unsorted as is.
                    AppExtAssemblies = AppExtAssemblies.DefaultView.ToTable()
                End If

                Return AppExtAssemblies
            Catch ex As Exception
                Throw New Exception(String.Format("getProductos: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing for a null or empty string, because control falls out of the function
        ''' without a Return.
        ''' </summary>
        Private Shared Function GetImage(ImageBase64 As String) As Image
            Try
                If Not String.IsNullOrEmpty(ImageBase64) Then
                    Dim img As Byte() = Convert.FromBase64String(ImageBase64)
                    Using ms As New MemoryStream(img, 0, img.Length)
                        Using source As Image = Image.FromStream(ms, True)
                            ' Image.FromStream needs its stream to stay open for the image's
                            ' lifetime, so a Bitmap copy is returned before both Using blocks
                            ' close the stream and source image.
                            Return New Bitmap(source)
                        End Using
                    End Using
                End If
            Catch ex As Exception
                ' Text that is not valid base64 or not a supported image format ends up here as a
                ' wrapped exception.
                Throw New Exception(String.Format("GetImage: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function GetAssemblyVersion(AssemblyName As String) As String
            Try
                If Not String.IsNullOrEmpty(AssemblyName) Then
                    ' The comparison ignores case, so "CHK_NET.EXE" is also read as eBOOK.exe in
                    ' the startup folder.
                    If AssemblyName.ToLower().Equals("chk_net.exe") Then
                        AssemblyName = "eBOOK.exe"
                    End If

                    Dim startPath = Application.StartupPath
                    Dim AppPath As String = String.Format("{0}\{1}", startPath, AssemblyName)
                    ' A file that is missing, or has no version resource, falls through to the
                    ' empty string instead of raising.
                    If File.Exists(AppPath) Then
                        Dim version As String = FileVersionInfo.GetVersionInfo(AppPath).FileVersion
                        If Not String.IsNullOrEmpty(version) Then
                            Return version
                        End If
                    End If
                End If

                Return ""
            Catch ex As Exception
                Throw New Exception(String.Format("GetAssemblyVersion: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' True means every product the service returned was saved by name; saves made before a
        ''' failure stay in the table while the result is False.
        ''' </summary>
        Public Shared Function UpdateTableProducts(Project As CLS_ProjectInfo) As Boolean
            Dim IsOK As Boolean = False
            Try
                Dim Products As List(Of CLS_ProductoSatelliteInfo) = GetProducts(Project)
                ' If GetProducts returns Nothing, reading Count raises, and the catch reports
                ' False as it does for a failed save.
                If Products.Count > 0 Then
                    Dim BAL As New CLS_ProductoSatelliteBAL With {
                            .ConnectionString = CONFIG.SystemConnectionString
                        }
                    For Each Product As CLS_ProductoSatelliteInfo In Products
                        BAL.SaveByName(Product)
                    Next
                    IsOK = True
                End If
            Catch ex As Exception
                IsOK = False
            End Try
            Return IsOK
        End Function

        ''' <summary>
        ''' Same flow as UpdateTableProducts, but it only writes names and versions through
        ''' SaveVersionByName.
        ''' </summary>
        Public Shared Function UpdateVersionsTableProducts(Project As CLS_ProjectInfo) As Boolean
            Dim IsOK As Boolean = False
            Try
                Dim Products As List(Of CLS_ProductoSatelliteInfo) = GetLastProducts(Project)
                If Products.Count > 0 Then
                    Dim BAL As New CLS_ProductoSatelliteBAL With {
                            .ConnectionString = CONFIG.SystemConnectionString
                        }
                    For Each Product As CLS_ProductoSatelliteInfo In Products
                        BAL.SaveVersionByName(Product)
                    Next
                    IsOK = True
                End If
            Catch ex As Exception
                IsOK = False
            End Try
            Return IsOK
        End Function

        Public Shared Function GetProducts(Project As CLS_ProjectInfo) As List(Of CLS_ProductoSatelliteInfo)
            Dim Products As List(Of CLS_ProductoSatelliteInfo) = Nothing
            Try
                ' WSProducts is typed Object, so Length and the loop over it are bound at run time
                ' against whatever array the service returns.
                Dim WSProducts As Object = New List(Of CLS_ProductoInfo)

                Using WebService = New Service()
                    WebService.AuthSoapHdValue = New AuthSoapHd()
                    WebService.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServiceUser)
                    WebService.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServicePass)
                    ' The license serial and project id of the given project select which products
                    ' the service returns.
                    WSProducts = WebService.GetProductos(Project.LicenseSerial, Project.Id)
                End Using

                If WSProducts IsNot Nothing AndAlso WSProducts.Length > 0 Then
                    Products = New List(Of CLS_ProductoSatelliteInfo)
                    For Each WSPRoduct As CLS_ProductoInfo In WSProducts
                        Dim Product As New CLS_ProductoSatelliteInfo
                        ' Maps the service's field names onto the local product fields one to one,
                        ' including the base64 icon that GetImage later decodes.
                        Product.Name = WSPRoduct.Nombre
                        Product.URL = WSPRoduct.URL
                        Product.Version = WSPRoduct.Version
                        Product.Description = WSPRoduct.Descripcion
                        Product.ExeFile = WSPRoduct.EXE
                        Product.Icon = WSPRoduct.ImageBase64
                        Products.Add(Product)
                    Next
                    If Products.Count > 0 Then
                        Return Products
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetProjects: {0}", ex.Message))
            End Try
            ' Reached only when the service returned nothing, so callers get Nothing and not an
            ' empty list.
            Return Products
        End Function

        Public Shared Function GetLastProducts(Project As CLS_ProjectInfo) As List(Of CLS_ProductoSatelliteInfo)
            Dim Products As List(Of CLS_ProductoSatelliteInfo) = Nothing
            Try
                Dim WSProducts As Object = New List(Of CLS_ProductoInfo)

                Using WebService = New Service()
                    WebService.AuthSoapHdValue = New AuthSoapHd()
                    WebService.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServiceUser)
                    WebService.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServicePass)
                    WSProducts = WebService.GetLastProducts(Project.LicenseSerial, Project.Id)
                End Using

                If WSProducts IsNot Nothing AndAlso WSProducts.Length > 0 Then
                    Products = New List(Of CLS_ProductoSatelliteInfo)
                    For Each WSPRoduct As CLS_ProductoInfo In WSProducts
                        ' Only name and version are copied, since the version update saves nothing
                        ' else.
                        Dim Product As New CLS_ProductoSatelliteInfo With {
                            .Name = WSPRoduct.Nombre,
                            .Version = WSPRoduct.Version
                        }
                        Products.Add(Product)
                    Next
                    If Products.Count > 0 Then
                        Return Products
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetProjects: {0}", ex.Message))
            End Try
            Return Products
        End Function

        Public Shared Function GetURLBySatelliteVersion(Satellite As String, Version As String) As CLS_InstalacionInfo
            Try
                ' Any service failure is caught here and returned as Nothing, so callers cannot
                ' tell a failed call from a version with no installation.
                Return FetchInstalacion(Satellite, Version)
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Public Shared Function GetVersiones(Satellite As String, OldVersion As String, NewVersion As String) As CLS_VersionBoletinInfo()
            Dim WSVersiones As CLS_VersionBoletinInfo() = Nothing
            Try
                Using WebService = New Service()
                    WebService.AuthSoapHdValue = New AuthSoapHd()
                    WebService.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServiceUser)
                    WebService.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServicePass)
                    ' The service returns the version bulletins between OldVersion and NewVersion
                    ' for the satellite; errors are swallowed and leave Nothing.
                    Dim InstalacionInfo As CLS_VersionBoletinInfo() = WebService.GetHistorialVersiones(Satellite, OldVersion, NewVersion)
                    WSVersiones = InstalacionInfo
                End Using
            Catch ex As Exception

            End Try

            Return WSVersiones
        End Function

        ''' <summary>
        ''' Removes the files of programCode at version that no other installed product still lists.
        ''' Returns True only when both the file list and the keep-list were non-empty. Returns
        ''' False on any exception.
        ''' </summary>
        ''' <summary>
        ''' Records the version now installed of a product in the product table of the given project.
        ''' </summary>
        Public Shared Sub RegisterProductVersion(ProjectId As Integer, ProductName As String, Version As String)
            ' The connection string comes from the project looked up by id, not from CONFIG, so
            ' the write goes to that project's system database; exceptions are not caught.
            Dim ProjectBAL As New CLS_Project
            Dim BAL As New CLS_ProductoSatelliteBAL With {
                    .ConnectionString = ProjectBAL.GetConnectionStringsObject(ProjectBAL.GetProjectFromSys(ProjectId)).SystemConnectionString
                }
            BAL.SaveVersionByName(New CLS_ProductoSatelliteInfo With {.Name = ProductName, .Version = Version})
        End Sub

        Public Shared Function DeleteProductoByWs(programCode As String, version As String, Optional newVersion As String = "") As Boolean

            Try
                'get files deleted and added products
                Dim deleteProduct As CLS_InstalacionInfo = GetURLBySatelliteVersion(programCode, version)
                ' files holds the file list of the version being removed; without it, nothing is
                ' deleted and the result is False.
                Dim files() As CLS_ArchivoInfo = If(deleteProduct IsNot Nothing AndAlso deleteProduct.Archivos IsNot Nothing AndAlso deleteProduct.Archivos.Count > 0, deleteProduct.Archivos, Nothing)


                ' The main program's version is read from eBOOK.exe in the startup folder; if that
                ' file is missing this throws and the method returns False.
                Dim MinetraVersion As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.IO.Path.Combine(Application.StartupPath, "eBOOK.exe")).FileVersion

                Dim currentProduct As CLS_InstalacionInfo = FetchInstalacion("Minetra", MinetraVersion)
                Dim currentFiles() As CLS_ArchivoInfo = If(currentProduct IsNot Nothing AndAlso currentProduct.Archivos IsNot Nothing AndAlso currentProduct.Archivos.Count > 0, currentProduct.Archivos, Nothing)
                Dim addProductFiles() As CLS_ArchivoInfo = Nothing

                'if exists addProduct
                If Not String.IsNullOrWhiteSpace(newVersion) Then
                    Dim addProduct As CLS_InstalacionInfo = GetURLBySatelliteVersion(programCode, newVersion)
                    addProductFiles = If(addProduct IsNot Nothing AndAlso addProduct.Archivos IsNot Nothing AndAlso addProduct.Archivos.Count > 0, addProduct.Archivos, Nothing)
                End If


                'get list satellites
                Dim curentFilesList As New List(Of CLS_ArchivoInfo)
                If currentFiles IsNot Nothing Then
                    curentFilesList.AddRange(currentFiles)
                End If
                If addProductFiles IsNot Nothing Then
                    curentFilesList.AddRange(addProductFiles)
                End If

                Dim satellites As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites()
                ' Every other satellite adds the files listed for the version of its exe found in
                ' the startup folder; a satellite with no exe there adds nothing.
                For Each sat As CLS_SatelliteInfo In satellites
                    If sat.ProgramCode <> programCode Then
                        Dim programName As String = Path.Combine(Application.StartupPath, sat.ProgramCode & ".exe")
                        Dim satVersion As String = If(File.Exists(programName), System.Diagnostics.FileVersionInfo.GetVersionInfo(programName).FileVersion, Nothing)
                        Dim satProduct As CLS_InstalacionInfo = If(satVersion IsNot Nothing, FetchInstalacion(sat.ProgramCode, satVersion), Nothing)
                        Dim satFiles() As CLS_ArchivoInfo = If(satProduct IsNot Nothing AndAlso satProduct.Archivos IsNot Nothing AndAlso satProduct.Archivos.Count > 0, satProduct.Archivos, Nothing)
                        If satFiles IsNot Nothing Then
                            curentFilesList.AddRange(satFiles)
                        End If
                    End If
                Next

                ' If the service is unreachable, the keep-list lookups above throw, so nothing is
                ' deleted and the result is False.
                If files IsNot Nothing AndAlso files.Length > 0 AndAlso curentFilesList IsNot Nothing AndAlso curentFilesList.Count > 0 Then
                    ' Example: the old version lists A.dll, B.dll and Sat.exe, the main program
                    ' lists A.dll, and the new version lists Sat.exe; with a new version given,
                    ' Sat.exe is skipped by name, A.dll is kept, and only B.dll is deleted.
                    For Each item As CLS_ArchivoInfo In files
                        'If file name equals only the product to remove 
                        If Not String.IsNullOrWhiteSpace(newVersion) AndAlso item.Nombre.Contains(String.Format("{0}.exe", programCode)) Then

                        Else
                            ' Names are compared with =, so a file is kept only when some
                            ' keep-list entry has exactly the same name, case included.
                            Dim foundProduct As CLS_ArchivoInfo = curentFilesList.Find(Function(x) x.Nombre = item.Nombre)

                            If foundProduct Is Nothing Then
                                Dim fileName As String = String.Format("{0}\{1}", Application.StartupPath, item.Nombre)
                                ' Manifest names come from the service, so each path is checked to
                                ' resolve inside the startup folder before deletion, and a name
                                ' such as "..\x.dll" is skipped.
                                If IsInsideFolder(Application.StartupPath, fileName) AndAlso System.IO.File.Exists(fileName) Then
                                    System.IO.File.Delete(fileName)
                                End If
                            End If
                        End If
                    Next

                    ' True means the loop finished, not that any file was actually deleted.
                    Return True
                End If
            Catch ex As Exception
                Return False
            End Try

            Return False
        End Function

        Private Shared Function FetchInstalacion(Satellite As String, Version As String) As CLS_InstalacionInfo
            ' A failed call throws; GetURLBySatelliteVersion turns that into Nothing.
            Using WebService = New Service()
                ' Each call builds its own service proxy and disposes it afterwards, sending
                ' freshly encrypted credentials in the SOAP header.
                WebService.AuthSoapHdValue = New AuthSoapHd()
                WebService.AuthSoapHdValue.UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServiceUser)
                WebService.AuthSoapHdValue.Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(WebServicePass)
                Return WebService.GetInstalacion(Satellite, Version)
            End Using
        End Function

        Private Shared Function IsInsideFolder(baseFolder As String, filePath As String) As Boolean
            Try
                ' The base path gets exactly one trailing separator, so "C:\App" does not match
                ' "C:\AppOther\x.dll", while "C:\App\lib\x.dll" does.
                Dim basePath As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
                ' GetFullPath resolves ".." segments before the prefix test, and the comparison
                ' ignores case, as Windows paths do.
                Return Path.GetFullPath(filePath).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                ' A path that GetFullPath rejects, such as one with invalid characters, counts as
                ' outside the folder, so it is never deleted.
                Return False
            End Try
        End Function

    End Class
End Namespace
