' Imports received electronic invoices (CFDs) and files their XML into per-client folders.
' CLS_InterfaseBetaBAL wraps one CLS_ImportCFDBAL, fixed to received invoices and a given output
' directory. ImportReceivedCFDs drives that importer through loading, SAT validation, import and
' save, in that order. The shared SaveFile_XML_InputDirectory runs on its own, without an
' instance. It locates one comprobante's XML under the month/series output folder and copies it
' into the folder stored in the receiving client's Observaciones. CLS_CIerreDiarioBAL reads the
' "FechaDelDia" project variable used for the daily close.
#Region " Imports "

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
#End Region

Namespace BusinessLayer

    Public Class CLS_InterfaseBetaBAL

#Region " Propiedades "

        ''' <summary>
        ''' Set only by the constructor; every instance member delegates to this importer, so the
        ''' property and ImportReceivedCFDs share its state.
        ''' </summary>
        Private ImportCFDXMLBAL As CLS_ImportCFDBAL

        ''' <summary>
        ''' Reads and writes go straight to the wrapped importer's table, so the caller and the
        ''' importer see the same DataTable.
        ''' </summary>
        Public Property ImportCFDXMLTable() As DataTable
            Get
                Return Me.ImportCFDXMLBAL.ImportCFDXMLTable
            End Get
            Set(ByVal value As DataTable)
                Me.ImportCFDXMLBAL.ImportCFDXMLTable = value
            End Set
        End Property

#End Region

#Region " Constructor "

        Public Sub New(ByVal OutputDirectory As String)
            ' The direction is fixed to FacturasRecibidas, so an instance can only import received
            ' invoices into OutputDirectory.
            ImportCFDXMLBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, OutputDirectory)
        End Sub

#End Region

        Public Sub ImportReceivedCFDs()
            ' The four steps run on the same importer in this order, and any exception stops the
            ' rest. SaveAndFinishSesion is reached only when loading, validation and import all
            ' succeed.
            Try
                ImportCFDXMLBAL.LoadFilesFromDirectory(gInterfaseBetaConfig.ImportPath)
                ImportCFDXMLBAL.ValidateSATRequirements()
                ImportCFDXMLBAL.ImportCFDs()
                ImportCFDXMLBAL.SaveAndFinishSesion()
            Catch ex As Exception
                ' The prefixed message is written to the console and rethrown as a plain
                ' Exception, so callers get only the text, not the original exception type.
                Dim Message As String = String.Format("CLS_InterfaseBetaBAL.ImportReceivedCFDs: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Sub

#Region "Python"

        ''' <summary>
        ''' Copies the XML of a single comprobante from the output tree into the directory named by
        ''' the receiving client's Observaciones.
        ''' </summary>
        Public Shared Sub SaveFile_XML_InputDirectory(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
            Try
                '------------------------------------------------------------------------------------------ 
                ' 1. Check the Supplier Observaciones to add a secondary directory where the XML files will be stored. 
                '------------------------------------------------------------------------------------------
                Dim ClienteBAL As New CLS_ClienteBAL
                Dim ClienteInfo As CLS_ClienteInfo = ClienteBAL.GetClienteByRfc(ComprobanteInfo.ReceptorRfc.Trim)
                ' A missing client or a blank Observaciones means there is no secondary
                ' destination, so the method returns quietly without copying.
                If ClienteInfo Is Nothing OrElse ClienteInfo.Observaciones.Trim = String.Empty Then Exit Sub

                '------------------------------------------------------------------------------------------
                ' 2. Check the ComprobanteInfo.FolioSeries information to look for the Serie and Folio path
                '------------------------------------------------------------------------------------------

                Dim SerieFolderPath, XmlFilegName As String
                With ComprobanteInfo
                    Dim SerieBAL As New CLS_SerieBAL
                    Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(.FolioSeries)

                    ' Only series with a BookId above zero are handled; for any other series,
                    ' nothing is copied and no error is raised.
                    If SerieInfo.BookId > 0 Then
                        ' The folder is built as the adjusted output directory, then "_", a
                        ' four-digit year and a two-digit month, then "\_", the serie name and
                        ' "\". For example, month 3 formats as "03", so serie "A" gives
                        ' ..._YYYY03\_A\.
                        SerieFolderPath = String.Format("{0}_{1}{2}\_{3}\", _
                            PROCNASA.Funciones.mod_path_(gSystemConfig.OutputDirectory), _
                            Format(Year(.InvoiceDate), "00##"), _
                            Format(Month(.InvoiceDate), "0#"), _
                        SerieInfo.Serie)

                        ' The serie name and folio form the file-name prefix, for example serie
                        ' "A" and folio 123 give "A123".
                        XmlFilegName = String.Format("{0}{1}", _
                            SerieInfo.Serie.Trim, _
                            .FolioNumber)

                        '------------------------------------------------------------------------------------------
                        ' 3. If Directory exists, check Serie folder, if doesn't exist, throw an exception 
                        '------------------------------------------------------------------------------------------
                        If Not System.IO.Directory.Exists(SerieFolderPath) Then Throw New Exception("el 'directorio de salida' de la interfase, no existe.")

                        '------------------------------------------------------------------------------------------
                        ' 4. Check for the Supplier Folder full path (including secundary destination path). 
                        '------------------------------------------------------------------------------------------
                        Dim SupplierFullPath As String = PROCNASA.Funciones.mod_path_(ClienteInfo.Observaciones)
                        ' The destination comes from the client record and is created on demand,
                        ' so a new client folder needs no setup.
                        If Not (System.IO.Directory.Exists(SupplierFullPath)) Then System.IO.Directory.CreateDirectory(SupplierFullPath)

                        '------------------------------------------------------------------------------------------
                        ' 5. Copy the XML File from Series Folder Path to Supplier Full Path Observaciones. 
                        '------------------------------------------------------------------------------------------
                        Dim FileName As String = Dir(SerieFolderPath.Trim & XmlFilegName & "*.xml")
                        ' Dir returns the files matching "<Serie><Folio>*.xml" one at a time; names
                        ' where a digit follows the folio (folio 12 and A123.xml) belong to another
                        ' folio and are skipped. At most one file is copied per call.
                        Do While FileName <> String.Empty AndAlso FileName.Length > XmlFilegName.Length AndAlso Char.IsDigit(FileName(XmlFilegName.Length))
                            FileName = Dir()
                        Loop
                        ' Reached when no file matches the prefix, or when every match had a digit
                        ' after the folio.
                        If FileName = String.Empty Then Throw New Exception(String.Format("no existe el archivo XML {0} en el directorio de salida.", XmlFilegName))
                        ' The file keeps its name in the client folder.
                        FileCopy(SerieFolderPath & FileName, SupplierFullPath & FileName)

                    End If

                End With

            Catch ex As Exception
                ' Unlike ImportReceivedCFDs, this path does not write to the console; it only
                ' rethrows with the method prefix.
                Dim Message As String = String.Format("CLS_InterfaseBetaBAL.SaveFile_XML_InputDirectory: {0}", ex.Message)
                Throw New Exception(Message)
            End Try


        End Sub

#End Region

    End Class

    Public Class CLS_CIerreDiarioBAL
        Dim ProgramName As String

        Public Sub New()
            Me.ProgramName = "Facturak"
        End Sub

        Public Function ObtenFechaDelDia() As Date
            Dim ProjectVariableBAL As New CLS_ProjectVariableBAL
            ' The program name is passed as a literal here, not through ProgramName.
            Dim _FechaDelDia As CLS_ProjectVariableInfo = ProjectVariableBAL.GetProjectVariable("Facturak", "CierreDiario", "FechaDelDia")
            Dim MyFechaDeldia As Date
            If Not _FechaDelDia Is Nothing Then
                If _FechaDelDia.Id > 0 Then
                    MyFechaDeldia = _FechaDelDia.FechaValue
                End If
            End If
            ' When the variable is missing or its Id is not positive, the result is the default
            ' Date (Date.MinValue), so callers must treat that value as "not configured".
            Return MyFechaDeldia
        End Function
    End Class

End Namespace
