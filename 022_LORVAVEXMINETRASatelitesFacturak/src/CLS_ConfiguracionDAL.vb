' Reads and writes the interface configuration record kept in an eBOOK book, whose name depends on
' the running interface module. Insert and Update turn a CLS_ConfiguracionInfo into a list of
' column, value and field-type entries and pass it to the eBOOK insert or update helpers. The two
' readers resolve the book's header table, query one row through the inherited ExecuteDatatable
' and ConnectionString, and copy its columns back into a CLS_ConfiguracionInfo. Booleans are
' stored either as the strings SI/NO or as the numbers 1/0 depending on the column, and the
' readers decode each column with the matching rule, so the writer and reader mappings must be
' changed together.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.BaseCompanyAdministration.DataLayer
Imports LORVAVEX.MINETRA.SignDocument.eBOOK.DataLayer


''' ****************************************************************************************
''' <summary>
''' Clase de acceso a datos para los objetos del tipo <see cref="CLS_ConfiguracionInfo">CLS_ConfiguracionInfo</see>
'''  en la tabla 'Configuracion' de la base de datos.
''' </summary>
''' <remarks>
''' Se utiliza el objeto <see cref="CLS_BaseDataObject">CLS_BaseDataObject</see> para abstraer la conexión, también este 
''' objeto depende del objeto <see cref="CLS_ConfiguracionInfo">CLS_ConfiguracionInfo</see> para establecer las propiedades del
''' objeto que maneja los datos.
''' </remarks>
''' ****************************************************************************************
Public Class CLS_ConfiguracionDAL
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Book name used by Insert, Update and both readers. It is chosen on each access from the
    ''' module-level MOD_General.InterfaseModule value rather than stored, so changing that value
    ''' between calls sends later reads and writes to the other book. Because it is Overridable, a
    ''' derived class can point all of these operations at another book.
    ''' </summary>
    Public Overridable ReadOnly Property m_BookNamePrefix As String
        Get
            Select Case MOD_General.InterfaseModule
                Case CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE
                    Return "Cp_ConfigInterfase"
                ' Any module other than CARTA_PORTE falls back to this book, including values
                ' added to the enumeration later.
                Case Else
                    Return "eFact_ConfigInterfase"
            End Select
        End Get
    End Property
    ''' **********************************************************************
    ''' <summary>
    ''' Inserta un objeto de tipo <see cref="CLS_ConfiguracionInfo">CLS_ConfiguracionInfo</see> 
    ''' en la tabla 'Configuracion' de la base de datos.
    ''' </summary>
    ''' <param name="ConfiguracionInfo">Valor del objeto que se va a Insertar, el valor "Clave" 
    ''' debe ser único en la tabla.</param>
    ''' <returns>
    ''' El ID del objeto insertado.
    ''' </returns>
    ''' ****************************************************************************************
    Public Function Insert(ConfiguracionInfo As CLS_ConfiguracionInfo) As Integer
        ' Both failure paths end in the Catch below: a Nothing argument throws inside this Try and
        ' is caught by the same block, so the caller sees that message with the method-name prefix
        ' added.
        Try
            'aquí se iniciará la real rutina de actualización
            If ConfiguracionInfo IsNot Nothing Then
                ' Each entry pairs a column name with its value and eBOOK field type. The list
                ' carries the configuration columns but not num_doc, which Insert does not send.
                Dim lFvItms As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With ConfiguracionInfo
                    ' Flags in text columns are encoded as the strings SI or NO. The readers treat
                    ' only a trimmed, upper-cased SI as True, so any other text written here would
                    ' read back as False.
                    lFvItms.Add(New CLS_FieldValues("CorreoEnvioAuto", IIf(.AutomaticSendToMailFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lFvItms.Add(New CLS_FieldValues("CorreoEnvioNotaAuto", IIf(.AutomaticSendToMailNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lFvItms.Add(New CLS_FieldValues("ImpresionAuto", IIf(.AutomaticSendToPrinterFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lFvItms.Add(New CLS_FieldValues("ImpresionAutoNC", IIf(.AutomaticSendToPrinterNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lFvItms.Add(New CLS_FieldValues("AutoIniciar", IIf(.AutoStart, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    ' Clave holds SucursalPrefix and is the value GetConfiguracionInterfaseByClave
                    ' filters on; the doc comment above requires it to be unique in the table.
                    lFvItms.Add(New CLS_FieldValues("Clave", .SucursalPrefix, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lFvItms.Add(New CLS_FieldValues("EmailDefault", .DefaultMail, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("ErrorMailAdmon", .ErrorMailAdmon, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("ImpresoraAux", .PrinterNameFacturasAux, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("FeedBackProcess", .FeedBackProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("ImportProcess", .ImportProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("DirEntrada", .InputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("InterfaseType", .InterfaseType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("NumCopias", .NumberOfCopiesFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("NoCopiasNC", .NumberOfCopiesNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("DirSalida", .OutputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("Impresora", .PrinterNameFacturas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("ImpresoraNC", .PrinterNameNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lFvItms.Add(New CLS_FieldValues("DirTemporal", .TempDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    ' These three flags use the numeric 1/0 encoding instead of SI/NO, matching
                    ' the readers, which assign the stored number straight back to the properties.
                    lFvItms.Add(New CLS_FieldValues("AutoSaveClients", IIf(.AutoSaveClients, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("AutoSaveProducts", IIf(.AutoSaveProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("AutoPrintPreInvoice", IIf(.AutoPrintPreInvoice, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    ' Encoding is stored as its integer form; the readers assign that number back
                    ' and use 0 when the column is null.
                    lFvItms.Add(New CLS_FieldValues("Encoding", CInt(.Encoding), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("Attemps", .Attemps, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lFvItms.Add(New CLS_FieldValues("ImpresionAutoPagos", IIf(.AutomaticSendToPrinterPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lFvItms.Add(New CLS_FieldValues("CorreoEnvioPagosAuto", IIf(.AutomaticSendToMailPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    ' SavePrePago also uses 1/0, but through the typed If operator rather than
                    ' IIf; the readers decode it by comparing the stored value with True.
                    lFvItms.Add(New CLS_FieldValues("SavePrePago", If(.SavePrepago, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                End With
                ' Whatever InsertinBook returns, documented above as the new row's ID, is passed
                ' to the caller unchanged.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(Me.m_BookNamePrefix, lFvItms, Nothing)

            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Every failure, including the Nothing check above, is written to the console and
            ' rethrown as a plain Exception whose message is the original text prefixed with
            ' "CLS_ConfiguracionDAL.Insert: ". Only the message text is carried over into the new
            ' exception.
            Dim strEx As String = String.Format("CLS_ConfiguracionDAL.Insert: {0}", ex.Message)
            System.Console.WriteLine(strEx)
            Throw New Exception(strEx)
        End Try
    End Function


    ''' **********************************************************************
    ''' <summary>
    ''' Actualiza un objeto de tipo <see cref="CLS_ConfiguracionInfo">CLS_ConfiguracionInfo</see> 
    ''' en la tabla 'Configuracion' de la base de datos.
    ''' </summary>
    ''' <param name="ConfigurationInfo">Valor del objeto que se va a Actualizar, el valor "Clave" 
    ''' debe ser único en la tabla.</param>
    ''' <returns>
    ''' El número de registros actualizados.
    ''' </returns>
    ''' ****************************************************************************************
    Public Function Update(ConfigurationInfo As CLS_ConfiguracionInfo) As Integer
        Try
            'aquí se iniciará la real rutina de actualización
            If ConfigurationInfo IsNot Nothing Then
                With ConfigurationInfo
                    Dim lPrpItms As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    ' Unlike Insert, the list starts with num_doc set from Id, and Id is also
                    ' passed to UpdateinBook below as the key of the row to change. The object
                    ' should therefore come from one of the readers, which fill Id from num_doc.
                    lPrpItms.Add(New CLS_FieldValues("num_doc", .Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    ' The column set and encodings mirror Insert, except for the order of the
                    ' first two mail flags. A column added to one method must also be added to the
                    ' other and to both readers.
                    lPrpItms.Add(New CLS_FieldValues("CorreoEnvioNotaAuto", IIf(.AutomaticSendToMailNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("CorreoEnvioAuto", IIf(.AutomaticSendToMailFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("ImpresionAuto", IIf(.AutomaticSendToPrinterFactura, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("ImpresionAutoNC", IIf(.AutomaticSendToPrinterNota, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("AutoIniciar", IIf(.AutoStart, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("Clave", .SucursalPrefix, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("EmailDefault", .DefaultMail, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("ErrorMailAdmon", .ErrorMailAdmon, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("ImpresoraAux", .PrinterNameFacturasAux, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("FeedBackProcess", .FeedBackProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("ImportProcess", .ImportProcess, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("DirEntrada", .InputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("InterfaseType", .InterfaseType, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("MensajeCliente", .MessageToClient, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("NumCopias", .NumberOfCopiesFactura, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("NoCopiasNC", .NumberOfCopiesNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("DirSalida", .OutputDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("Impresora", .PrinterNameFacturas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("ImpresoraNC", .PrinterNameNotas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("DirTemporal", .TempDirectory, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtText))
                    lPrpItms.Add(New CLS_FieldValues("AutoSaveClients", IIf(.AutoSaveClients, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("AutoSaveProducts", IIf(.AutoSaveProducts, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("AutoPrintPreInvoice", IIf(.AutoPrintPreInvoice, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("Encoding", CInt(.Encoding), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("Attemps", .Attemps, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    lPrpItms.Add(New CLS_FieldValues("ImpresionAutoPagos", IIf(.AutomaticSendToPrinterPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("CorreoEnvioPagosAuto", IIf(.AutomaticSendToMailPagos, "SI", "NO"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtString))
                    lPrpItms.Add(New CLS_FieldValues("SavePrePago", If(.SavePrepago, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.edtNumeric))
                    ' The count of updated rows comes straight from UpdateinBook, returned from
                    ' inside the With block.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(Me.m_BookNamePrefix, lPrpItms, Nothing, ConfigurationInfo.Id)
                End With
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            ' Same logging and wrapping as Insert, with the Update prefix.
            Dim strEx As String = String.Format("CLS_ConfiguracionDAL.Update: {0}", ex.Message)
            Console.WriteLine(strEx)
            Throw New Exception(strEx)

        End Try

    End Function

    ''' **********************************************************************
    ''' <summary>
    ''' Recupera el objeto de tipo <see cref="CLS_ConfiguracionInfo">CLS_ConfiguracionInfo</see> 
    ''' de la configuración de la interfase a partir de la base de datos.
    ''' </summary>
    ''' <returns>El objeto de tipo <see cref="CLS_ConfiguracionInfo">CLS_ConfiguracionInfo</see>
    ''' con la configuración leída.</returns>
    ''' ****************************************************************************************
    Public Function GetConfiguracionInterfase() As CLS_ConfiguracionInfo
        ' Convenience overload that fills a fresh CLS_ConfiguracionInfo. When the book has no
        ' qualifying row, the caller gets an object holding only the class's own defaults.
        Return GetConfiguracionInterfase(New CLS_ConfiguracionInfo())

    End Function
    ''' <summary>
    ''' Fills the supplied object in place and returns that same instance. When no row is found, or
    ''' a column is skipped because it is null, the caller's existing values remain, so a
    ''' pre-populated object keeps them.
    ''' </summary>
    Public Function GetConfiguracionInterfase(ConfiguracionInfo As CLS_ConfiguracionInfo) As CLS_ConfiguracionInfo
        Dim strSql As String = ""
        Try
            ' A separate CLS_MAESTRA helper is created with this object's connection string. It is
            ' used only to turn the book prefix into the physical header table name for the query.
            Dim oBookDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strBookHdr As String = oBookDal.GetHeaderTableName(Me.m_BookNamePrefix)
            ' An empty or whitespace table name means the book could not be resolved. Failing here
            ' stops a query with no table name, and the message includes the prefix that was
            ' searched for.
            If String.IsNullOrWhiteSpace(strBookHdr) Then Throw New Exception(String.Format("No se encontró el book de configuración ({0}).", Me.m_BookNamePrefix))
            ' The table name goes into the SQL text directly. The num_doc>0 filter skips rows with
            ' zero or negative document numbers, and because TOP 1 has no ORDER BY, the database
            ' chooses which row comes back when several qualify.
            strSql = String.Format("select top 1 * from {0} where (num_doc>0);", strBookHdr)
            'aquí se iniciará la real rutina de recuperación
            Dim dtTable As DataTable = ExecuteDatatable(strSql, Nothing, Nothing)
            ' With no qualifying row the With block is skipped, and the object is returned exactly
            ' as it was passed in.
            If dtTable IsNot Nothing And dtTable.Rows.Count > 0 Then
                Dim drwRow As DataRow = dtTable.Rows(0)   'el primer registro, hay solo uno 
                ' por lo que se generó el strSql.
                With ConfiguracionInfo
                    ' IIf evaluates both branches, so drwRow("num_doc") is read even when it is
                    ' null; the null case maps Id to 0.
                    .Id = IIf(Not IsDBNull(drwRow("num_doc")), drwRow("num_doc"), 0)
                    ' Text columns rely on DBNull.ToString() giving an empty string, so a null
                    ' column becomes "" rather than raising an error. Surrounding spaces are
                    ' trimmed.
                    .SucursalPrefix = drwRow("Clave").ToString().Trim
                    .InputDirectory = drwRow("DirEntrada").ToString().Trim
                    .OutputDirectory = drwRow("DirSalida").ToString().Trim
                    .TempDirectory = drwRow("DirTemporal").ToString().Trim
                    .DefaultMail = drwRow("EmailDefault").ToString().Trim
                    .ErrorMailAdmon = drwRow("ErrorMailAdmon").ToString().Trim
                    .MessageToClient = drwRow("MensajeCliente").ToString().Trim
                    ' SI/NO flags are compared after trimming and upper-casing: " si " reads as
                    ' True, while NO, null, empty or any other text reads as False.
                    .AutomaticSendToMailFactura = IIf(drwRow("CorreoEnvioAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterFactura = IIf(drwRow("ImpresionAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .PrinterNameFacturas = drwRow("Impresora").ToString().Trim
                    .PrinterNameFacturasAux = drwRow("ImpresoraAux").ToString().Trim
                    ' Copy counts are set in two passes: null becomes 1, then any value of 0 or
                    ' below is raised to 1. Traced: null gives 1, 0 gives 1, -2 gives 1, and 3
                    ' stays 3, so a mapped row yields at least one copy.
                    .NumberOfCopiesFactura = IIf(Not IsDBNull(drwRow("NumCopias")), drwRow("NumCopias"), 1)
                    .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)
                    ' Attemps defaults to 1 only when null; unlike the copy counts, a stored 0 or
                    ' negative value is kept.
                    .Attemps = IIf(Not IsDBNull(drwRow("Attemps")), drwRow("Attemps"), 1)
                    .AutomaticSendToMailNota = IIf(drwRow("CorreoEnvioNotaAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterNota = IIf(drwRow("ImpresionAutoNC").ToString().Trim.ToUpper = "SI", True, False)
                    .PrinterNameNotas = drwRow("ImpresoraNC").ToString().Trim
                    .NumberOfCopiesNotas = IIf(Not IsDBNull(drwRow("NoCopiasNC")), drwRow("NoCopiasNC"), 1)
                    .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)
                    ' Here the value is upper-cased before trimming, the reverse of the other
                    ' flags, which gives the same result when comparing with SI.
                    Dim strValue As String = drwRow("AutoIniciar").ToString().ToUpper.Trim

                    .AutoStart = IIf(strValue = "SI", True, False)
                    .InterfaseType = IIf(Not IsDBNull(drwRow("InterfaseType")), drwRow("InterfaseType"), 0)
                    .ImportProcess = IIf(Not IsDBNull(drwRow("ImportProcess")), drwRow("ImportProcess"), 0)
                    ' The 1/0 flags written by Insert and Update are assigned straight from the
                    ' stored value, with null mapped to 0; conversion to the property's type
                    ' happens on assignment.
                    .AutoSaveClients = IIf(Not IsDBNull(drwRow("AutoSaveClients")), drwRow("AutoSaveClients"), 0)
                    .AutoSaveProducts = IIf(Not IsDBNull(drwRow("AutoSaveProducts")), drwRow("AutoSaveProducts"), 0)
                    .AutoPrintPreInvoice = IIf(Not IsDBNull(drwRow("AutoPrintPreInvoice")), drwRow("AutoPrintPreInvoice"), 0)
                    ' FeedBackProcess is the only column with no default. When it is null the
                    ' property keeps its prior value: for the parameterless overload, whatever a
                    ' new CLS_ConfiguracionInfo holds; for this overload, the caller's value.
                    If Not IsDBNull(drwRow("FeedBackProcess")) Then
                        .FeedBackProcess = drwRow("FeedBackProcess")
                    End If
                    .Encoding = IIf(Not IsDBNull(drwRow("Encoding")), drwRow("Encoding"), 0)
                    .AutomaticSendToMailPagos = IIf(drwRow("CorreoEnvioPagosAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterPagos = IIf(drwRow("ImpresionAutoPagos").ToString().Trim.ToUpper = "SI", True, False)
                    ' SavePrePago is decoded by comparing the stored value with True, which yields
                    ' 1 when they compare equal and 0 otherwise; a null column also yields 0.
                    .SavePrepago = If(Not IsDBNull(drwRow("SavePrePago")),
                                 If(drwRow("SavePrePago") = True, 1, 0),
                                 0)
                End With
            End If
            ' The same instance is returned whether or not a row was mapped.
            Return ConfiguracionInfo
        Catch ex As Exception
            ' Failures are rethrown as the same exception object, without the console logging or
            ' method-name prefix that Insert and Update add.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Looks up the configuration row whose Clave equals the given key, under the same num_doc&gt;0
    ''' filter, and maps it with the same column rules as GetConfiguracionInterfase. The two
    ''' mappings are separate copies and must be kept in step.
    ''' </summary>
    Public Function GetConfiguracionInterfaseByClave(ClaveConfiguracion As String) As CLS_ConfiguracionInfo
        Dim strSql As String = ""
        Dim dtTable As DataTable = Nothing
        Dim drwRow As DataRow = Nothing
        Dim strValue As String = ""
        Dim strBookHdr As String = ""
        ' A fresh instance is used, so when no row matches the key the caller gets this default
        ' object back rather than Nothing.
        Dim oConfigurationInfo As New CLS_ConfiguracionInfo

        Try
            'aquí se iniciará la real rutina de recuperación
            Dim oBookDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            strBookHdr = oBookDal.GetHeaderTableName(Me.m_BookNamePrefix)

            ' The key is embedded as a quoted SQL literal: Nothing becomes an empty string, and
            ' each single quote is doubled, so a key of A'B is sent as 'A''B'. The column name
            ' Clave is passed as a format argument but is fixed text.
            strSql = String.Format("select top 1 * from {0} where (num_doc>0) and ({1}='{2}');", strBookHdr, "Clave",
                                   If(ClaveConfiguracion, "").Replace("'", "''"))
            dtTable = Me.ExecuteDatatable(strSql, Nothing, Nothing)
            If dtTable IsNot Nothing And dtTable.Rows.Count > 0 Then
                ' When several rows share the same Clave, TOP 1 returns one of them; the doc
                ' comments on Insert and Update require Clave to be unique.
                drwRow = dtTable.Rows(0)   ' el primer registro, hay solo uno
                ' por lo que se generó el strSql.
                With oConfigurationInfo
                    .Id = IIf(Not IsDBNull(drwRow("num_doc")), drwRow("num_doc"), 0)
                    .SucursalPrefix = drwRow("Clave").ToString().Trim
                    .InputDirectory = drwRow("DirEntrada").ToString().Trim
                    .OutputDirectory = drwRow("DirSalida").ToString().Trim
                    .TempDirectory = drwRow("DirTemporal").ToString().Trim
                    .DefaultMail = drwRow("EmailDefault").ToString().Trim
                    .ErrorMailAdmon = drwRow("ErrorMailAdmon").ToString().Trim
                    .MessageToClient = drwRow("MensajeCliente").ToString().Trim
                    .AutomaticSendToMailFactura = IIf(drwRow("CorreoEnvioAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterFactura = IIf(drwRow("ImpresionAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .PrinterNameFacturas = drwRow("Impresora").ToString().Trim
                    .PrinterNameFacturasAux = drwRow("ImpresoraAux").ToString().Trim
                    ' Same two-step copy-count rule as in GetConfiguracionInterfase: null or any
                    ' value below 1 becomes 1.
                    .NumberOfCopiesFactura = IIf(Not IsDBNull(drwRow("NumCopias")), drwRow("NumCopias"), 1)
                    .NumberOfCopiesFactura = IIf(.NumberOfCopiesFactura <= 0, 1, .NumberOfCopiesFactura)
                    .Attemps = IIf(Not IsDBNull(drwRow("Attemps")), drwRow("Attemps"), 1)
                    .AutomaticSendToMailNota = IIf(drwRow("CorreoEnvioNotaAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterNota = IIf(drwRow("ImpresionAutoNC").ToString().Trim.ToUpper = "SI", True, False)
                    .PrinterNameNotas = drwRow("ImpresoraNC").ToString().Trim
                    .NumberOfCopiesNotas = IIf(Not IsDBNull(drwRow("NoCopiasNC")), drwRow("NoCopiasNC"), 1)
                    .NumberOfCopiesNotas = IIf(.NumberOfCopiesNotas <= 0, 1, .NumberOfCopiesNotas)
                    strValue = drwRow("AutoIniciar").ToString().ToUpper.Trim
                    .AutoStart = IIf(strValue = "SI", True, False)
                    .InterfaseType = IIf(Not IsDBNull(drwRow("InterfaseType")), drwRow("InterfaseType"), 0)
                    .ImportProcess = IIf(Not IsDBNull(drwRow("ImportProcess")), drwRow("ImportProcess"), 0)
                    .AutoSaveClients = IIf(Not IsDBNull(drwRow("AutoSaveClients")), drwRow("AutoSaveClients"), 0)
                    .AutoSaveProducts = IIf(Not IsDBNull(drwRow("AutoSaveProducts")), drwRow("AutoSaveProducts"), 0)
                    .AutoPrintPreInvoice = IIf(Not IsDBNull(drwRow("AutoPrintPreInvoice")), drwRow("AutoPrintPreInvoice"), 0)
                    ' As in the other reader, a null FeedBackProcess leaves the property at its
                    ' value on the new object.
                    If Not IsDBNull(drwRow("FeedBackProcess")) Then
                        .FeedBackProcess = drwRow("FeedBackProcess")
                    End If
                    .Encoding = IIf(Not IsDBNull(drwRow("Encoding")), drwRow("Encoding"), 0)
                    .AutomaticSendToMailPagos = IIf(drwRow("CorreoEnvioPagosAuto").ToString().Trim.ToUpper = "SI", True, False)
                    .AutomaticSendToPrinterPagos = IIf(drwRow("ImpresionAutoPagos").ToString().Trim.ToUpper = "SI", True, False)

                    ' Same SavePrePago decoding as in the other reader: it compares with True, and
                    ' null yields 0.
                    .SavePrepago = If(Not IsDBNull(drwRow("SavePrePago")),
                                 If(drwRow("SavePrePago") = True, 1, 0),
                                 0)

                End With
            End If
            Return oConfigurationInfo
        Catch ex As Exception
            ' Same plain rethrow as the other reader, with no logging or prefix.
            Throw ex
        End Try
    End Function

End Class
