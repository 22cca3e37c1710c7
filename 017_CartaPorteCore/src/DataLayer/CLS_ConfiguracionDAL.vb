' Reads and writes the single interface-configuration record kept in a book whose header table
' name is resolved from a fixed prefix. Both readers resolve the table through CLS_MAESTRA and
' query the first row with a positive num_doc, one of them also filtering by Clave. They copy its
' columns into a CLS_ConfiguracionInfo, turning "SI"/"NO" text into Booleans and null numbers into
' defaults. Insert and Update go the other way: they pack the same properties into CLS_FieldValues
' lists and hand them to the shared book functions under the same prefix. Column names and the
' SI/NO encoding must match across all four methods, or a saved record will not read back the
' same.
Imports System.Text
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace DataLayer

    ''' <summary>
    ''' Data-access class for the configuration record. ConnectionString and ExecuteDatatable come
    ''' from the base object, so the connection string must be set before either reader is called.
    ''' </summary>
    Public Class CLS_ConfiguracionDAL
        Inherits LORVAVEX.MINETRA.Satelites.Facturak.CLS_BaseDataObject

        ''' <summary>
        ''' Book name prefix shared by the table-name lookup in the readers and by
        ''' InsertinBook/UpdateinBook, so changing it moves reads and writes together.
        ''' </summary>
        Public Const m_BookNamePrefix As String = "Cp_ConfigInterfase"

        Public Function GetConfiguracionInterfase() As CLS_ConfiguracionInfo
            ' Reads into a fresh object, so when no row qualifies the caller gets a
            ' CLS_ConfiguracionInfo holding only that class's own defaults.
            Return GetConfiguracionInterfase(New CLS_ConfiguracionInfo)
        End Function

        ''' <summary>
        ''' Realizar la consulta del Registro de la Configuración... si despues de ejecutar los registros son 'tablas', vista o columas especificas sin incluir todas las columnas de la tabla
        ''' </summary>
        ''' <param name="ConfiguracionInfo"></param>
        ''' <returns CLS_ConfiguracionInfo></returns>
        ''' <remarks></remarks>
        Public Function GetConfiguracionInterfase(ByVal ConfiguracionInfo As CLS_ConfiguracionInfo) As CLS_ConfiguracionInfo
            Dim sSQLCommand As String = ""
            Try
                ' The master DAL is given this object's connection string, so the header table
                ' name is looked up in the same database the query runs against.
                Dim m_MasterDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim sTableName As String = m_MasterDAL.GetHeaderTableName(m_BookNamePrefix)
                ' Rows with num_doc of zero or less are ignored. With no ORDER BY, the database
                ' picks which row comes back when several qualify.
                sSQLCommand = String.Format("select top 1 * from {0} where (num_doc>0);", sTableName)
                Dim dtSearch As DataTable = Me.ExecuteDatatable(sSQLCommand, Nothing, Nothing)
                ' When no row matches, the With block is skipped and the supplied object is
                ' returned exactly as it came in.
                If dtSearch IsNot Nothing And dtSearch.Rows.Count > 0 Then
                    Dim dr As DataRow = dtSearch.Rows(0)
                    With ConfiguracionInfo
                        ' Every column is read by name, so a column absent from the table raises
                        ' an error from the DataRow indexer, which then reaches the caller through
                        ' the Catch.
                        .Id = IIf(Not IsDBNull(dr("num_doc")), dr("num_doc"), 0)
                        ' Text columns go through ToString, so a DBNull value becomes an empty
                        ' string after Trim instead of failing.
                        .SucursalPrefix = dr("Clave").ToString.Trim
                        .InputDirectory = dr("DirEntrada").ToString.Trim
                        .OutputDirectory = dr("DirSalida").ToString.Trim
                        .TempDirectory = dr("DirTemporal").ToString.Trim
                        .DefaultMail = dr("EmailDefault").ToString.Trim
                        .ErrorMailAdmon = dr("ErrorMailAdmon").ToString.Trim
                        .MessageToClient = dr("MensajeCliente").ToString.Trim

                        ' Flags are stored as text and only "SI" after trimming and upper-casing
                        ' counts as True. "si " and "Si" read as True, while "NO", null (empty
                        ' after ToString) or any other text read as False.
                        .AutomaticSendToMailFactura = IIf(dr("CorreoEnvioAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .AutomaticSendToPrinterFactura = IIf(dr("ImpresionAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .PrinterNameFacturas = dr("Impresora").ToString.Trim
                        .PrinterNameFacturasAux = dr("ImpresoraAux").ToString.Trim
                        ' A null copy count defaults to 1, and the next line lifts any zero or
                        ' negative stored value to 1 as well, e.g. NumCopias = 0 gives 1 and
                        ' NumCopias = 3 stays 3.
                        .NumberOfCopiesFactura = IIf(Not IsDBNull(dr("NumCopias")), dr("NumCopias"), 1)
                        .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)
                        ' The retry count defaults to 1 when null but, unlike the copy counts, is
                        ' not clamped, so a stored 0 or negative value comes through as is.
                        .Attemps = IIf(Not IsDBNull(dr("Attemps")), dr("Attemps"), 1)

                        .AutomaticSendToMailNota = IIf(dr("CorreoEnvioNotaAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .AutomaticSendToPrinterNota = IIf(dr("ImpresionAutoNC").ToString.Trim.ToUpper = "SI", True, False)
                        .PrinterNameNotas = dr("ImpresoraNC").ToString.Trim
                        ' Same two-step default-then-clamp as for invoice copies: null gives 1,
                        ' and a stored -2 also gives 1.
                        .NumberOfCopiesNotas = IIf(Not IsDBNull(dr("NoCopiasNC")), dr("NoCopiasNC"), 1)
                        .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)

                        Dim sAutoIniciar As String = dr("AutoIniciar").ToString.ToUpper.Trim
                        .AutoStart = IIf(sAutoIniciar = "SI", True, False)
                        ' Numeric settings fall back to 0 when null. IIf returns Object, so the
                        ' stored value is converted to each property's type on assignment.
                        .InterfaseType = IIf(Not IsDBNull(dr("InterfaseType")), dr("InterfaseType"), 0)
                        .ImportProcess = IIf(Not IsDBNull(dr("ImportProcess")), dr("ImportProcess"), 0)
                        ' These three are read as the stored value or 0, and Insert/Update write
                        ' them back as 1 or 0 according to their truth value.
                        .AutoSaveClients = IIf(Not IsDBNull(dr("AutoSaveClients")), dr("AutoSaveClients"), 0)
                        .AutoSaveProducts = IIf(Not IsDBNull(dr("AutoSaveProducts")), dr("AutoSaveProducts"), 0)
                        .AutoPrintPreInvoice = IIf(Not IsDBNull(dr("AutoPrintPreInvoice")), dr("AutoPrintPreInvoice"), 0)
                        ' FeedBackProcess is assigned only when the column has a value. On null it
                        ' keeps whatever the passed-in object already held, whereas the
                        ' neighbouring fields reset to 0.
                        If Not IsDBNull(dr("FeedBackProcess")) Then .FeedBackProcess = dr("FeedBackProcess")
                        .Encoding = IIf(Not IsDBNull(dr("Encoding")), dr("Encoding"), 0)

                        .AutomaticSendToMailPagos = IIf(dr("CorreoEnvioPagosAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .AutomaticSendToPrinterPagos = IIf(dr("ImpresionAutoPagos").ToString.Trim.ToUpper = "SI", True, False)
                        ' SavePrePago is compared with True, and null maps to False. The If
                        ' operator evaluates only the chosen branch, so the comparison never runs
                        ' against a DBNull value.
                        .SavePrepago = If(Not IsDBNull(dr("SavePrePago")), (dr("SavePrePago") = True), False)

                    End With
                End If
                ' The same instance that was passed in is filled and returned, so callers can rely
                ' on either their own reference or the return value.
                Return ConfiguracionInfo
            Catch ex As Exception
                ' Errors from the table lookup, the query or the column reads are passed on to the
                ' caller with their original type.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads the configuration whose Clave matches the given key, using the same column mapping
        ''' as GetConfiguracionInterfase, so a mapping change has to be made in both places. It
        ''' always starts from a new CLS_ConfiguracionInfo, so a key with no match returns an object
        ''' holding only class defaults.
        ''' </summary>
        Public Function GetConfiguracionInterfaseByClave(ByVal ClaveConfiguracion As String) As CLS_ConfiguracionInfo
            'OBTIENE LA CONFIGURACION DEL USUARIO POR CLAVE 
            Dim sSQLCommand As String = ""
            Dim dRow As DataRow
            Dim dTable As DataTable
            Dim ConfiguracionInfo As New CLS_ConfiguracionInfo
            Try
                Dim m_MasterDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim sTableName As String = m_MasterDAL.GetHeaderTableName(m_BookNamePrefix)

                ' A Nothing key becomes an empty string, and each single quote is doubled so the
                ' value stays inside the SQL literal, e.g. A'B is sent as A''B.
                sSQLCommand = String.Format("select top 1 * from {0} where (num_doc>0) and ({1}='{2}');", sTableName, "Clave", If(ClaveConfiguracion, "").Replace("'", "''"))

                dTable = Me.ExecuteDatatable(sSQLCommand, Nothing, Nothing)

                ' No matching row leaves the new object untouched, which is what the caller
                ' receives.
                If dTable IsNot Nothing And dTable.Rows.Count > 0 Then
                    dRow = dTable.Rows(0)
                    With ConfiguracionInfo
                        .Id = IIf(Not IsDBNull(dRow("num_doc")), dRow("num_doc"), 0)
                        .SucursalPrefix = dRow("Clave").ToString.Trim
                        .InputDirectory = dRow("DirEntrada").ToString.Trim
                        .OutputDirectory = dRow("DirSalida").ToString.Trim
                        .TempDirectory = dRow("DirTemporal").ToString.Trim
                        .DefaultMail = dRow("EmailDefault").ToString.Trim
                        .ErrorMailAdmon = dRow("ErrorMailAdmon").ToString.Trim
                        .MessageToClient = dRow("MensajeCliente").ToString.Trim

                        .AutomaticSendToMailFactura = IIf(dRow("CorreoEnvioAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .AutomaticSendToPrinterFactura = IIf(dRow("ImpresionAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .PrinterNameFacturas = dRow("Impresora").ToString.Trim
                        .PrinterNameFacturasAux = dRow("ImpresoraAux").ToString.Trim
                        .NumberOfCopiesFactura = IIf(Not IsDBNull(dRow("NumCopias")), dRow("NumCopias"), 1)
                        .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)
                        .Attemps = IIf(Not IsDBNull(dRow("Attemps")), dRow("Attemps"), 1)

                        .AutomaticSendToMailNota = IIf(dRow("CorreoEnvioNotaAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .AutomaticSendToPrinterNota = IIf(dRow("ImpresionAutoNC").ToString.Trim.ToUpper = "SI", True, False)
                        .PrinterNameNotas = dRow("ImpresoraNC").ToString.Trim
                        .NumberOfCopiesNotas = IIf(Not IsDBNull(dRow("NoCopiasNC")), dRow("NoCopiasNC"), 1)
                        .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)

                        Dim sAutoIniciar As String = dRow("AutoIniciar").ToString.ToUpper.Trim
                        .AutoStart = IIf(sAutoIniciar = "SI", True, False)
                        .InterfaseType = IIf(Not IsDBNull(dRow("InterfaseType")), dRow("InterfaseType"), 0)
                        .ImportProcess = IIf(Not IsDBNull(dRow("ImportProcess")), dRow("ImportProcess"), 0)

                        .AutoSaveClients = IIf(Not IsDBNull(dRow("AutoSaveClients")), dRow("AutoSaveClients"), 0)
                        .AutoSaveProducts = IIf(Not IsDBNull(dRow("AutoSaveProducts")), dRow("AutoSaveProducts"), 0)
                        .AutoPrintPreInvoice = IIf(Not IsDBNull(dRow("AutoPrintPreInvoice")), dRow("AutoPrintPreInvoice"), 0)
                        ' Because the object is freshly created here, a null FeedBackProcess
                        ' leaves the property at the class default rather than at a
                        ' caller-supplied value.
                        If Not IsDBNull(dRow("FeedBackProcess")) Then .FeedBackProcess = dRow("FeedBackProcess")
                        .Encoding = IIf(Not IsDBNull(dRow("Encoding")), dRow("Encoding"), 0)

                        .AutomaticSendToMailPagos = IIf(dRow("CorreoEnvioPagosAuto").ToString.Trim.ToUpper = "SI", True, False)
                        .AutomaticSendToPrinterPagos = IIf(dRow("ImpresionAutoPagos").ToString.Trim.ToUpper = "SI", True, False)
                        ' Same null-safe comparison as in GetConfiguracionInterfase: only a
                        ' non-null value is compared with True.
                        .SavePrepago = If(Not IsDBNull(dRow("SavePrePago")), (dRow("SavePrePago") = True), False)
                    End With
                End If
                ' Returns the filled object, or the untouched new one when no row matched the key.
                Return ConfiguracionInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Adds a new configuration record to the book and returns the integer that InsertinBook
        ''' produces. num_doc is not sent, so assigning the record number is left to the book layer.
        ''' </summary>
        Public Function Insert(ByVal ConfiguracionInfo As CLS_ConfiguracionInfo) As Integer
            Try
                ' A Nothing argument reaches the Throw below, which the Catch then wraps like any
                ' other error.
                If ConfiguracionInfo IsNot Nothing Then
                    Dim m_Objects As New List(Of CLS_FieldValues)

                    With ConfiguracionInfo
                        ' Booleans are written as "SI"/"NO", the exact text the readers compare
                        ' against, so a True saved here reads back as True.
                        m_Objects.Add(New CLS_FieldValues("CorreoEnvioAuto", IIf(.AutomaticSendToMailFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("CorreoEnvioNotaAuto", IIf(.AutomaticSendToMailNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("ImpresionAuto", IIf(.AutomaticSendToPrinterFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("ImpresionAutoNC", IIf(.AutomaticSendToPrinterNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("AutoIniciar", IIf(.AutoStart, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("Clave", .SucursalPrefix, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("EmailDefault", .DefaultMail, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("ErrorMailAdmon", .ErrorMailAdmon, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("ImpresoraAux", .PrinterNameFacturasAux, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("FeedBackProcess", .FeedBackProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("ImportProcess", .ImportProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("DirEntrada", .InputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("InterfaseType", .InterfaseType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("NumCopias", .NumberOfCopiesFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("NoCopiasNC", .NumberOfCopiesNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("DirSalida", .OutputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("Impresora", .PrinterNameFacturas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("ImpresoraNC", .PrinterNameNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("DirTemporal", .TempDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        ' AutoSaveClients, AutoSaveProducts and AutoPrintPreInvoice are treated as
                        ' truth values and stored as 1 or 0, which the readers copy back as
                        ' stored.
                        m_Objects.Add(New CLS_FieldValues("AutoSaveClients", IIf(.AutoSaveClients, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("AutoSaveProducts", IIf(.AutoSaveProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("AutoPrintPreInvoice", IIf(.AutoPrintPreInvoice, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("Encoding", .Encoding, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("Attemps", .Attemps, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))

                        m_Objects.Add(New CLS_FieldValues("ImpresionAutoPagos", IIf(.AutomaticSendToPrinterPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("CorreoEnvioPagosAuto", IIf(.AutomaticSendToMailPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        ' SavePrepago is stored as 1 or 0. The readers compare the stored value
                        ' with True to rebuild the Boolean.
                        m_Objects.Add(New CLS_FieldValues("SavePrePago", If(.SavePrepago, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                    End With

                    ' Uses the same prefix as the readers, so the record lands in the header table
                    ' they query.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, m_Objects)
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Errors are rewrapped with the class and method name in front. For example, a
                ' null argument surfaces as "CLS_ConfiguracionDAL.Insert: No recibí los parámetros
                ' necesarios para ejecutar esta función." The message is also written to the
                ' console before the new exception is thrown.
                Dim sMessage As String = String.Format("CLS_ConfiguracionDAL.Insert: {0}", ex.Message)
                Console.WriteLine(sMessage)
                Throw New Exception(sMessage)
            End Try
        End Function

        ''' <summary>
        ''' Rewrites an existing record identified by Id with every persisted property, and returns
        ''' the integer that UpdateinBook produces.
        ''' </summary>
        Public Function Update(ByVal ConfigurationInfo As CLS_ConfiguracionInfo) As Integer
            Try
                If ConfigurationInfo IsNot Nothing Then
                    With ConfigurationInfo
                        Dim m_Objects As New List(Of CLS_FieldValues)

                        ' Unlike Insert, num_doc is part of the field list here, and the same Id
                        ' is also passed separately to UpdateinBook below.
                        m_Objects.Add(New CLS_FieldValues("num_doc", .Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))

                        ' The field set matches Insert apart from num_doc. A column added to one
                        ' list belongs in the other list and in both readers, or it will not
                        ' round-trip.
                        m_Objects.Add(New CLS_FieldValues("CorreoEnvioNotaAuto", IIf(.AutomaticSendToMailNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("CorreoEnvioAuto", IIf(.AutomaticSendToMailFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("ImpresionAuto", IIf(.AutomaticSendToPrinterFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("ImpresionAutoNC", IIf(.AutomaticSendToPrinterNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("AutoIniciar", IIf(.AutoStart, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("Clave", .SucursalPrefix, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("EmailDefault", .DefaultMail, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("ErrorMailAdmon", .ErrorMailAdmon, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("ImpresoraAux", .PrinterNameFacturasAux, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("FeedBackProcess", .FeedBackProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("ImportProcess", .ImportProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("DirEntrada", .InputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("InterfaseType", .InterfaseType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("NumCopias", .NumberOfCopiesFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("NoCopiasNC", .NumberOfCopiesNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("DirSalida", .OutputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("Impresora", .PrinterNameFacturas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("ImpresoraNC", .PrinterNameNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("DirTemporal", .TempDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NORMAL))
                        m_Objects.Add(New CLS_FieldValues("AutoSaveClients", IIf(.AutoSaveClients, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("AutoSaveProducts", IIf(.AutoSaveProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("AutoPrintPreInvoice", IIf(.AutoPrintPreInvoice, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("Encoding", .Encoding, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("Attemps", .Attemps, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))
                        m_Objects.Add(New CLS_FieldValues("ImpresionAutoPagos", IIf(.AutomaticSendToPrinterPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("CorreoEnvioPagosAuto", IIf(.AutomaticSendToMailPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_STRING))
                        m_Objects.Add(New CLS_FieldValues("SavePrePago", If(.SavePrepago, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.T_NUMERIC))

                        ' The skipped argument takes UpdateinBook's default, and Id selects the
                        ' record to change.
                        Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, m_Objects, , ConfigurationInfo.Id)
                    End With
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch ex As Exception
                ' Same wrapping as Insert, with "Update" in the prefix, e.g. a null argument
                ' surfaces as "CLS_ConfiguracionDAL.Update: No recibí los parámetros necesarios
                ' para ejecutar esta funcion."
                Dim sMessage As String = String.Format("CLS_ConfiguracionDAL.Update: {0}", ex.Message)
                Console.WriteLine(sMessage)
                Throw New Exception(sMessage)
            End Try
        End Function

    End Class

End Namespace
