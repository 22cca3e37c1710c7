' Loads and saves one interface-configuration row, mapping its columns to and from a
' CLS_ConfiguracionInfo. The two read methods resolve the table name through CLS_MAESTRA using
' this object's connection string. They query the first row with num_doc above zero and copy it
' field by field, turning "SI"/"NO" text into booleans and raising copy counts of zero or less to
' 1. Insert and Update do the reverse: they build column/value pairs from the same object and pass
' them, with the table prefix, to the inherited InsertinBook and UpdateinBook. The prefix depends
' on InterfaseModule and is read again on every call, so set that value before reading or writing.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

''' <summary>
''' Data-access class for the configuration table; its connection string, InterfaseModule and the
''' Execute/Insert/Update helpers come from CLS_BaseDataObject.
''' </summary>
Public Class CLS_ConfiguracionDAL
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' CARTA_PORTE gives "Cp_ConfigInterfase"; any other module value gives
    ''' "eFact_ConfigInterfase". All four data methods use this property, so changing
    ''' InterfaseModule moves every read and write to the other table.
    ''' </summary>
    Public Overridable ReadOnly Property m_BookNamePrefix As String
        Get
            Select Case InterfaseModule
                Case CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE
                    Return "Cp_ConfigInterfase"
                Case Else
                    Return "eFact_ConfigInterfase"
            End Select
        End Get
    End Property

    Sub New()
    End Sub

    ''' <summary>
    ''' Fills a new object, so when no row matches the caller gets an object with only its default
    ''' values.
    ''' </summary>
    Function GetConfiguracionInterfase() As CLS_ConfiguracionInfo
        Return GetConfiguracionInterfase(New CLS_ConfiguracionInfo)
    End Function

    ''' <summary>
    ''' Fills the object it is given and returns that same object. When the query returns no rows,
    ''' the object comes back untouched. There is no ORDER BY, so if several rows have num_doc above
    ''' zero, the one used is whichever the database returns first.
    ''' </summary>
    Function GetConfiguracionInterfase(ConfiguracionInfo As CLS_ConfiguracionInfo) As CLS_ConfiguracionInfo
        Dim strSQL As String = ""
        Dim tb As System.Data.DataTable
        Dim r As System.Data.DataRow
        Dim strAutoIniciar As String
        Dim BookName As String
        Try

            ' CLS_MAESTRA gets this object's connection string so that it looks up the table name
            ' in the same database this class then queries.
            BookName = New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(m_BookNamePrefix)

            ' A blank name is turned into an exception that includes the prefix. The Catch below
            ' passes it on to the caller.
            If String.IsNullOrWhiteSpace(BookName) Then
                Throw New Exception($"No se encontró el book de configuración ({m_BookNamePrefix}).")
            End If

            ' The num_doc > 0 filter excludes rows whose num_doc is zero or negative.
            strSQL = $"select top 1 * from {BookName} where (num_doc>0);"

            tb = ExecuteDatatable(strSQL, Nothing, Nothing)

            If tb IsNot Nothing And tb.Rows.Count > 0 Then
                r = tb.Rows(0)
                'mostrar registro
                With ConfiguracionInfo
                    ' A null num_doc becomes Id 0. Update later uses Id as the row key.
                    .Id = IIf(Not IsDBNull(r("num_doc")), r("num_doc"), 0)
                    ' Text columns go through ToString, so a DBNull becomes an empty string rather
                    ' than an error, and then surrounding spaces are trimmed.
                    .SucursalPrefix = r("Clave").ToString.Trim

                    .InputDirectory = r("DirEntrada").ToString.Trim
                    .OutputDirectory = r("DirSalida").ToString.Trim
                    .TempDirectory = r("DirTemporal").ToString.Trim

                    .DefaultMail = r("EmailDefault").ToString.Trim
                    .ErrorMailAdmon = r("ErrorMailAdmon").ToString.Trim
                    .MessageToClient = r("MensajeCliente").ToString.Trim

                    ' A flag is True only when the trimmed, upper-cased text equals "SI". For
                    ' example " si " gives True, while "S", "YES", "NO" and null all give False.
                    ' Insert and Update write the same "SI"/"NO" values back.
                    .AutomaticSendToMailFactura = IIf(r("CorreoEnvioAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterFactura = IIf(r("ImpresionAuto").ToString.Trim.ToUpper = "SI", True, False)

                    .PrinterNameFacturas = r("Impresora").ToString.Trim
                    .PrinterNameFacturasAux = r("ImpresoraAux").ToString.Trim
                    ' Two steps give the copy count. A null column gives 1, and the next line then
                    ' raises any value of 0 or less to 1. For example, stored 0 gives 1, stored -2
                    ' gives 1, and stored 3 stays 3.
                    .NumberOfCopiesFactura = IIf(Not IsDBNull(r("NumCopias")), r("NumCopias"), 1)
                    .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)

                    ' A null Attemps gives 1, but unlike the copy counts a stored 0 or negative
                    ' value is kept as is.
                    .Attemps = IIf(Not IsDBNull(r("Attemps")), r("Attemps"), 1)

                    .AutomaticSendToMailNota = IIf(r("CorreoEnvioNotaAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterNota = IIf(r("ImpresionAutoNC").ToString.Trim.ToUpper = "SI", True, False)

                    .PrinterNameNotas = r("ImpresoraNC").ToString.Trim
                    .NumberOfCopiesNotas = IIf(Not IsDBNull(r("NoCopiasNC")), r("NoCopiasNC"), 1)
                    .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)
                    ' This column is upper-cased before trimming rather than after; the comparison
                    ' with "SI" gives the same result either way.
                    strAutoIniciar = r("AutoIniciar").ToString.ToUpper.Trim
                    .AutoStart = IIf(strAutoIniciar = "SI", True, False)
                    ' Each numeric or enum setting falls back to 0 when its column is null.
                    .InterfaseType = IIf(Not IsDBNull(r("InterfaseType")), r("InterfaseType"), 0)
                    .ImportProcess = IIf(Not IsDBNull(r("ImportProcess")), r("ImportProcess"), 0)
                    .AutoSaveClients = IIf(Not IsDBNull(r("AutoSaveClients")), r("AutoSaveClients"), 0)
                    .AutoSaveProducts = IIf(Not IsDBNull(r("AutoSaveProducts")), r("AutoSaveProducts"), 0)
                    .AutoPrintPreInvoice = IIf(Not IsDBNull(r("AutoPrintPreInvoice")), r("AutoPrintPreInvoice"), 0)

                    ' FeedBackProcess is set only when the column has a value. With a null column
                    ' the object keeps whatever FeedBackProcess it already had, which matters when
                    ' the caller passes in an object that is already filled.
                    If Not IsDBNull(r("FeedBackProcess")) Then
                        .FeedBackProcess = CType(r("FeedBackProcess"), CLS_ConfiguracionInfo.eFeedBackProcess)
                    End If
                    .Encoding = IIf(Not IsDBNull(r("Encoding")), r("Encoding"), 0)

                    .AutomaticSendToMailPagos = IIf(r("CorreoEnvioPagosAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterPagos = IIf(r("ImpresionAutoPagos").ToString.Trim.ToUpper = "SI", True, False)

                    ' A non-null SavePrePago becomes 1 when it compares equal to True and 0
                    ' otherwise, then it is turned into a boolean by testing for non-zero. A null
                    ' column gives False.
                    .SavePrepago = (If(Not IsDBNull(r("SavePrePago")), If(r("SavePrePago") = True, 1, 0), 0) <> 0)

                End With
            End If
            Return ConfiguracionInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the configuration row whose Clave equals the given key, always into a new object. A
    ''' null key is treated as an empty string. This method maps columns exactly like
    ''' GetConfiguracionInterfase, so a new column has to be added in both places.
    ''' </summary>
    Function GetConfiguracionInterfaseByClave(ClaveConfiguracion As String) As CLS_ConfiguracionInfo
        Dim strSQL As String = ""
        Dim tb As System.Data.DataTable
        Dim r As System.Data.DataRow
        Dim strAutoIniciar As String
        Dim BookName As String

        Dim ConfiguracionInfo As New CLS_ConfiguracionInfo

        Try

            BookName = New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }.GetHeaderTableName(m_BookNamePrefix)

            ' Single quotes in the key are doubled before being placed in the literal, so A'B is
            ' sent as 'A''B'. The {"Clave"} part only inserts the column name.
            strSQL = $"select top 1 * from {BookName} where (num_doc>0) and ({"Clave"}='{If(ClaveConfiguracion, "").Replace("'", "''")}');"

            tb = ExecuteDatatable(strSQL, Nothing, Nothing)

            ' When no row has this key, the new object is returned with its defaults, including Id
            ' 0.
            If tb IsNot Nothing And tb.Rows.Count > 0 Then
                r = tb.Rows(0)
                'mostrar registro
                With ConfiguracionInfo
                    .Id = IIf(Not IsDBNull(r("num_doc")), r("num_doc"), 0)
                    .SucursalPrefix = r("Clave").ToString.Trim
                    .InputDirectory = r("DirEntrada").ToString.Trim
                    .OutputDirectory = r("DirSalida").ToString.Trim
                    .TempDirectory = r("DirTemporal").ToString.Trim

                    .DefaultMail = r("EmailDefault").ToString.Trim
                    .ErrorMailAdmon = r("ErrorMailAdmon").ToString.Trim
                    .MessageToClient = r("MensajeCliente").ToString.Trim

                    .AutomaticSendToMailFactura = IIf(r("CorreoEnvioAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterFactura = IIf(r("ImpresionAuto").ToString.Trim.ToUpper = "SI", True, False)

                    .PrinterNameFacturas = r("Impresora").ToString.Trim
                    .PrinterNameFacturasAux = r("ImpresoraAux").ToString.Trim
                    .NumberOfCopiesFactura = IIf(Not IsDBNull(r("NumCopias")), r("NumCopias"), 1)
                    .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)

                    .Attemps = IIf(Not IsDBNull(r("Attemps")), r("Attemps"), 1)

                    .AutomaticSendToMailNota = IIf(r("CorreoEnvioNotaAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterNota = IIf(r("ImpresionAutoNC").ToString.Trim.ToUpper = "SI", True, False)

                    .PrinterNameNotas = r("ImpresoraNC").ToString.Trim
                    .NumberOfCopiesNotas = IIf(Not IsDBNull(r("NoCopiasNC")), r("NoCopiasNC"), 1)
                    .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)
                    strAutoIniciar = r("AutoIniciar").ToString.ToUpper.Trim
                    .AutoStart = IIf(strAutoIniciar = "SI", True, False)
                    .InterfaseType = IIf(Not IsDBNull(r("InterfaseType")), r("InterfaseType"), 0)
                    .ImportProcess = IIf(Not IsDBNull(r("ImportProcess")), r("ImportProcess"), 0)
                    .AutoSaveClients = IIf(Not IsDBNull(r("AutoSaveClients")), r("AutoSaveClients"), 0)
                    .AutoSaveProducts = IIf(Not IsDBNull(r("AutoSaveProducts")), r("AutoSaveProducts"), 0)
                    .AutoPrintPreInvoice = IIf(Not IsDBNull(r("AutoPrintPreInvoice")), r("AutoPrintPreInvoice"), 0)

                    ' Because the object is new here, a null FeedBackProcess leaves the enum at
                    ' its default value.
                    If Not IsDBNull(r("FeedBackProcess")) Then
                        .FeedBackProcess = CType(r("FeedBackProcess"), CLS_ConfiguracionInfo.eFeedBackProcess)
                    End If
                    .Encoding = IIf(Not IsDBNull(r("Encoding")), r("Encoding"), 0)

                    .AutomaticSendToMailPagos = IIf(r("CorreoEnvioPagosAuto").ToString.Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterPagos = IIf(r("ImpresionAutoPagos").ToString.Trim.ToUpper = "SI", True, False)

                    .SavePrepago = (If(Not IsDBNull(r("SavePrePago")), If(r("SavePrePago") = True, 1, 0), 0) <> 0)

                End With
            End If
            ' The returned object is always a new instance, whether or not a row was found.
            Return ConfiguracionInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Adds a configuration row from the object's values and returns the integer that InsertinBook
    ''' returns. num_doc is not included in the list, so any id the new row gets comes from
    ''' InsertinBook or the table. A null argument raises an exception. Any error is written to the
    ''' console and raised again as a plain Exception whose message starts with the class and method
    ''' name.
    ''' </summary>
    Public Function Insert(ConfiguracionInfo As CLS_ConfiguracionInfo) As Integer

        Dim strMensaje As String = ""

        Try

            If ConfiguracionInfo IsNot Nothing Then

                Dim lstFieldValues As New List(Of CLS_FieldValues)

                With ConfiguracionInfo
                    ' Flags are written as "SI"/"NO" text so that both read methods, which compare
                    ' with "SI", turn them back into the same booleans.
                    lstFieldValues.Add(New CLS_FieldValues("CorreoEnvioAuto", IIf(.AutomaticSendToMailFactura, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("CorreoEnvioNotaAuto", IIf(.AutomaticSendToMailNota, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresionAuto", IIf(.AutomaticSendToPrinterFactura, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresionAutoNC", IIf(.AutomaticSendToPrinterNota, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoIniciar", IIf(.AutoStart, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("Clave", .SucursalPrefix, FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("ErrorMailAdmon", .ErrorMailAdmon, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresoraAux", .PrinterNameFacturasAux, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("EmailDefault", .DefaultMail, FieldType.StringField))
                    ' Enum settings are stored as their integer values. The read methods convert
                    ' those integers back into the enums.
                    lstFieldValues.Add(New CLS_FieldValues("FeedBackProcess", CInt(.FeedBackProcess), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("ImportProcess", CInt(.ImportProcess), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("DirEntrada", .InputDirectory, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("InterfaseType", CInt(.InterfaseType), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("NumCopias", .NumberOfCopiesFactura, FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("NoCopiasNC", .NumberOfCopiesNotas, FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("DirSalida", .OutputDirectory, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("Impresora", .PrinterNameFacturas, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresoraNC", .PrinterNameNotas, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("DirTemporal", .TempDirectory, FieldType.StringField))
                    ' These three settings are written as 1 or 0 depending on their truth value. A
                    ' null column read back gives 0.
                    lstFieldValues.Add(New CLS_FieldValues("AutoSaveClients", IIf(.AutoSaveClients, 1, 0), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoSaveProducts", IIf(.AutoSaveProducts, 1, 0), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoPrintPreInvoice", IIf(.AutoPrintPreInvoice, 1, 0), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("Encoding", CInt(.Encoding), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("Attemps", .Attemps, FieldType.IntField))

                    lstFieldValues.Add(New CLS_FieldValues("ImpresionAutoPagos", IIf(.AutomaticSendToPrinterPagos, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("CorreoEnvioPagosAuto", IIf(.AutomaticSendToMailPagos, "SI", "NO"), FieldType.NumericField))
                    ' SavePrePago is written as 1 or 0. On read it is compared with True and
                    ' tested for non-zero.
                    lstFieldValues.Add(New CLS_FieldValues("SavePrePago", If(.SavePrepago, 1, 0), FieldType.IntField))

                End With

                ' Only the prefix is passed here; turning it into the real table name is left to
                ' InsertinBook. This differs from the read methods, which resolve the name
                ' themselves.
                Return InsertinBook(m_BookNamePrefix, lstFieldValues, Nothing)

            Else

                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")

            End If

        Catch ex As Exception
            strMensaje = $"CLS_ConfiguracionDAL.Insert: {ex.Message}"
            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try

    End Function

    ''' <summary>
    ''' Writes every setting back to the row identified by the object's Id and returns the integer
    ''' that UpdateinBook returns. Id should come from an earlier read, which takes it from num_doc.
    ''' An object that was never matched to a row has Id 0, which no row with num_doc above zero can
    ''' match.
    ''' </summary>
    Public Function Update(ConfigurationInfo As CLS_ConfiguracionInfo) As Integer

        Dim strMensaje As String = ""

        Try

            If ConfigurationInfo IsNot Nothing Then

                With ConfigurationInfo

                    Dim lstFieldValues As New List(Of CLS_FieldValues)

                    ' num_doc is sent together with the other columns, and Id is also passed
                    ' separately below as the row key.
                    lstFieldValues.Add(New CLS_FieldValues("num_doc", .Id, FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("ErrorMailAdmon", .ErrorMailAdmon, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresoraAux", .PrinterNameFacturasAux, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("CorreoEnvioNotaAuto", IIf(.AutomaticSendToMailNota, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("CorreoEnvioAuto", IIf(.AutomaticSendToMailFactura, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresionAuto", IIf(.AutomaticSendToPrinterFactura, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresionAutoNC", IIf(.AutomaticSendToPrinterNota, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoIniciar", IIf(.AutoStart, "SI", "NO"), FieldType.NumericField))
                    ' Clave is sent with the same FieldType as Insert uses. Because Clave is part
                    ' of the update, this call can change a row's key, and
                    ' GetConfiguracionInterfaseByClave looks rows up by that key.
                    lstFieldValues.Add(New CLS_FieldValues("Clave", .SucursalPrefix, FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("EmailDefault", .DefaultMail, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("FeedBackProcess", CInt(.FeedBackProcess), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("ImportProcess", CInt(.ImportProcess), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("DirEntrada", .InputDirectory, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("InterfaseType", CInt(.InterfaseType), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("NumCopias", .NumberOfCopiesFactura, FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("NoCopiasNC", .NumberOfCopiesNotas, FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("DirSalida", .OutputDirectory, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("Impresora", .PrinterNameFacturas, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresoraNC", .PrinterNameNotas, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("DirTemporal", .TempDirectory, FieldType.StringField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoSaveClients", IIf(.AutoSaveClients, 1, 0), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoSaveProducts", IIf(.AutoSaveProducts, 1, 0), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("AutoPrintPreInvoice", IIf(.AutoPrintPreInvoice, 1, 0), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("Encoding", CInt(.Encoding), FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("Attemps", .Attemps, FieldType.IntField))
                    lstFieldValues.Add(New CLS_FieldValues("ImpresionAutoPagos", IIf(.AutomaticSendToPrinterPagos, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("CorreoEnvioPagosAuto", IIf(.AutomaticSendToMailPagos, "SI", "NO"), FieldType.NumericField))
                    lstFieldValues.Add(New CLS_FieldValues("SavePrePago", If(.SavePrepago, 1, 0), FieldType.IntField))

                    ' Returning from inside the With block ends the method. Any exception raised
                    ' by UpdateinBook reaches the Catch below.
                    Return UpdateinBook(m_BookNamePrefix, lstFieldValues, Nothing, ConfigurationInfo.Id)

                End With

            Else

                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")

            End If

        Catch ex As Exception
            ' Errors are wrapped the same way as in Insert: the message gets the class and method
            ' name in front, is written to the console, and is raised again as a new plain
            ' Exception.
            strMensaje = $"CLS_ConfiguracionDAL.Update: {ex.Message}"
            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try

    End Function


End Class
