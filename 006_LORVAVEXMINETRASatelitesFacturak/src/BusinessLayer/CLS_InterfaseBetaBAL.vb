Imports System.IO
Namespace BusinessLayer
''' <summary>
''' Wraps a CLS_ImportCFDBAL set up for received invoices (FacturasRecibidas).
''' </summary>
Public Class CLS_InterfaseBetaBAL

    ''' <summary>
    ''' Importadore aguas arriba de CFDs
    ''' </summary>
    ''' <remarks></remarks>
    Private ImportCFDXMLBAL As Interfaces.CLS_ImportCFDBAL

    ''' <summary>
    ''' Obtiene o establece la tabla donde se enlistarán
    ''' los CFDs importados de los archivos XML
    ''' </summary>
    ''' <value>La nueva tabla de CFDs enlistados</value>
    ''' <returns>La tabla actual de CFDs enlistados</returns>
    Public Property ImportCFDXMLTable() As DataTable
        Get
            ' Reads and writes go straight to the inner importer created in the constructor.
            Return ImportCFDXMLBAL.ImportCFDXMLTable
        End Get
        Set(ByVal value As DataTable)
            ImportCFDXMLBAL.ImportCFDXMLTable = value
        End Set
    End Property

    Public Sub New(ByVal OutputDirectory As String)
        ImportCFDXMLBAL = New Interfaces.CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas, OutputDirectory)
    End Sub

#Region "Facturas Recibidas"
    ''' <summary>
    ''' Importa todos los CFDs Recibidos que contenga el archivo de XML
    ''' </summary>
    ''' <remarks>
    ''' Se usa con las siguientes reglas de configuración:
    ''' Opctional Node: InterfaseB setting [Directorio de Procesamiento de Archivos XML]
    ''' Required Node: InvoiceInfo setting [DefaultBookId] el DefaultBookId debe
    ''' corresponder con un ID de un libro interno activo [INTER_BOOK_ID].
    ''' </remarks>
    Public Sub ImportReceivedCFDs()
        ' The four steps run in this order. If one throws, the later ones do not run,
        ' SaveAndFinishSesion included.
        Try
            'Carga los archivos de XMLs del directorio de interfase.
            Me.ImportCFDXMLBAL.LoadFilesFromDirectory(MOD_General.gInterfaseBetaConfig.ImportPath)

            Me.ImportCFDXMLBAL.ValidateSATRequirements()

            'Importamos los archivos de Xml que estan en el directorio temporal Satx
            Me.ImportCFDXMLBAL.ImportCFDs()
            Me.ImportCFDXMLBAL.SaveAndFinishSesion()
        Catch ex As Exception
            Dim msgex As String
            msgex = String.Format("CLS_InterfaseBetaBAL.ImportReceivedCFDs: {0}", ex.Message)
            Console.WriteLine(msgex)
            Throw New Exception(msgex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the invoice XML only when three things hold: a client matches the trimmed receiver
    ''' RFC, that client's Observaciones holds a folder path, and the series has a BookId above 0.
    ''' The source file stays where it is.
    ''' </summary>
    Public Shared Sub SaveFile_XML_InputDirectory(ByVal GenericSQLOperation As EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo)
        Try
            Dim ClientB As New CLS_ClienteBAL
            Dim ClienteInfo As CLS_ClienteInfo = ClientB.GetClienteByRfc(ComprobanteInfo.ReceptorRfc.Trim)

            If Not ClienteInfo Is Nothing AndAlso ClienteInfo.Observaciones.Trim <> String.Empty Then
                Dim SerieB As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo = SerieB.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                If SerieInfo.BookId > 0 Then

                    ' The year is formatted to four digits and the month to two, so month 3
                    ' becomes "03". The series folder follows as "\_" plus the serie.
                    Dim sInDirectory As String = String.Format("{0}_{1}{2}\_{3}\", PROCNASA.Funciones.mod_path_(MOD_General.gSystemConfig.OutputDirectory), Format(Year(ComprobanteInfo.InvoiceDate), "00##"), Format(Month(ComprobanteInfo.InvoiceDate), "0#"), SerieInfo.Serie)
                    Dim sFileName As String = String.Format("{0}{1}", SerieInfo.Serie.Trim, ComprobanteInfo.FolioNumber)

                    ' The source folder must already exist; only the client's folder is created on
                    ' demand.
                    If Not IO.Directory.Exists(sInDirectory) Then
                        Throw New Exception("el 'directorio de salida' de la interfase, no existe.")
                    End If

                    'Verificar Directorio de Salida si no exite crearlo
                    Dim StrOutputDirectory As String = PROCNASA.Funciones.mod_path_(ClienteInfo.Observaciones)
                    If Not IO.Directory.Exists(StrOutputDirectory) Then
                        IO.Directory.CreateDirectory(StrOutputDirectory)
                    End If

                    ' Dir returns matching names one at a time. The pattern is a prefix, so serie
                    ' A with folio 12 also matches A123.xml; names where a digit follows the folio are skipped.
                    Dim sDestinyFile As String = Dir(sInDirectory.Trim + sFileName + "*.xml", vbNormal)
                    Do While sDestinyFile <> String.Empty AndAlso sDestinyFile.Length > sFileName.Length AndAlso Char.IsDigit(sDestinyFile(sFileName.Length))
                        sDestinyFile = Dir()
                    Loop
                    If sDestinyFile = String.Empty Then
                        Throw New Exception(String.Format("no existe el archivo XML {0} en el directorio de salida.", sFileName))
                    End If
                    'Mover el archivo a configurado en la tabla del cliente campo Observaciones
                    FileCopy(sInDirectory + sDestinyFile, StrOutputDirectory + sDestinyFile)
                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_InterfaseBetaBAL.SaveFile_XML_InputDirectory: {0}", ex.Message))
        End Try

    End Sub

#End Region

End Class
End Namespace
