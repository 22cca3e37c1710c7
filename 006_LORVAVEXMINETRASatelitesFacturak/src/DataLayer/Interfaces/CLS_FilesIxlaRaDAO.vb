' Imports pipe-delimited invoice files from a configured input directory into SQL Server tables.
' Each invoice is made of up to three files that share a base name: a .dig header, a .CPO detail
' file and an optional .USD used-vehicle complement. ImportDocuments reads the header and the
' detail lines and sends them as one transactional SQL batch that inserts a FacturaEncabezado row
' and its FacturaDetalle rows. It then passes the returned header id to
' ImportComplementoAutosUsados for the .USD file, and finally moves all three files into a
' per-month, per-serie archive folder that IsInsideFolder keeps under the input directory. Errors
' in one invoice are reported through MOD_Interfase.SetNewMensaje and the loop moves on to the
' next file.
Imports System.IO
Imports System.Text
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.MINETRA.Satelites.Facturak.Cfdi40Serializer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Namespace DataLayer.Interfaces
''' <summary>
''' Holds no per-import state: every value ImportDocuments needs comes from the shared
''' gSystemConfig, CONFIG and the files themselves, so one instance can run repeated imports.
''' </summary>
Public Class CLS_FilesIxlaRaDAO

    ''' <summary>
    ''' Backing field for SQLConnectionString, filled either through the property or through the
    ''' one-argument constructor.
    ''' </summary>
    Private m_SQLConnectionString As String
    Public Property SQLConnectionString() As String
        Get
            Return m_SQLConnectionString
        End Get
        Set(ByVal value As String)
            m_SQLConnectionString = value
        End Set
    End Property

    Sub New()

    End Sub

    ''' <summary>
    ''' Stores the given connection string in the same field the SQLConnectionString property
    ''' exposes.
    ''' </summary>
    Sub New(ByVal SQLConnString As String)
        m_SQLConnectionString = SQLConnString
    End Sub


    ''' <summary>
    ''' Scans gSystemConfig.InputDirectory for .dig files and imports each one whose .CPO companion
    ''' exists. For every invoice it builds a single T-SQL batch (header insert, then one detail
    ''' insert per .CPO line) and runs it. It then imports the .USD complement when one exists and
    ''' the header id is positive, and archives the files. Configuration errors and directory errors
    ''' escape to the outer catch and are rethrown. Errors inside one invoice are only reported, and
    ''' the loop continues.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            ' gSystemConfig must be set before calling, and it must carry a non-empty
            ' InputDirectory; otherwise nothing is scanned and the exception is rethrown with the
            ' method prefix.
            If gSystemConfig Is Nothing Then
                Throw New Exception("Debe completar la configuración de la interface.")
            End If

            If String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                Throw New Exception("Debe indicar el directorio de entrada de la interface.")
            End If

            ' If the directory does not exist, Directory.GetFiles throws. That exception lands in
            ' the outer catch, so the whole run stops instead of skipping one file.
            Dim mFiles As String() = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.dig")
            If mFiles IsNot Nothing Then
                If mFiles.Length > 0 Then
                    For Each mFile As String In mFiles
                        ' Per-file guard: any exception for this invoice (missing fields, SQL
                        ' error, missing .CPO) becomes a message and leaves its files in the input
                        ' directory, so a later run picks them up again.
                        Try
                            Dim mFileInfo As New System.IO.FileInfo(mFile)
                            ' Directory.GetFiles with a three-letter pattern like "*.dig" also
                            ' matches longer extensions such as ".digx" on Windows, so the
                            ' extension is compared again exactly, ignoring case.
                            If String.Compare(mFileInfo.Extension, ".dig", True) = 0 Then
                                Dim DigFile As String = mFileInfo.FullName
                                ' Companion names keep the base name and swap the extension, e.g.
                                ' "F001.dig" gives "F001.CPO" and "F001.USD". Only the .dig and
                                ' the .CPO are required; the .USD is checked separately later.
                                Dim CpoFile As String = System.IO.Path.ChangeExtension(mFileInfo.FullName, ".CPO")
                                Dim UsdFile As String = System.IO.Path.ChangeExtension(mFileInfo.FullName, ".USD")

                                'Validamos que los archivos existan..
                                If System.IO.File.Exists(DigFile) AndAlso System.IO.File.Exists(CpoFile) Then
                                    'Podemos proceder con el archivo de datos.. leyendo primero el encabezado..
                                    Dim mFileReader As New System.IO.StreamReader(DigFile, System.Text.Encoding.UTF7)
                                    ' Despite its name, this reader holds the .CPO detail file,
                                    ' read line by line below. Both readers decode with UTF-7, the
                                    ' same encoding ImportComplementoAutosUsados uses for the .USD
                                    ' file.
                                    Dim digFileReader As New System.IO.StreamReader(CpoFile, System.Text.Encoding.UTF7)

                                    Try
                                    If mFileReader IsNot Nothing Then
                                        Dim row As String() = Nothing
                                        ' The whole .dig file is read as one record: every
                                        ' pipe-separated value across all its lines becomes one
                                        ' field. Line breaks end up inside fields, and the Trim
                                        ' calls below strip them from the edges.
                                        Dim data As String = mFileReader.ReadToEnd
                                        If data IsNot Nothing Then
                                            ' Field 0 is never read; the mapping starts at row(1).
                                            ' The record needs at least 112 fields (indices 0 to
                                            ' 111), or the first missing index throws and the
                                            ' per-file catch reports it. Fields 112 to 116 are
                                            ' optional, as the Length checks below show.
                                            row = data.Split("|")
                                            Dim cmd As New Text.StringBuilder
                                            ' Duplicate guard: the whole insert block, details
                                            ' included, runs only when no header with the same
                                            ' Serie (row 3) and NoDeControl (row 12) exists.
                                            ' Re-importing an already loaded invoice therefore
                                            ' inserts nothing.
                                            cmd.AppendLine(String.Format("if not exists(select id from FacturaEncabezado where {0} = '{1}' ", "Serie", Funciones.sqlEscape(row(3).Trim)))
                                            cmd.Append(String.Format("and {0} = '{1}')", "NoDeControl", Funciones.sqlEscape(row(12).Trim)))
                                            cmd.AppendLine("begin")
                                            ' The column list is appended in exactly the order of
                                            ' the VALUES list below. Adding or removing a column
                                            ' means changing both lists at the same position, or
                                            ' values land in the wrong columns.
                                            cmd.AppendLine("INSERT INTO [FacturaEncabezado]")
                                            cmd.Append(String.Format("([{0}]", "TipoDocumento"))
                                            cmd.Append(String.Format(",[{0}]", "NoFacturaFolio"))
                                            cmd.Append(String.Format(",[{0}]", "Serie"))
                                            cmd.Append(String.Format(",[{0}]", "ClaveSucursal"))
                                            cmd.Append(String.Format(",[{0}]", "Fecha"))
                                            cmd.Append(String.Format(",[{0}]", "FormaDePago"))
                                            cmd.Append(String.Format(",[{0}]", "CondicionesDePago"))
                                            cmd.Append(String.Format(",[{0}]", "MetodoDePago"))
                                            cmd.Append(String.Format(",[{0}]", "MotivoDeDescuento"))
                                            cmd.Append(String.Format(",[{0}]", "Moneda"))
                                            cmd.Append(String.Format(",[{0}]", "TipoDeCambio"))
                                            cmd.Append(String.Format(",[{0}]", "NoDeControl"))
                                            cmd.Append(String.Format(",[{0}]", "NoDeOrden"))
                                            cmd.Append(String.Format(",[{0}]", "NoDeRemision"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorClave"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorRFC"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorNombreComercial"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorRazonSocial"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorCalle"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorNoExterior"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorNoInterior"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorReferencia"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorColonia"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorLocalidad"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorMunicipio"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorEstado"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorPais"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorCodigoPostal"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorEmail"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorEntregarANombre"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorEntregarARazonSocial"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorEntregarADireccion"))
                                            cmd.Append(String.Format(",[{0}]", "ReceptorEntregarAEstado"))
                                            cmd.Append(String.Format(",[{0}]", "SubTotal"))
                                            cmd.Append(String.Format(",[{0}]", "DescuentoPorcentaje"))
                                            cmd.Append(String.Format(",[{0}]", "DescuentoImporte"))
                                            cmd.Append(String.Format(",[{0}]", "IvaRetenido"))
                                            cmd.Append(String.Format(",[{0}]", "IsrRetenido"))
                                            cmd.Append(String.Format(",[{0}]", "IvaPorcentaje"))
                                            cmd.Append(String.Format(",[{0}]", "IvaImporte"))
                                            cmd.Append(String.Format(",[{0}]", "IshPorcentaje"))
                                            cmd.Append(String.Format(",[{0}]", "IshImporte"))
                                            cmd.Append(String.Format(",[{0}]", "TotalFactura"))
                                            cmd.Append(String.Format(",[{0}]", "Estatus"))
                                            cmd.Append(String.Format(",[{0}]", "Observaciones1"))
                                            cmd.Append(String.Format(",[{0}]", "Observaciones2"))
                                            cmd.Append(String.Format(",[{0}]", "Observaciones3"))
                                            cmd.Append(String.Format(",[{0}]", "Observaciones4"))
                                            cmd.Append(String.Format(",[{0}]", "Observaciones5"))
                                            cmd.Append(String.Format(",[{0}]", "ExtraNumerico1"))
                                            cmd.Append(String.Format(",[{0}]", "ExtraNumerico2"))
                                            cmd.Append(String.Format(",[{0}]", "ExtraNumerico3"))
                                            cmd.Append(String.Format(",[{0}]", "ExtraNumerico4"))
                                            cmd.Append(String.Format(",[{0}]", "ExtraNumerico5"))
                                            cmd.Append(String.Format(",[{0}]", "FacturakProcesado"))
                                            cmd.Append(String.Format(",[{0}]", "FacturakFolio"))
                                            cmd.Append(String.Format(",[{0}]", "FacturakSerie"))
                                            cmd.Append(String.Format(",[{0}]", "FacturakSerieFolio"))
                                            cmd.Append(String.Format(",[{0}]", "FacturakXml"))
                                            cmd.Append(String.Format(",[{0}]", "ERPProcesado"))
                                            cmd.Append(String.Format(",[{0}]", "FechaDeCierre"))
                                            cmd.Append(String.Format(",[{0}]", "AsesorServicio"))
                                            cmd.Append(String.Format(",[{0}]", "NombreDeCliente"))
                                            cmd.Append(String.Format(",[{0}]", "Telefonos"))
                                            cmd.Append(String.Format(",[{0}]", "OrdenDeServicio"))
                                            cmd.Append(String.Format(",[{0}]", "FechaDeOrden"))
                                            cmd.Append(String.Format(",[{0}]", "ConcecionarioVe"))
                                            cmd.Append(String.Format(",[{0}]", "NoConcesionario"))
                                            cmd.Append(String.Format(",[{0}]", "NoInventarioInt"))
                                            cmd.Append(String.Format(",[{0}]", "Procedencia"))
                                            cmd.Append(String.Format(",[{0}]", "CalcomaniaLeg"))
                                            cmd.Append(String.Format(",[{0}]", "MarcaVehiculo"))
                                            cmd.Append(String.Format(",[{0}]", "FechaVentaAuto"))
                                            cmd.Append(String.Format(",[{0}]", "Modelo"))
                                            cmd.Append(String.Format(",[{0}]", "Linea"))
                                            cmd.Append(String.Format(",[{0}]", "TipoDeVehiculo"))
                                            cmd.Append(String.Format(",[{0}]", "Clase"))
                                            cmd.Append(String.Format(",[{0}]", "Placas"))
                                            cmd.Append(String.Format(",[{0}]", "ClaveVehicular"))
                                            cmd.Append(String.Format(",[{0}]", "NoDePuertas"))
                                            cmd.Append(String.Format(",[{0}]", "NoDeCilindros"))
                                            cmd.Append(String.Format(",[{0}]", "Capacidad"))
                                            cmd.Append(String.Format(",[{0}]", "Combustible"))
                                            cmd.Append(String.Format(",[{0}]", "Motor"))
                                            cmd.Append(String.Format(",[{0}]", "RegFedVehiculos"))
                                            cmd.Append(String.Format(",[{0}]", "NoDeSerie"))
                                            cmd.Append(String.Format(",[{0}]", "Kms"))
                                            cmd.Append(String.Format(",[{0}]", "Color"))
                                            cmd.Append(String.Format(",[{0}]", "TipoDeOrden"))
                                            cmd.Append(String.Format(",[{0}]", "FolAutorizacion"))
                                            cmd.Append(String.Format(",[{0}]", "FhaRecepcionOrd"))
                                            cmd.Append(String.Format(",[{0}]", "C1"))
                                            cmd.Append(String.Format(",[{0}]", "F1"))
                                            cmd.Append(String.Format(",[{0}]", "Problema1"))
                                            cmd.Append(String.Format(",[{0}]", "Causa1"))
                                            cmd.Append(String.Format(",[{0}]", "Correccion1"))
                                            cmd.Append(String.Format(",[{0}]", "C2"))
                                            cmd.Append(String.Format(",[{0}]", "F2"))
                                            cmd.Append(String.Format(",[{0}]", "Problema2"))
                                            cmd.Append(String.Format(",[{0}]", "Causa2"))
                                            cmd.Append(String.Format(",[{0}]", "Correccion2"))
                                            cmd.Append(String.Format(",[{0}]", "C3"))
                                            cmd.Append(String.Format(",[{0}]", "F3"))
                                            cmd.Append(String.Format(",[{0}]", "Problema3"))
                                            cmd.Append(String.Format(",[{0}]", "Causa3"))
                                            cmd.Append(String.Format(",[{0}]", "Correccion3"))
                                            cmd.Append(String.Format(",[{0}]", "FechaPagare"))
                                            cmd.Append(String.Format(",[{0}]", "SubTotal_MO"))
                                            cmd.Append(String.Format(",[{0}]", "SubDesc1_MO"))
                                            cmd.Append(String.Format(",[{0}]", "PorcDesc1_MO"))
                                            cmd.Append(String.Format(",[{0}]", "SubDesc2_MO"))
                                            cmd.Append(String.Format(",[{0}]", "PorcDesc2_MO"))
                                            cmd.Append(String.Format(",[{0}]", "SubTotal_REF"))
                                            cmd.Append(String.Format(",[{0}]", "SubDesc1_REF"))
                                            cmd.Append(String.Format(",[{0}]", "PorcDesc1_REF"))
                                            cmd.Append(String.Format(",[{0}]", "SubDesc2_REF"))
                                            cmd.Append(String.Format(",[{0}]", "PorcDesc2_REF"))
                                            cmd.Append(String.Format(",[{0}]", "Subtotal_TOT"))
                                            cmd.Append(String.Format(",[{0}]", "ImporteLetras"))

                                            ' Optional trailing columns are named only when the
                                            ' record has the matching field. For example, a record
                                            ' with 115 fields (indices 0 to 114) adds esEditable,
                                            ' NumCtaPago and SerieFolioFiscalOriginal, and omits
                                            ' FolioFiscalOriginal and MontoFolioFiscalOriginal.
                                            If row.Length > 112 Then
                                                cmd.Append(String.Format(",[{0}]", "esEditable"))
                                            End If
                                            If row.Length > 113 Then
                                                cmd.Append(String.Format(",[{0}]", "NumCtaPago"))
                                            End If
                                            If row.Length > 114 Then
                                                cmd.Append(String.Format(",[{0}]", "SerieFolioFiscalOriginal"))
                                            End If
                                            If row.Length > 115 Then
                                                cmd.Append(String.Format(",[{0}]", "FolioFiscalOriginal"))
                                            End If
                                            If row.Length > 116 Then
                                                cmd.Append(String.Format(",[{0}]", "MontoFolioFiscalOriginal"))
                                            End If
                                            ' Closes the column list; the VALUES list that follows
                                            ' must produce the same number of entries.
                                            cmd.Append(")")
                                            cmd.Append("VALUES(")
                                            ' Text fields pass through Funciones.sqlEscape before
                                            ' they are wrapped in single quotes. Numeric fields go
                                            ' through Val instead, which reads the leading number
                                            ' of the text.
                                            cmd.Append(String.Format("'{0}'", Funciones.sqlEscape(row(1).Trim))) 'TipoDocumento]
                                            ' Val parses only the leading numeric part and uses
                                            ' '.' as the decimal point. For example, Val("12.50")
                                            ' gives 12.5, Val("1,250.00") gives 1 because it stops
                                            ' at the comma, and empty text gives 0.
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(Val(row(2).Trim)))) 'FolioFactura]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(3).Trim))) 'Serie]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(Val(row(4).Trim)))) 'Sucursal]
                                            ' Fecha is set from the import moment, written month
                                            ' first as MM/dd/yyyy HH:mm:ss; the record's row(5) is
                                            ' never read.
                                            cmd.Append(String.Format(",'{0}'", Format(Now, "MM/dd/yyyy HH:mm:ss"))) 'Fecha]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(6).Trim))) 'FormaDePago]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(7).Trim))) 'CondicionesDePago]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(8).Trim))) 'MetodoDePago]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(9).Trim))) 'MotivoDescuento]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(10).Trim))) 'Moneda]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(Val(row(11).Trim)))) 'TipoCambio]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(12).Trim))) 'NoControl]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(13).Trim))) 'NoOrden]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(14).Trim))) 'NoRemision]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(15).Trim))) 'ReceptorClave]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(16).Trim))) 'ReceptorRFC]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(17).Trim))) 'ReceptorNombreComercial]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(18).Trim))) 'ReceptorRazonSocial]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(19).Trim))) 'ReceptorCalle]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(20).Trim))) 'ReceptorNoExterior]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(21).Trim))) 'ReceptorNoInterior]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(22).Trim))) 'ReceptorReferencia]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(23).Trim))) 'ReceptorColonia]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(24).Trim))) 'ReceptorLocalidad]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(25).Trim))) 'ReceptorMunicipio]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(26).Trim))) 'ReceptorEstado]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(27).Trim))) 'ReceptorPais]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(28).Trim))) 'ReceptorCodigoPostal]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(29).Trim))) 'ReceptorEmail]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(30).Trim))) 'ReceptorEntregarANombre]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(31).Trim))) 'ReceptorEntregarARazonSocial]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(32).Trim))) 'ReceptorEntregarADireccion]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(33).Trim))) 'ReceptorEntregarAEstado]
                                            ' Amount fields are not escaped, because Val already
                                            ' turns them into numbers. They are still written
                                            ' inside quotes, so the server converts the quoted
                                            ' text to the column type.
                                            cmd.Append(String.Format(",'{0}'", Val(row(34).Trim))) 'SubTotal]
                                            cmd.Append(String.Format(",'{0}'", Val(row(35).Trim))) 'DescuentoPorcentaje]
                                            cmd.Append(String.Format(",'{0}'", Val(row(36).Trim))) 'DescuentoImporte]
                                            cmd.Append(String.Format(",'{0}'", Val(row(37).Trim))) 'IvaRetenido]
                                            cmd.Append(String.Format(",'{0}'", Val(row(38).Trim))) 'IsrRetenido]
                                            cmd.Append(String.Format(",'{0}'", Val(row(39).Trim))) 'IvaPorcentaje]
                                            cmd.Append(String.Format(",'{0}'", Val(row(40).Trim))) 'IvaImporte]
                                            ' The two Ish columns are fixed at zero and consume no
                                            ' record field. That is why TotalFactura reads row(41)
                                            ' right after IvaImporte's row(40).
                                            cmd.Append(String.Format(",'{0}'", 0)) 'IshPorcentaje]
                                            cmd.Append(String.Format(",'{0}'", 0)) 'IshImporte]
                                            cmd.Append(String.Format(",'{0}'", Val(row(41).Trim))) 'TotalFactura]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(42).Trim))) 'Estatus]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(43).Trim))) 'Observaciones1]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(44).Trim))) 'Observaciones2]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(45).Trim))) 'Observaciones3]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(46).Trim))) 'Observaciones4]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(47).Trim))) 'Observaciones5]
                                            'extras numericos..
                                            cmd.Append(String.Format(",'{0}'", Val(row(48).Trim))) 'ExtraNumerico1]
                                            cmd.Append(String.Format(",'{0}'", Val(row(49).Trim))) 'ExtraNumerico2]
                                            cmd.Append(String.Format(",'{0}'", Val(row(50).Trim))) 'ExtraNumerico3]
                                            cmd.Append(String.Format(",'{0}'", Val(row(51).Trim))) 'ExtraNumerico4]
                                            cmd.Append(String.Format(",'{0}'", Val(row(52).Trim))) 'ExtraNumerico5]
                                            'Facturak
                                            cmd.Append(String.Format(",'{0}'", 0)) 'FacturakProcesado]
                                            cmd.Append(String.Format(",'{0}'", 0)) 'FacturakFolio]
                                            cmd.Append(String.Format(",'{0}'", "")) 'FacturakSerie]
                                            cmd.Append(String.Format(",'{0}'", "")) 'FacturakSerieFolio]
                                            cmd.Append(String.Format(",'{0}'", "")) 'FacturakXml]
                                            cmd.Append(String.Format(",'{0}'", 0)) 'ERPProcesado]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(53).Trim))) 'FechaDeCierre]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(54).Trim))) 'AsesorServicio]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(55).Trim))) 'NombredeCliente]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(56).Trim))) 'Telefonos]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(57).Trim))) 'OrdenDeServicio]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(58).Trim))) 'FechaDeOrden]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(59).Trim))) 'ConcecionarioVe]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(60).Trim))) 'NoConcesionario]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(61).Trim))) 'NoInventarioInt]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(62).Trim))) 'Procedencia]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(63).Trim))) 'CalcomaniaLeg]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(64).Trim))) 'MarcaVehiculo]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(65).Trim))) 'FechaVentaAuto]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(66).Trim))) 'Modelo]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(67).Trim))) 'Linea]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(68).Trim))) 'TipoDeVehiculo]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(69).Trim))) 'Clase]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(70).Trim))) 'Placas]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(71).Trim))) 'ClaveVehicular]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(72).Trim))) 'NoDePuertas]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(73).Trim))) 'NoDeCilindros]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(74).Trim))) 'Capacidad]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(75).Trim))) 'Combustible]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(76).Trim))) 'Motor]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(77).Trim))) 'RegFedVehiculos]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(78).Trim))) 'NoDeSerie]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(79).Trim))) 'Kms]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(80).Trim))) 'Color]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(81).Trim))) 'TipodeOrden]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(82).Trim))) 'FolAutorizacion]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(83).Trim))) 'FhaRecepcionOrd]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(84).Trim))) 'C1]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(85).Trim))) 'F1]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(86).Trim))) 'Problema1]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(87).Trim))) 'Causa1]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(88).Trim))) 'Correccion1]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(89).Trim))) 'C2]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(90).Trim))) 'F2]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(91).Trim))) 'Problema2]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(92).Trim))) 'Causa2]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(93).Trim))) 'Correccion2]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(94).Trim))) 'C3]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(95).Trim))) 'F3]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(96).Trim))) 'Problema3]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(97).Trim))) 'Causa3]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(98).Trim))) 'Correccion3]
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(99).Trim))) 'FechaPagare]
                                            cmd.Append(String.Format(",'{0}'", Val(row(100).Trim))) 'SubTotalMO]
                                            cmd.Append(String.Format(",'{0}'", Val(row(101).Trim))) 'SubDesc1MO]
                                            cmd.Append(String.Format(",'{0}'", Val(row(102).Trim))) 'PorcDesc1MO]
                                            cmd.Append(String.Format(",'{0}'", Val(row(103).Trim))) 'SubDesc2MO]
                                            cmd.Append(String.Format(",'{0}'", Val(row(104).Trim))) 'PorcDesc2MO]
                                            cmd.Append(String.Format(",'{0}'", Val(row(105).Trim))) 'SubTotalREF]
                                            cmd.Append(String.Format(",'{0}'", Val(row(106).Trim))) 'SubDesc1REF]
                                            cmd.Append(String.Format(",'{0}'", Val(row(107).Trim))) 'PorcDesc1REF]
                                            cmd.Append(String.Format(",'{0}'", Val(row(108).Trim))) 'SubDesc2REF]
                                            cmd.Append(String.Format(",'{0}'", Val(row(109).Trim))) 'PorcDesc2REF]
                                            cmd.Append(String.Format(",'{0}'", Val(row(110).Trim))) 'SubTotalTOT]
                                            ' row(111) is the last field every record must have;
                                            ' everything after it is optional.
                                            cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(111).Trim))) 'Importe con letra..
                                            ' The optional values mirror the optional column
                                            ' checks above, so column and value counts stay equal
                                            ' for any record length from 112 to 117 and beyond.
                                            ' Fields 112 and 116 are written unquoted as numbers;
                                            ' fields 113 to 115 are quoted text.
                                            If row.Length > 112 Then
                                                cmd.Append(String.Format(",{0}", Val(row(112).Trim)))
                                            End If
                                            If row.Length > 113 Then
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(113).Trim)))
                                            End If
                                            If row.Length > 114 Then
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(114).Trim)))
                                            End If
                                            If row.Length > 115 Then
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(row(115).Trim)))
                                            End If
                                            If row.Length > 116 Then
                                                cmd.Append(String.Format(",{0}", Val(row(116).Trim)))
                                            End If


                                            ' Ends the header insert so the next statements can
                                            ' capture its identity value.
                                            cmd.Append(");")
                                            cmd.AppendLine("declare @IdEncabezado int;")
                                            ' @@identity returns the last identity value created
                                            ' in the current session. Reading it right after the
                                            ' header insert gives the new FacturaEncabezado id
                                            ' that every detail row below references.
                                            cmd.AppendLine("set @IdEncabezado = @@identity;")
                                            'Listo, ahora vamos por los detalles..
                                            While digFileReader.EndOfStream = False
                                                data = digFileReader.ReadLine
                                                ' Detail fields 1 to 19 are read, so each line needs
                                                ' at least 20 pipe-separated values; field 0 is
                                                ' skipped. A blank line splits into a single empty
                                                ' element, so reading detalle(1) throws and the
                                                ' whole invoice fails.
                                                Dim detalle As String() = Split(data, "|")
                                                cmd.AppendLine("INSERT INTO [FacturaDetalle]")
                                                cmd.Append(String.Format("([{0}]", "IdEncabezado"))
                                                cmd.Append(String.Format(",[{0}]", "NoPartida"))
                                                cmd.Append(String.Format(",[{0}]", "Cantidad"))
                                                cmd.Append(String.Format(",[{0}]", "Unidad"))
                                                cmd.Append(String.Format(",[{0}]", "NoIdentificacion"))
                                                cmd.Append(String.Format(",[{0}]", "Codigo"))
                                                cmd.Append(String.Format(",[{0}]", "Descripcion"))
                                                cmd.Append(String.Format(",[{0}]", "ValorUnitario"))
                                                cmd.Append(String.Format(",[{0}]", "DescuentoPorcentaje"))
                                                cmd.Append(String.Format(",[{0}]", "DescuentoImporte"))
                                                cmd.Append(String.Format(",[{0}]", "IvaPorcentaje"))
                                                cmd.Append(String.Format(",[{0}]", "IvaImporte"))
                                                cmd.Append(String.Format(",[{0}]", "Importe"))
                                                cmd.Append(String.Format(",[{0}]", "Observacion"))
                                                cmd.Append(String.Format(",[{0}]", "Pedimento"))
                                                cmd.Append(String.Format(",[{0}]", "FhaPedimento"))
                                                cmd.Append(String.Format(",[{0}]", "Aduana"))
                                                cmd.Append(String.Format(",[{0}]", "Grupo"))
                                                cmd.Append(String.Format(",[{0}]", "Factura"))
                                                cmd.Append(String.Format(",[{0}]", "NoDeProblema"))
                                                cmd.Append(String.Format(",[{0}]", "CodigoOperacion"))
                                                cmd.Append(String.Format(",[{0}]", "Tiempo"))
                                                cmd.Append(String.Format(",[{0}]) ", "Mecanico"))
                                                cmd.Append(" VALUES(")
                                                ' The variable set after the header insert links
                                                ' every detail to its header inside the same batch,
                                                ' with no extra round trip.
                                                cmd.Append("@IdEncabezado") 'IdEncabezado
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(1).Trim))) 'NoPartida
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(2).Trim))) 'Cantidad
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(3).Trim))) 'Unidad
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(4).Trim))) 'NoIdentificacion
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(5).Trim))) 'Codigo
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(6).Trim))) 'Descripcion
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(7).Trim))) 'ValorUnitario
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(8).Trim))) 'PorcDescuento
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(9).Trim))) 'Descuento
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(10).Trim))) 'IvaPorcentaje]
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(11).Trim))) 'IvaImporte]
                                                cmd.Append(String.Format(",'{0}'", Val(detalle(12).Trim))) 'Importe]
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(13).Trim))) 'Observacion
                                                ' Pedimento, FhaPedimento and Aduana are always
                                                ' written empty; they take no field from the detail
                                                ' line, which is why Grupo reads detalle(14).
                                                cmd.Append(String.Format(",'{0}'", "")) 'Pedimento
                                                cmd.Append(String.Format(",'{0}'", "")) 'FhaPedimento
                                                cmd.Append(String.Format(",'{0}'", "")) 'Aduana
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(14).Trim))) 'Grupo
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(15).Trim))) 'Factura
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(16).Trim))) 'NoProblema
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(17).Trim))) 'CodigoOperacion
                                                cmd.Append(String.Format(",'{0}'", Funciones.sqlEscape(detalle(18).Trim))) 'Tiempo
                                                cmd.Append(String.Format(",'{0}'); ", Funciones.sqlEscape(detalle(19).Trim))) 'Mecanico
                                                cmd.AppendLine()
                                                ' Each detail adds a "select @IdEncabezado". The
                                                ' first of these result sets is what the scalar call
                                                ' below reads back as the header id. When the header
                                                ' already exists, or the .CPO has no lines, the
                                                ' batch selects nothing.
                                                cmd.Append("select @IdEncabezado")
                                                cmd.AppendLine()
                                            End While
                                            ' Closes the begin block opened after the duplicate
                                            ' guard, so the details are skipped together with the
                                            ' header when the invoice already exists.
                                            cmd.AppendLine("end")
                                            ' Both readers are closed before the batch runs and
                                            ' before the files are moved; an open handle on
                                            ' Windows would block File.Move later.
                                            mFileReader.Close()
                                            digFileReader.Close()
                                            Dim commando As New Text.StringBuilder
                                            ' Header and details are sent as a single batch inside
                                            ' one explicit transaction. With xact_abort on, any
                                            ' failing statement rolls back the whole transaction
                                            ' and raises the error.
                                            commando.AppendLine("set xact_abort on;")
                                            commando.AppendLine("begin tran;")
                                            commando.Append(cmd.ToString)
                                            ' Commits only when the last statement reported no
                                            ' error; the xact_abort setting above already handles
                                            ' failures of earlier statements.
                                            commando.AppendLine("if @@error = 0")
                                            commando.AppendLine("commit tran;")
                                            commando.AppendLine("else")
                                            commando.AppendLine("rollback tran;")
                                            ' The scalar result is converted to Integer and used
                                            ' as the header id for the complement import.
                                            ' DataAccess.SqlHelper receives the full transactional
                                            ' batch and CONFIG.SystemConnectionString.
                                            Dim EncabezadoGenericoId As Integer = DataAccess.SqlHelper.ExecuteScalar(commando.ToString, CONFIG.SystemConnectionString)
                                            ' The .USD complement is imported only when a positive
                                            ' header id came back and the .USD file exists.
                                            ' Archiving below still happens either way, so a
                                            ' duplicate invoice also has its files moved.
                                            If EncabezadoGenericoId > 0 Then
                                                If System.IO.File.Exists(UsdFile) Then
                                                    ImportComplementoAutosUsados(UsdFile, Funciones.sqlEscape(row(3).Trim), EncabezadoGenericoId)
                                                End If
                                            End If


                                            ' The archive root is the input directory (as returned
                                            ' by Funciones.mod_path_) with a "_yyyyMM" suffix from
                                            ' the current month, and each serie gets its own
                                            ' subfolder beneath it.
                                            Dim mBasePath As String = String.Format("{0}{1}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now(), "_yyyyMM"))
                                            Dim mPath As String = String.Format("{0}\{1}", mBasePath, row(3).Trim)
                                            ' The serie comes straight from the file. GetFullPath
                                            ' resolves segments such as ".." inside it, so a serie
                                            ' that would point outside the monthly archive folder
                                            ' is refused instead of creating a directory
                                            ' elsewhere.
                                            If Not IsInsideFolder(mPath, mBasePath) Then
                                                Throw New Exception(String.Format("La serie '{0}' no es un nombre de carpeta válido.", row(3).Trim))
                                            End If
                                            If Not System.IO.Directory.Exists(mPath) Then
                                                System.IO.Directory.CreateDirectory(mPath)
                                            End If
                                            'Mover los archivos a la carpeta..
                                            Try
                                                ' These combined paths serve only for the existence
                                                ' checks; the moves below build the same names
                                                ' through Funciones.mod_path_.
                                                Dim NewDigFile As String = IO.Path.Combine(mPath, mFileInfo.Name)
                                                Dim NewCpoFile As String = IO.Path.Combine(mPath, Replace(mFileInfo.Name, mFileInfo.Extension, ".CPO"))
                                                Dim NewUsdFile As String = IO.Path.Combine(mPath, Replace(mFileInfo.Name, mFileInfo.Extension, ".USD"))
                                                ' File.Move throws when the destination already
                                                ' exists, so earlier archived copies with the same
                                                ' names are deleted first and the newer files
                                                ' replace them.
                                                If System.IO.File.Exists(NewDigFile) Then
                                                    System.IO.File.Delete(NewDigFile)
                                                End If
                                                If System.IO.File.Exists(NewCpoFile) Then
                                                    System.IO.File.Delete(NewCpoFile)
                                                End If
                                                If System.IO.File.Exists(NewUsdFile) Then
                                                    System.IO.File.Delete(NewUsdFile)
                                                End If
                                                ' A failure while moving is reported with its own
                                                ' message and does not undo the database insert. The
                                                ' files then stay in the input folder, and a later
                                                ' run finds them again, where the duplicate guard
                                                ' skips the insert.
                                                System.IO.File.Move(DigFile, String.Format("{0}{1}", Funciones.mod_path_(mPath), mFileInfo.Name))
                                                System.IO.File.Move(CpoFile, String.Format("{0}{1}", Funciones.mod_path_(mPath), Replace(mFileInfo.Name, mFileInfo.Extension, ".CPO")))
                                                If System.IO.File.Exists(UsdFile) Then
                                                    System.IO.File.Move(UsdFile, String.Format("{0}{1}", Funciones.mod_path_(mPath), Replace(mFileInfo.Name, mFileInfo.Extension, ".USD")))
                                                End If
                                            Catch ex As Exception
                                                MOD_Interfase.SetNewMensaje(String.Format("Error al mover los archivos: {0}", ex.Message))
                                            End Try
                                        End If
                                    End If
                                    Finally
                                        ' Runs whether the import succeeded or failed, so the
                                        ' readers are released even when the record is too short
                                        ' or the SQL fails; closing an already closed StreamReader
                                        ' has no effect.
                                        mFileReader.Close()
                                        digFileReader.Close()
                                    End Try
                                Else
                                    ' A .dig without a .CPO is rejected; the per-file catch
                                    ' reports this message and the .dig stays in the input
                                    ' directory.
                                    Throw New Exception("No encontré la tabla de detalle.")
                                End If
                            End If
                        Catch ex As Exception
                            MOD_Interfase.SetNewMensaje(String.Format("Error en importación: {0}", ex.Message))
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            ' Configuration and directory errors are logged to the console and rethrown with the
            ' method name prepended, so the caller sees which import failed.
            Dim errmsg As String = String.Format("CLS_FilesIxlaRaDAO.ImportDocuments: {0}", ex.Message)
            Console.WriteLine(errmsg)
            Throw New Exception(errmsg)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when folder resolves to baseFolder itself or to a path beneath it. Both paths
    ''' are normalized to absolute form with exactly one trailing separator, and the comparison
    ''' ignores case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal folder As String, ByVal baseFolder As String) As Boolean
        Dim fullBase As String = System.IO.Path.GetFullPath(baseFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        ' The trailing separator prevents sibling prefixes from matching. For example, base
        ' "C:\in_X" becomes "C:\in_X\", and folder "C:\in_X2\A" becomes "C:\in_X2\A\", which does
        ' not start with it, so the function returns False.
        Dim fullFolder As String = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
        Return fullFolder.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Reads the rest of the given reader and splits it on '|', the same way ImportDocuments splits
    ''' the .dig header. It returns Nothing when the reader is Nothing, and it leaves the reader
    ''' open.
    ''' </summary>
    Private Function SplitDataIntoStrings(ByVal mFile As StreamReader) As String()
        Dim data As String
        Dim row As String() = Nothing
        If mFile IsNot Nothing Then
            data = mFile.ReadToEnd
            If data IsNot Nothing Then
                row = data.Split("|")
            End If
        End If
        Return row
    End Function
    ''' <summary>
    ''' Loads one used-vehicle record from a .USD file and inserts it through
    ''' CLS_VehiculosUsadosDAO, linked to the given FacturaEncabezado id and to the BookId of the
    ''' given serie. Read, parse or insert errors are reported and end with a return value of 0.
    ''' </summary>
    Private Function ImportComplementoAutosUsados(ByVal ComplementoFile As String, ByVal Serie As String, ByVal EncabezadoId As Integer) As Integer
        Dim mSeries As New CLS_SerieDAO
        ' The serie lookup runs before the Try, so an exception thrown by GetSerieBySerie reaches
        ' ImportDocuments' per-file catch instead of this method's own handler.
        Dim mSerie As CLS_SerieInfo = mSeries.GetSerieBySerie(Serie)
        Dim mAutosDao As New CLS_VehiculosUsadosDAO

        Try
            ' The file is read in one piece and closed immediately, so ImportDocuments can move it
            ' afterwards.
            Dim digFileReader As New System.IO.StreamReader(ComplementoFile, System.Text.Encoding.UTF7)
            If digFileReader IsNot Nothing Then
                Dim data As String = digFileReader.ReadToEnd
                digFileReader.Close()
                If data IsNot Nothing Then
                    ' Like the header, the whole .USD content is one record whose fields are read
                    ' from index 1 to 12; field 0 is ignored. Fewer than 13 fields throws and is
                    ' reported below.
                    Dim row() As String = data.Split("|")
                    'Listo, ahora proceder a afectar la tabla..
                    Dim mAutoUsado As New EntityObjects.Complementos.CLS_VehiculoUsadoInfo
                    mAutoUsado.NumeroSerie = Funciones.sqlEscape(row(1).Trim)
                    mAutoUsado.Marca = Funciones.sqlEscape(row(2).Trim)
                    mAutoUsado.Tipo = Funciones.sqlEscape(row(3).Trim)
                    ' NumeroMotor keeps at most 17 characters of the escaped value. For example, a
                    ' 20-character motor number keeps its first 17 characters and drops the last
                    ' three.
                    mAutoUsado.NumeroMotor = If(Funciones.sqlEscape(row(4).Trim).Length <= 17, Funciones.sqlEscape(row(4).Trim), Funciones.sqlEscape(row(4).Trim).Substring(0, 17))
                    mAutoUsado.ClaveVehicular = Funciones.sqlEscape(row(5).Trim)
                    mAutoUsado.Modelo = Funciones.sqlEscape(row(6).Trim)
                    ' NIV is not present in the file and is stored empty.
                    mAutoUsado.NIV = String.Empty
                    mAutoUsado.AduanaNumero = Funciones.sqlEscape(row(7).Trim)
                    ' CDate parses the date using the current culture's date format. Text it
                    ' cannot read throws, and the complement is skipped with a message.
                    mAutoUsado.AduanaFecha = CDate(row(8).ToString.Trim)
                    mAutoUsado.Aduana = Funciones.sqlEscape(row(9).Trim)
                    mAutoUsado.MontoAdquisicion = Val(row(10).Trim)
                    mAutoUsado.Valor = Val(row(11).Trim)
                    mAutoUsado.MontoEnajenacion = Val(row(12).Trim)
                    ' OperacionGenericId carries the FacturaEncabezado id from the batch;
                    ' OperacionId is fixed at 0, and OperacionBookId comes from the serie looked
                    ' up above.
                    mAutoUsado.OperacionGenericId = EncabezadoId
                    mAutoUsado.OperacionId = 0
                    mAutoUsado.OperacionBookId = mSerie.BookId
                    ' The entity's text fields were already passed through Funciones.sqlEscape
                    ' above, before being handed to the DAO.
                    mAutosDao.Insert(mAutoUsado)
                End If
            End If
        Catch ex As Exception
            ' The header and details are already committed at this point, so a failed complement
            ' leaves the invoice imported without its vehicle data, and the files are still
            ' archived.
            MOD_Interfase.SetNewMensaje(String.Format("Error en complemento de autos usados: {0}", ex.Message))
            Return 0
        End Try
    End Function
End Class
End Namespace
