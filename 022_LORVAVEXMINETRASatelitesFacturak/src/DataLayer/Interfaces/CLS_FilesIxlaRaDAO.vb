' Imports pipe-delimited invoice files from the configured input folder into SQL Server and then
' archives them. For each .dig header file that has a matching .CPO detail file, ImportDocuments
' builds one T-SQL script. The script skips the invoice if its series and control number already
' exist; otherwise it inserts the header, captures the new identity and inserts one detail row per
' .CPO line, all inside one transaction. When the script returns a header id and a .USD file with
' the same base name exists, ImportComplementoAutosUsados stores a used-vehicle record linked to
' that id. The files are then moved into a per-series folder under a monthly archive folder. A
' failure in one file is reported through SetNewMensaje and the loop moves on; failures outside
' the loop are written to the console and rethrown.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Xml.Serialization
Imports System.Text

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Holds no state besides a connection string. ImportDocuments reads the global gSystemConfig
    ''' for its input folder and executes on the global system connection string, so a caller only
    ''' needs that configuration loaded before calling it.
    ''' </summary>
    Public Class CLS_FilesIxlaRaDAO
        ''' <summary>
        ''' Backing field for SQLConnectionString; set either through the property or through the
        ''' one-argument constructor.
        ''' </summary>
        Private m_SQLConnectionString As String
        Public Property SQLConnectionString As String
            Get
                Return m_SQLConnectionString
            End Get
            Set(value As String)
                m_SQLConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves SQLConnectionString as Nothing; the import path executes on the global system
        ''' connection string instead.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores the given string as SQLConnectionString; the value is not checked or opened here.
        ''' </summary>
        Public Sub New(SQLConnString As String)
            m_SQLConnectionString = SQLConnString
        End Sub

        ''' <summary>
        ''' Entry point of the import. It requires gSystemConfig to be loaded with a non-empty
        ''' InputDirectory. Files are handled one at a time, in the order Directory.GetFiles returns
        ''' them, and each file's success or failure is independent of the others. A file is either
        ''' fully inserted or not inserted at all, because the transaction covers the header and
        ''' every detail row; archiving happens only after the script has run.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                ' The empty-directory test only fires when the config object exists. If
                ' gSystemConfig is Nothing, the AndAlso short-circuits and the next line raises
                ' the configuration message instead. Both exceptions land in the outer handler and
                ' abort the whole run.
                If gSystemConfig IsNot Nothing AndAlso String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then Throw New Exception("Debe indicar el directorio de entrada de la interface.")
                If gSystemConfig Is Nothing Then Throw New Exception("Debe completar la configuración de la interface.")
                ' GetFiles searches only the top level of the folder and returns an empty array
                ' when nothing matches, so an empty folder ends the method without touching the
                ' database.
                Dim DIGFiles As String() = Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")
                If DIGFiles Is Nothing OrElse DIGFiles.Length <= 0 Then Return
                '
                For Each CurrentDIGFile As String In DIGFiles
                    ' Per-file handler: any exception for this .dig, from a short field list to a
                    ' SQL error, is reported through SetNewMensaje. The loop then continues with
                    ' the next file and leaves this one's files in the input folder.
                    Try
                        Dim fi As New FileInfo(CurrentDIGFile)
                        ' A search pattern with a three-character extension also matches longer
                        ' extensions, such as ".digx". This case-insensitive comparison keeps only
                        ' files whose extension is exactly .dig.
                        If String.Compare(fi.Extension, ".dig", True) <> 0 Then Continue For
                        '
                        Dim FullFileName As String = fi.FullName
                        ' Companion files share the .dig base name, for example C:\in\A001.dig
                        ' pairs with C:\in\A001.CPO and C:\in\A001.USD.
                        Dim CPOFileName As String = Path.ChangeExtension(fi.FullName, ".CPO")
                        ' The .USD file is optional; only the .dig and .CPO must both exist for
                        ' the import to proceed.
                        Dim USDFileName As String = Path.ChangeExtension(fi.FullName, ".USD")
                        '
                        If File.Exists(FullFileName) AndAlso File.Exists(CPOFileName) Then
                            ' Both readers use UTF7, the same encoding the complement import uses
                            ' for the .USD file.
                            Dim fd As StreamReader
                            Dim fe As StreamReader
                            '
                            fd = New StreamReader(FullFileName, System.Text.Encoding.UTF7)
                            fe = New StreamReader(CPOFileName, System.Text.Encoding.UTF7)
                            ' The Finally below closes both readers on every exit from this block,
                            ' including the Continue For paths and any exception raised while
                            ' building or running the script.
                            Try
                            '
                            If fd Is Nothing Then Continue For
                            '
                            'aqui ya tengo los dos archivos abiertos.
                            'Comienzo con el archvio principal.
                            Dim data As String = fd.ReadToEnd()
                            ' The whole .dig file is one record. Field N is the Nth slot after the
                            ' first pipe, and slot 0 is never read. For "x|FAC|1001|A|..." slot 1
                            ' is "FAC", slot 2 is "1001" and slot 3 is "A". At least 112 slots (0
                            ' to 111) must be present, or an index error sends the file to the
                            ' per-file handler before any SQL has run.
                            If data Is Nothing Then Continue For
                            Dim FieldsInformation As String() = data.Split("|"c)
                            'Ahora si comienza el proceso de SQL
                            Dim SqlEncabezado As New StringBuilder
                            'como no tengo el ID de encabezado, necesito sacarlo despues de insertar el encabezado.
                            SqlEncabezado.AppendLine(String.Format("if not exists(select id from FacturaEncabezado where {0} = '{1}' ", "Serie", Funciones.sqlEscape(FieldsInformation(3).Trim)))
                            SqlEncabezado.Append(String.Format("and {0} = '{1}')", "NoDeControl", Funciones.sqlEscape(FieldsInformation(12).Trim)))

                            SqlEncabezado.AppendLine("begin")
                            ' Column order must stay aligned one for one with the VALUES list
                            ' built below. Adding, removing or moving a column here requires the
                            ' same change at the matching position there.
                            SqlEncabezado.AppendLine("INSERT INTO [FacturaEncabezado]")
                            SqlEncabezado.Append(String.Format("([{0}]", "TipoDocumento"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoFacturaFolio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Serie"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ClaveSucursal"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Fecha"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FormaDePago"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "CondicionesDePago"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "MetodoDePago"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "MotivoDeDescuento"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Moneda"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "TipoDeCambio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoDeControl"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoDeOrden"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoDeRemision"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorClave"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorRFC"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorNombreComercial"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorRazonSocial"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorCalle"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorNoExterior"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorNoInterior"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorReferencia"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorColonia"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorLocalidad"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorMunicipio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEstado"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorPais"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorCodigoPostal"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEmail"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarANombre"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarARazonSocial"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarADireccion"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ReceptorEntregarAEstado"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubTotal"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "DescuentoPorcentaje"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "DescuentoImporte"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "IvaRetenido"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "IsrRetenido"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "IvaPorcentaje"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "IvaImporte"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "IshPorcentaje"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "IshImporte"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "TotalFactura"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Estatus"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Observaciones1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Observaciones2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Observaciones3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Observaciones4"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Observaciones5"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico4"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ExtraNumerico5"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FacturakProcesado"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FacturakFolio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FacturakSerie"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FacturakXml"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ERPProcesado"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FechaDeCierre"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "AsesorServicio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NombreDeCliente"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Telefonos"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "OrdenDeServicio"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FechaDeOrden"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ConcecionarioVe"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoConcesionario"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoInventarioInt"))

                            SqlEncabezado.Append(String.Format(",[{0}]", "Procedencia"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "CalcomaniaLeg"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "MarcaVehiculo"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FechaVentaAuto"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Modelo"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Linea"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "TipoDeVehiculo"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Clase"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Placas"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "ClaveVehicular"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoDePuertas"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoDeCilindros"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Capacidad"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Combustible"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Motor"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "RegFedVehiculos"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "NoDeSerie"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Kms"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Color"))

                            SqlEncabezado.Append(String.Format(",[{0}]", "TipoDeOrden"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FolAutorizacion"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FhaRecepcionOrd"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "C1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "F1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Problema1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Causa1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Correccion1"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "C2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "F2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Problema2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Causa2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Correccion2"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "C3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "F3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Problema3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Causa3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Correccion3"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "FechaPagare"))


                            '<cargos_x_orden_de_servicio>
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubTotal_MO"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubDesc1_MO"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc1_MO"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubDesc2_MO"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc2_MO"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubTotal_REF"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubDesc1_REF"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc1_REF"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "SubDesc2_REF"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "PorcDesc2_REF"))
                            SqlEncabezado.Append(String.Format(",[{0}]", "Subtotal_TOT"))
                            'Importe con letras
                            SqlEncabezado.Append(String.Format(",[{0}]", "ImporteLetras"))

                            ' Trailing optional columns. Length > 112 means slot 112 exists, and
                            ' so on. A record with 115 slots (0 to 114) adds esEditable,
                            ' NumCtaPago and SerieFolioFiscalOriginal but not the last two. The
                            ' VALUES side uses the same thresholds, so both lists grow together.
                            If FieldsInformation.Length > 112 Then SqlEncabezado.Append(String.Format(",[{0}]", "esEditable"))
                            If FieldsInformation.Length > 113 Then SqlEncabezado.Append(String.Format(",[{0}]", "NumCtaPago"))
                            If FieldsInformation.Length > 114 Then SqlEncabezado.Append(String.Format(",[{0}]", "SerieFolioFiscalOriginal"))
                            If FieldsInformation.Length > 115 Then SqlEncabezado.Append(String.Format(",[{0}]", "FolioFiscalOriginal"))
                            If FieldsInformation.Length > 116 Then SqlEncabezado.Append(String.Format(",[{0}]", "MontoFolioFiscalOriginal"))

                            SqlEncabezado.Append(")")
                            SqlEncabezado.Append("VALUES(")
                            ' Values start at field 1 and follow the column list. The first break
                            ' from field number equals column position is Fecha, which takes the
                            ' current time rather than field 5.
                            SqlEncabezado.Append(String.Format("'{0}'", Funciones.sqlEscape(FieldsInformation(1).Trim)))
                            ' Val reads the leading number of the text and ignores the rest,
                            ' always with a period as the decimal point: "1001" gives 1001, "12.5
                            ' MXN" gives 12.5, "1,234.50" gives 1, and "" or "abc" gives 0.
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(Val(FieldsInformation(2).Trim))))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(3).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(Val(FieldsInformation(4).Trim))))
                            ' Fecha is the moment of import, formatted month first with a 24-hour
                            ' clock; field 5 of the file is never read.
                            SqlEncabezado.Append(String.Format(",'{0}'", Format(Now(), "MM/dd/yyyy HH:mm:ss")))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(6).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(7).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(8).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(9).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(10).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(Val(FieldsInformation(11).Trim))))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(12).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(13).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(14).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(15).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(16).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(17).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(18).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(19).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(20).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(21).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(22).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(23).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(24).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(25).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(26).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(27).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(28).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(29).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(30).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(31).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(32).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(33).Trim)))
                            ' Fields 34 to 40 are amounts and rates converted with Val. They are
                            ' still written inside quotes, and SQL Server converts the quoted text
                            ' to the column type.
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(34).Trim)))

                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(35).Trim)))


                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(36).Trim)))


                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(37).Trim)))


                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(38).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(39).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(40).Trim)))
                            ' IshPorcentaje and IshImporte are always 0, so field 41 goes to
                            ' TotalFactura. From here on, the field number is two less than the
                            ' column position.
                            SqlEncabezado.Append(String.Format(",'{0}'", 0))
                            SqlEncabezado.Append(String.Format(",'{0}'", 0))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(41).Trim)))

                            ' Fields 42 to 47 fill Estatus and Observaciones1 to Observaciones5 as
                            ' escaped text.
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(42).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(43).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(44).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(45).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(46).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(47).Trim)))
                            ' Fields 48 to 52 fill ExtraNumerico1 to ExtraNumerico5 through Val,
                            ' so blank slots store 0.
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(48).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(49).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(50).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(51).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(52).Trim)))
                            ' The next six constants seed FacturakProcesado, FacturakFolio,
                            ' FacturakSerie, FacturakSerieFolio, FacturakXml and ERPProcesado as
                            ' 0, 0, empty, empty, empty and 0. These columns take nothing from the
                            ' file.
                            SqlEncabezado.Append(String.Format(",'{0}'", 0))
                            SqlEncabezado.Append(String.Format(",'{0}'", 0))
                            SqlEncabezado.Append(String.Format(",'{0}'", ""))
                            SqlEncabezado.Append(String.Format(",'{0}'", ""))
                            SqlEncabezado.Append(String.Format(",'{0}'", ""))

                            SqlEncabezado.Append(String.Format(",'{0}'", 0))
                            ' Fields 53 to 99 map in sequence onto FechaDeCierre through
                            ' FechaPagare, all as escaped text, including the dates and the
                            ' vehicle, order and problem/cause/correction blocks.
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(53).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(54).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(55).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(56).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(57).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(58).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(59).Trim)))

                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(60).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(61).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(62).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(63).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(64).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(65).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(66).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(67).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(68).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(69).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(70).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(71).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(72).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(73).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(74).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(75).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(76).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(77).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(78).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(79).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(80).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(81).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(82).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(83).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(84).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(85).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(86).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(87).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(88).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(89).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(90).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(91).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(92).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(93).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(94).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(95).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(96).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(97).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(98).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(99).Trim)))

                            'Columnas para los cargos por orden de servicio
                            'MO
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(100).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(101).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(102).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(103).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(104).Trim)))
                            'REF
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(105).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(106).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(107).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(108).Trim)))
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(109).Trim)))
                            'TOT
                            SqlEncabezado.Append(String.Format(",'{0}'", Val(FieldsInformation(110).Trim)))

                            'Columna de importe con letras
                            SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(111).Trim)))

                            '---------------------------
                            'Columnas nuevas para complementos.
                            If FieldsInformation.Length > 112 Then
                                ' esEditable is written without quotes, so Val guarantees a plain
                                ' number; an empty slot becomes 0.
                                SqlEncabezado.Append(String.Format(",{0}", Val(FieldsInformation(112).Trim)))
                            End If
                            If FieldsInformation.Length > 113 Then
                                ' Slots 113 to 115 are text and follow the same escape-and-quote
                                ' pattern as the mandatory text fields.
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(113).Trim)))
                            End If
                            If FieldsInformation.Length > 114 Then
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(114).Trim))) 'SerieFolio
                            End If
                            If FieldsInformation.Length > 115 Then
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(FieldsInformation(115).Trim))) 'Folio Fiscal
                            End If
                            If FieldsInformation.Length > 116 Then
                                ' MontoFolioFiscalOriginal, like esEditable, goes unquoted as a
                                ' Val number.
                                SqlEncabezado.Append(String.Format(",{0}", Val(FieldsInformation(116).Trim)))
                            End If
                            ' Ends the header INSERT; the builder now holds the duplicate check,
                            ' begin and the header statement.
                            SqlEncabezado.Append(");")
                            Dim EncabezadoInsert As String = SqlEncabezado.ToString()

                            '+++++++++++++++++++++++++++++++++++++
                            '+++++++++++++++++++++++++++++++++++++
                            SqlEncabezado.AppendLine("declare @IdEncabezado int;")
                            SqlEncabezado.AppendLine("set @IdEncabezado = @@identity;")
                            'Ahora lo que sigue es ver el detalle del archivo.



                            Do Until fe.EndOfStream
                                ' Each .CPO line is one detail row split on pipes, with slot 0
                                ' again unused. A line needs slots 1 to 19. A blank or short line
                                ' raises an index error here, so the file goes to the per-file
                                ' handler before the script is sent and nothing is inserted.
                                data = fe.ReadLine()
                                Dim csv As String() = Split(data, "|")
                                ' Detail columns, in the order the VALUES part below fills them.
                                SqlEncabezado.AppendLine("INSERT INTO [FacturaDetalle]")
                                SqlEncabezado.Append(String.Format("([{0}]", "IdEncabezado"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "NoPartida"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Cantidad"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Unidad"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "NoIdentificacion"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Codigo"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Descripcion"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "ValorUnitario"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "DescuentoPorcentaje"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "DescuentoImporte"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "IvaPorcentaje"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "IvaImporte"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Importe"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Observacion"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Pedimento"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "FhaPedimento"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Aduana"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Grupo"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Factura"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "NoDeProblema"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "CodigoOperacion"))
                                SqlEncabezado.Append(String.Format(",[{0}]", "Tiempo"))
                                SqlEncabezado.Append(String.Format(",[{0}]) ", "Mecanico"))

                                SqlEncabezado.Append(" VALUES(")
                                SqlEncabezado.Append("@IdEncabezado")
                                ' NoPartida and Cantidad come from slots 1 and 2 through Val;
                                ' slots 3 to 6 are text; slots 7 to 12 are numeric amounts and
                                ' rates.
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(1).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(2).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(3).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(4).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(5).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(6).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(7).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(8).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(9).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(10).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(11).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Val(csv(12).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(13).Trim)))
                                ' Pedimento, FhaPedimento and Aduana are always empty strings.
                                ' Slot 14 therefore lands in Grupo, and slots 15 to 19 fill
                                ' Factura through Mecanico.
                                SqlEncabezado.Append(String.Format(",'{0}'", ""))
                                SqlEncabezado.Append(String.Format(",'{0}'", ""))
                                SqlEncabezado.Append(String.Format(",'{0}'", ""))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(14).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(15).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(16).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(17).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'", Funciones.sqlEscape(csv(18).Trim)))
                                SqlEncabezado.Append(String.Format(",'{0}'); ", Funciones.sqlEscape(csv(19).Trim)))
                                SqlEncabezado.AppendLine()
                                ' A select after every detail insert makes the script return
                                ' result sets. The first one carries the header id, which
                                ' ExecuteScalar hands back as NewID. When the duplicate check
                                ' skips the block, or the .CPO has no lines, no select runs and
                                ' there is no id to return.
                                SqlEncabezado.Append("select @IdEncabezado")
                                SqlEncabezado.AppendLine()
                            Loop
                            ' Closes the begin block opened after the duplicate check; every
                            ' detail statement is inside it.
                            SqlEncabezado.AppendLine("end")
                            ' Readers are closed before the files are moved below, because open
                            ' handles would keep the moves from succeeding. The Finally closes
                            ' them again on the other paths.
                            fd.Close()
                            fe.Close()
                            'Carpeta mensual donde se archivan los documentos de la serie
                            Dim ArchiveBaseDirectory As String = String.Format("{0}{1}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "_yyyyMM"))
                            ' The series text from field 3 becomes a subfolder name, so every file
                            ' of one series in a month ends up together.
                            Dim CurrentOutputDirectory As String = String.Format("{0}\{1}", ArchiveBaseDirectory, FieldsInformation(3).Trim)
                            ' The archive base is normalized to exactly one trailing separator.
                            ' Without it, a sibling folder whose name merely starts with the same
                            ' text would also pass the prefix test below.
                            Dim FullArchiveBaseDirectory As String = Path.GetFullPath(ArchiveBaseDirectory).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
                            ' Runs before the SQL is executed. A series such as "..\x" or a rooted
                            ' path resolves outside the monthly folder and is rejected, which
                            ' leaves the database unchanged and the files in the input folder. A
                            ' plain series such as "A" resolves to a subfolder and passes.
                            If Not Path.GetFullPath(CurrentOutputDirectory).StartsWith(FullArchiveBaseDirectory, StringComparison.OrdinalIgnoreCase) Then
                                Throw New Exception(String.Format("La serie '{0}' no es un nombre de carpeta válido.", FieldsInformation(3).Trim))
                            End If
                            '+++++++++++++++++++++++++++++++++++++++++++++++++
                            Dim SqlTran As New StringBuilder
                            ' Header and details go to the server as one script inside one
                            ' transaction. It runs on the global system connection string, not on
                            ' this instance's SQLConnectionString. With xact_abort on, any failing
                            ' statement rolls back the whole transaction and raises the error.
                            SqlTran.AppendLine("set xact_abort on;")
                            SqlTran.AppendLine("begin tran;")
                            SqlTran.Append(SqlEncabezado.ToString())
                            SqlTran.AppendLine("if @@error = 0")
                            SqlTran.AppendLine("commit tran;")
                            SqlTran.AppendLine("else")
                            SqlTran.AppendLine("rollback tran;")
                            'Ejecutamos
                            Dim NewID As Integer = SqlHelper.ExecuteScalar(SqlTran.ToString(), LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                            'Si se insertó el encabezado y el archivo USD existe, se importa el complemento
                            If NewID > 0 AndAlso File.Exists(USDFileName) Then
                                'Se manda la llamada al procedimiento
                                ImportComplementoAutosUsados(USDFileName, Funciones.sqlEscape(FieldsInformation(3).Trim), NewID)
                            End If
                            'Ahora si, hay que mover los archivos de lugar
                            '-----------------------------
                            If Not Directory.Exists(CurrentOutputDirectory) Then Directory.CreateDirectory(CurrentOutputDirectory)
                            '-
                            Try
                                'Se renombran los tres archivos
                                Dim newName As String = Path.Combine(CurrentOutputDirectory, fi.Name)
                                Dim newName_CPO As String = Path.Combine(CurrentOutputDirectory, Replace(fi.Name, fi.Extension, ".CPO"))
                                Dim newName_USD As String = Path.Combine(CurrentOutputDirectory, Replace(fi.Name, fi.Extension, ".USD"))

                                'Borramos antes
                                If File.Exists(newName) Then File.Delete(newName)
                                ' File.Move fails when the destination already exists, so
                                ' same-named files archived earlier this month in this series are
                                ' deleted first; the newest import replaces them.
                                If File.Exists(newName_CPO) Then File.Delete(newName_CPO)
                                If File.Exists(newName_USD) Then File.Delete(newName_USD)

                                'anexamos
                                File.Move(FullFileName, String.Format("{0}{1}", Funciones.mod_path_(CurrentOutputDirectory), fi.Name))
                                ' A failure while moving is reported by the handler below. The
                                ' invoice stays in the database, and if its files remain in the
                                ' input folder the duplicate check keeps a later pass from
                                ' inserting it again.
                                File.Move(CPOFileName, String.Format("{0}{1}", Funciones.mod_path_(CurrentOutputDirectory), Replace(fi.Name, fi.Extension, ".CPO")))
                                ' The .USD file is moved only when it exists; the .dig and .CPO
                                ' are always present at this point.
                                If File.Exists(USDFileName) Then File.Move(USDFileName, String.Format("{0}{1}", Funciones.mod_path_(CurrentOutputDirectory), Replace(fi.Name, fi.Extension, ".USD")))

                            Catch ex As Exception
                                ' Only file-moving errors are caught here, so they do not reach
                                ' the per-file handler that reports import errors.
                                SetNewMensaje(String.Format("Error al mover los archivos: {0}", ex.Message))
                            End Try

                            Finally
                                ' Closing again after the explicit close above is harmless and
                                ' covers the Continue For and exception paths.
                                fd.Close()
                                fe.Close()
                            End Try
                        Else
                            ' A .dig without its .CPO is reported through the per-file handler and
                            ' stays in the input folder, so a later pass imports it once the
                            ' detail file arrives.
                            Throw New Exception("No encontré la tabla de detalle.")
                        End If


                    Catch ex As Exception
                        ' Reported with the exception text only, so the message does not say which
                        ' .dig failed.
                        SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                    End Try
                Next

            Catch ex As Exception
                ' Reached only for errors outside the per-file loop, such as missing configuration
                ' or an unreadable input folder. The message gets the class and method prefix,
                ' goes to the console and is rethrown, ending the run.
                Dim msg As String = String.Format("CLS_FilesIxlaRaDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the remainder of the given reader and splits it on pipes, the same parsing
        ''' ImportDocuments applies to a .dig file. Returns Nothing when the reader is Nothing. The
        ''' reader is consumed but not closed; closing stays with the caller.
        ''' </summary>
        Private Function SplitDataIntoStrings(mFile As System.IO.StreamReader) As String()
            Dim fs As String()
            Dim data As String
            fs = Nothing
            If mFile IsNot Nothing Then
                data = mFile.ReadToEnd()
                If data IsNot Nothing Then fs = data.Split("|"c)
            End If
            Return fs
        End Function

        ''' <summary>
        ''' Loads one used-vehicle complement from a .USD file, one pipe-delimited record with
        ''' fields in slots 1 to 12, and inserts it through CLS_VehiculosUsadosDAO, linked to header
        ''' EncabezadoId. The series is used to obtain the book id stored with the record.
        ''' </summary>
        Private Function ImportComplementoAutosUsados(ComplementoFile As String, Serie As String, EncabezadoId As Integer) As Integer
            Dim Serieobject As New CLS_SerieDAO
            ' This lookup sits outside the Try. An exception from it propagates to
            ' ImportDocuments' per-file handler instead of being reported here, and at that point
            ' the invoice is already committed.
            Dim SerieActual As CLS_SerieInfo = Serieobject.GetSerieBySerie(Serie)
            Dim VehiculoUsadoDao As New CLS_VehiculosUsadosDAO
            Dim NewVehiculoUsado As CLS_VehiculoUsadoInfo
            Try
                'RQ20190730-Se cambia el encoding por UTF7
                Dim fc As New System.IO.StreamReader(ComplementoFile, System.Text.Encoding.UTF7)
                If fc IsNot Nothing Then
                    'Ahora si... Importamos el complemento
                    Dim CurrentRow() As String
                    ' The file is read whole and closed at once, so the reader is released before
                    ' any parsing or database work.
                    Dim Data As String = fc.ReadToEnd()
                    fc.Close()

                    If Data IsNot Nothing Then
                        ' Slots 1 to 12 must exist. A shorter record raises an index error that
                        ' the Catch below reports, and no vehicle row is inserted.
                        CurrentRow = Data.Split("|"c)

                        NewVehiculoUsado = New CLS_VehiculoUsadoInfo
                        With NewVehiculoUsado
                            'Inicia lectura de archivo
                            .NumeroSerie = Funciones.sqlEscape(CurrentRow(1).Trim)
                            .Marca = Funciones.sqlEscape(CurrentRow(2).Trim)
                            .Tipo = Funciones.sqlEscape(CurrentRow(3).Trim)
                            ' NumeroMotor keeps at most 17 characters of the escaped text; a
                            ' 20-character engine number is stored as its first 17 characters.
                            .NumeroMotor = If(Funciones.sqlEscape(CurrentRow(4).Trim).Length <= 17, Funciones.sqlEscape(CurrentRow(4).Trim), Funciones.sqlEscape(CurrentRow(4).Trim).Substring(0, 17))
                            .ClaveVehicular = Funciones.sqlEscape(CurrentRow(5).Trim)
                            .Modelo = Funciones.sqlEscape(CurrentRow(6).Trim)
                            ' NIV is always stored empty; nothing in the file feeds it.
                            .NIV = String.Empty
                            .AduanaNumero = Funciones.sqlEscape(CurrentRow(7).Trim)
                            ' AduanaFecha is only trimmed, not escaped, unlike the other text
                            ' fields.
                            .AduanaFecha = CurrentRow(8).ToString().Trim
                            .Aduana = Funciones.sqlEscape(CurrentRow(9).Trim)
                            ' MontoAdquisicion, Valor and MontoEnajenacion go through Val, so
                            ' "150000.00" gives 150000 and a blank slot gives 0.
                            .MontoAdquisicion = Val(CurrentRow(10).Trim)
                            .Valor = Val(CurrentRow(11).Trim)
                            .MontoEnajenacion = Val(CurrentRow(12).Trim)
                            ' OperacionGenericId carries the FacturaEncabezado id returned by the
                            ' import script; OperacionId is fixed at 0.
                            .OperacionGenericId = EncabezadoId
                            .OperacionId = 0
                            ' If the series lookup returned Nothing, reading BookId raises an
                            ' exception that the Catch below reports.
                            .OperacionBookId = SerieActual.BookId
                        End With
                        ' The insert happens only after every field has been read, so a parsing
                        ' error never leaves a partial vehicle record.
                        VehiculoUsadoDao.Insert(NewVehiculoUsado)
                    End If
                End If


            Catch ex As Exception
                ' Failures here are reported. The caller ignores the result and goes on to
                ' archive the files.
                SetNewMensaje(String.Format("Error en complemento de autos usados: {0}", ex.Message))
                ' The caller does not check this value.
                Return 0
            End Try
        End Function

    End Class
End Namespace
